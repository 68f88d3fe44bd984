''' <summary>
''' Records an enter and a leave time. StayTime is the DateDiff in minutes from EnterTime to
''' LeaveTime and is negative if LeaveTime is earlier. ToString joins both times with an asterisk,
''' using the default DateTime text format.
''' </summary>
Public Class ClassTaskReportDetails

	Public Property LeaveTime() As DateTime
		Get
			Return Me.leaveTimeValue
		End Get
		Set(ByVal value As DateTime)
			Me.leaveTimeValue = value
		End Set
	End Property

	Public Property EnterTime() As DateTime
		Get
			Return Me.enterTimeValue
		End Get
		Set(ByVal value As DateTime)
			Me.enterTimeValue = value
		End Set
	End Property

	Public ReadOnly Property StayTime() As Long
		Get
			Return DateAndTime.DateDiff(DateInterval.Minute, Me.EnterTime, Me.LeaveTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
		End Get
	End Property

	Public Sub New()

	End Sub
	Public Overrides Function ToString() As String
		Return Me.EnterTime.ToString + "*" + Me.LeaveTime.ToString
	End Function
	Private leaveTimeValue As DateTime

	Private enterTimeValue As DateTime = Nothing

End Class
