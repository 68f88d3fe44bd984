' Holds one record of two integers, two coordinates and three strings, and converts it to and from
' a seven-field comma-separated line. ToString writes the fields in the order shareMan, sn, lat,
' lng, tidList, memo, groupName, and FromStr reads them back in that same order. The round trip
' holds only while no string field contains a comma.
Imports CommonDll
Public Class ClassSharePoint


    Private groupNameValue As String
    Private memoValue As String
    Private shareManValue As Integer
    Private tidListValue As String
    Private latValue As Double
    Private lngValue As Double
    Private snValue As Integer
    ''' <summary>
    ''' Only the string fields are set here; the numeric fields start at zero.
    ''' </summary>
    Public Sub New()
        Me.memo = ""
        Me.tidList = ""
        Me.groupName = ""
    End Sub
    ''' <summary>
    ''' shareMan,sn,lat,lng,tidList,memo,groupName
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The numbers are formatted with the current culture, so lat and lng are written the way
        ' that culture writes decimals.
        Return Me.shareMan & "," & Me.sn & "," & Me.lat & "," & Me.lng & "," & tidList & "," & Me.memo & "," & Me.groupName
    End Function
    Public Function FromStr(smStr As String) As Boolean
        Try
            Dim fields() As String = smStr.Split(",")
            ' Input with fewer than seven fields is rejected before any field is changed. Fields
            ' after the seventh are ignored.
            If fields.Length < 7 Then
                Return False
            End If
            Dim index As Integer = 0
            ' Each text field is converted implicitly to the property's type. For "3,x,…",
            ' shareMan becomes 3, and then converting sn throws, so the earlier assignments stay.
            Me.shareMan = fields(index)
            index = index + 1

            Me.sn = fields(index)
            index = index + 1

            Me.lat = fields(index)
            index = index + 1

            Me.lng = fields(index)
            index = index + 1

            Me.tidList = fields(index)
            index = index + 1

            Me.memo = fields(index)
            index = index + 1

            Me.groupName = fields(index)
            index = index + 1
            Return True
        Catch ex As Exception
            ' A conversion failure is logged and handled by the Return False after the Try block.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSharePoint_FromStr")
        End Try
        Return False
    End Function

    Public Property groupName As String
        Get
            Return Me.groupNameValue
        End Get
        Set(value As String)
            Me.groupNameValue = value
        End Set
    End Property

    Public Property memo As String
        Get
            Return Me.memoValue
        End Get
        Set(value As String)
            Me.memoValue = value
        End Set
    End Property

    Public Property shareMan As Integer
        Get
            Return Me.shareManValue
        End Get
        Set(value As Integer)
            Me.shareManValue = value
        End Set
    End Property

    Public Property tidList As String
        Get
            Return Me.tidListValue
        End Get
        Set(value As String)
            Me.tidListValue = value
        End Set
    End Property

    Public Property lat As Double
        Get
            Return Me.latValue
        End Get
        Set(value As Double)
            Me.latValue = value
        End Set
    End Property

    Public Property lng As Double
        Get
            Return Me.lngValue
        End Get
        Set(value As Double)
            Me.lngValue = value
        End Set
    End Property

    ''' <summary>
    ''' This is read from the second field.
    ''' </summary>
    Public Property sn As Integer
        Get
            Return Me.snValue
        End Get
        Set(value As Integer)
            Me.snValue = value
        End Set
    End Property
End Class
