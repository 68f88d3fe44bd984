' Holds a per-vehicle task summary with a list of visit details and flattens it into one
' comma-separated line. ToString writes the five summary values and then each detail's own text,
' in list order.
Imports System.Collections.Generic

Public Class ClassTaskReport
	Public Property Distance() As Single
		Get
			Return Me.distanceValue
		End Get
		Set(ByVal value As Single)
			Me.distanceValue = value
		End Set
	End Property

	Public Property TaskName() As String
		Get
			Return Me.taskNameValue
		End Get
		Set(ByVal value As String)
			Me.taskNameValue = value
		End Set
	End Property

	Public Property Vno() As String
		Get
			Return Me.vnoValue
		End Get
		Set(ByVal value As String)
			Me.vnoValue = value
		End Set
	End Property

	Public Property ComeBack() As Integer
		Get
			Return Me.comeBackValue
		End Get
		Set(ByVal value As Integer)
			Me.comeBackValue = value
		End Set
	End Property

	Public Property StayTime() As Integer
		Get
			Return Me.stayTimeValue
		End Get
		Set(ByVal value As Integer)
			Me.stayTimeValue = value
		End Set
	End Property

	Public Property TaskCount() As Integer
		Get
			Return Me.taskCountValue
		End Get
		Set(ByVal value As Integer)
			Me.taskCountValue = value
		End Set
	End Property

	Public Property TskDetails() As List(Of ClassTaskReportDetails)
		Get
			Return Me.tskDetailsValue
		End Get
		Set(ByVal value As List(Of ClassTaskReportDetails))
			Me.tskDetailsValue = value
		End Set
	End Property

	Public Sub New()

	End Sub
	Public Overrides Function ToString() As String
		' Distance is not written. With an empty details list the output still formats but ends in
		' a trailing comma, e.g. "T1,A1,0,0,0,".
		Return Me.TaskName & "," & Me.Vno & "," & Me.TaskCount & "," & Me.StayTime & "," & Me.ComeBack & "," & String.Join(",", Me.TskDetails.ConvertAll(Function(d) Convert.ToString(d)).ToArray())
	End Function
	Private distanceValue As Single

	Private taskNameValue As String

	Private vnoValue As String

	Private comeBackValue As Integer

	Private stayTimeValue As Integer

	Private taskCountValue As Integer

	''' <summary>
	''' Created at construction so ToString has a list to convert until a caller assigns another
	''' one.
	''' </summary>
	Private tskDetailsValue As New List(Of ClassTaskReportDetails)

End Class
