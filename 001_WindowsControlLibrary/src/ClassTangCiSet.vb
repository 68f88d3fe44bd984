' Holds one record of nine fields and converts it to and from a single comma-separated line.
' ToString writes the fields in a fixed order: the state as a number, the date as UTC milliseconds
' and the flag as a byte. FromStr reads that same order back through the matching converters. The
' name is the only free-text field, so FromStr rebuilds it from however many pieces lie between
' the date and the last two fields.
Imports CommonDll
Imports NetLibrary

<Serializable> _
Public Class ClassTangCiSet
	Public Sub New()
		
	End Sub
	Public Overrides Function ToString() As String
		' Cast to Byte so the enum is written as its number, which FromStr later converts back
		' from text.
		Dim tcst As Byte = Me.oprState
		Dim sTmp As String
		sTmp = Me.tcSN & "," & Me.vsn & "," & tcst & "," & Me.orderSn & "," & Me.centersn & "," & ConvertDateToUtcMs(Me.createDate) & "," & Me.tcName & "," & Me.tcState & "," & ConvertBooleanToByte(Me.isAlwaysEnable)
		ToString = sTmp
	End Function
	Public Function FromStr(ByVal tcsStr As String) As Boolean
		Dim vs() As String = tcsStr.Split(",")
		Dim i As Integer = 0
		' At least six pieces, up to and including the date, are required. The name, state and
		' flag are optional and keep their current values when absent. Conversion errors in the
		' first six pieces are not caught here.
		If vs.Length < 6 Then
			Return False
		End If
		Me.tcSN = vs(i)
		i = i + 1
		Me.vsn = vs(i)
		i = i + 1
		Me.oprState = vs(i)
		i = i + 1
		Me.orderSn = vs(i)
		i = i + 1
		Me.centersn = vs(i)
		i = i + 1
		Me.createDate = GetDateFromUtcMs(vs(i))
		i = i + 1
		' tcName is the only free-text field, so any extra fields come from commas in it.
		If vs.Length > 9 Then
			' Nine fields make nine pieces, so a name with k commas gives 9+k pieces and spans
			' Length-8 of them from index 6. For 11 pieces the name is pieces 6 to 8, i becomes 8,
			' and the two increments below land on 9 and 10.
			Me.tcName = String.Join(",", vs, i, vs.Length - 8)
			i = vs.Length - 3
		ElseIf vs.Length > i Then
			Me.tcName = vs(i)
		End If
		i = i + 1
		If vs.Length > i Then
			Me.tcState = vs(i)
		End If
		i = i + 1
		If vs.Length > i Then
			Me.isAlwaysEnable = ConvertByteToBoolean(vs(i))
		End If
		Return True
	End Function

	Public Property isAlwaysEnable() As Boolean
		Get
			Return Me.isAlwaysEnableValue
		End Get
		Set(ByVal Value As Boolean)
			Me.isAlwaysEnableValue = Value
		End Set
	End Property

	Public Property tcState() As EnumTransState
		Get
			Return Me.tcStateValue
		End Get
		Set(ByVal Value As EnumTransState)
			Me.tcStateValue = Value
		End Set
	End Property

	Public Property tcName() As String
		Get
			Return Me.tcNameValue
		End Get
		Set(ByVal Value As String)
			Me.tcNameValue = Value
		End Set
	End Property

	Public Property centersn() As Integer
		Get
			Return Me.centersnValue
		End Get
		Set(ByVal Value As Integer)
			Me.centersnValue = Value
		End Set
	End Property

	Public Property createDate() As Date
		Get
			Return Me.createDateValue
		End Get
		Set(ByVal Value As Date)
			Me.createDateValue = Value
		End Set
	End Property

	Public Property orderSn() As Integer
		Get
			Return Me.orderSnValue
		End Get
		Set(ByVal Value As Integer)
			Me.orderSnValue = Value
		End Set
	End Property

	Public Property oprState() As EnumDatabaseOprState
		Get
			Return Me.oprStateValue
		End Get
		Set(ByVal Value As EnumDatabaseOprState)
			Me.oprStateValue = Value
		End Set
	End Property

	Public Property tcSN() As Integer
		Get
			Return Me.tcSNValue
		End Get
		Set(ByVal Value As Integer)
			Me.tcSNValue = Value
		End Set
	End Property

	Public Property vsn() As Integer
		Get
			Return Me.vsnValue
		End Get
		Set(ByVal Value As Integer)
			Me.vsnValue = Value
		End Set
	End Property

	Private isAlwaysEnableValue As Boolean

	Private tcStateValue As EnumTransState

	Private tcNameValue As String

	Private centersnValue As Integer

	''' <summary>
	''' New objects carry the current local time until a value is assigned.
	''' </summary>
	Private createDateValue As Date = Now

	Private orderSnValue As Integer

	Private oprStateValue As EnumDatabaseOprState

	Private tcSNValue As Integer

	Private vsnValue As Integer

End Class
