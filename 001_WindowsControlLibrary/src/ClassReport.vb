Public Class ClassDriveReport

	Private runPerValue As Decimal
	Private totalRunTimeStrValue As String
	Private totalRunTimeValue As Long
	Private totalStopTimeStrValue As String
	Private totalStopTimeValue As Long
	Private oilPerMileValue As Decimal
	Private oilSubValue As Decimal
	Private oilAddValue As Decimal

	Public Property groupName As String = ""
	Public Property vehicleNo As String = ""

	''' <summary>
	''' 停车状况
	''' </summary>
	''' <returns></returns>
	Public Property stopList As New List(Of ClassDriveReportStop)

	Public Property runPer As Decimal
		Get
			Dim result As Decimal
			' runPer is the running share of all recorded time. Both totals are recomputed from
			' runList and stopList on every read, so the value always reflects the current list
			' contents.
			Dim totalSeconds As Long = totalRunTime + totalStopTime
			' With no runs and no stops the sum is zero, so the ratio is defined as 0 rather than
			' dividing by zero.
			If totalSeconds = 0 Then
				result = 0
			Else
				' The Long division yields a Double, and CLng rounds the percentage to a whole
				' number, with halves going to the even neighbour. For example, 1000 run seconds
				' and 2000 stop seconds give 33.33, rounded to 33, then 0.33. For 3600 and 1200
				' the result is 0.75.
				result = CDec((CLng(totalRunTime / totalSeconds * 100) \ 1) / 100)
			End If
			Return result
		End Get
		Set(value As Decimal)
			runPerValue = value
		End Set
	End Property

	Public Property totalRunTimeStr As String
		Get
			Return NetLibrary.ModuleDate.ConvertSecondToHourStr(totalRunTime)
		End Get
		Set(value As String)
			totalRunTimeStrValue = value
		End Set
	End Property

	Public Property totalRunTime As Long
		Get
			' The getter sums each run's seconds, which every run derives from its own start and
			' end messages. An empty runList gives 0.
			Return runList.Select(Function(stopTime) stopTime.seconds).Sum()
		End Get
		Set(value As Long)
			totalRunTimeValue = value
		End Set
	End Property

	Public Property totalStopTimeStr As String
		Get
			Return NetLibrary.ModuleDate.ConvertSecondToHourStr(totalStopTime)
		End Get
		Set(value As String)
			totalStopTimeStrValue = value
		End Set
	End Property

	Public Property totalStopTime As Long
		Get
			' Stop seconds are summed the same way as run seconds. An empty stopList gives 0.
			Return stopList.Select(Function(stopTime) stopTime.seconds).Sum()
		End Get
		Set(value As Long)
			totalStopTimeValue = value
		End Set
	End Property

	''' <summary>
	''' 运车状态
	''' </summary>
	''' <returns></returns>
	Public Property runList As New List(Of ClassDriveReportRun)

	''' <summary>
	''' 总里程
	''' </summary>
	''' <returns></returns>
	Public Property totalDistance As Decimal

	''' <summary>
	''' 耗油量，普车
	''' </summary>
	''' <returns></returns>
	Public Property totalOilPerMile As Decimal
		Get
			' Only runs contribute to this total. Stops carry no per-mile oil figure, unlike the
			' oilSub and oilAdd totals below.
			Return runList.Select(Function(run) run.oilPerMile).Sum()
		End Get
		Set(value As Decimal)
			oilPerMileValue = value
		End Set
	End Property

	''' <summary>
	''' 作业/小车耗油量
	''' </summary>
	''' <returns></returns>
	Public Property totalOilSub As Decimal
		Get
			' Consumption is counted during both runs and stops, so the two lists are added
			' together.
			Return runList.Select(Function(run) run.oilSub).Sum() + stopList.Select(Function(run) run.oilSub).Sum()
		End Get
		Set(value As Decimal)
			oilSubValue = value
		End Set
	End Property

	''' <summary>
	''' 加油量
	''' </summary>
	''' <returns></returns>
	Public Property totalOilAdd As Decimal
		Get
			' Refuelling can be recorded on runs and on stops, so both lists are summed.
			Return runList.Select(Function(run) run.oilAdd).Sum() + stopList.Select(Function(run) run.oilAdd).Sum()
		End Get
		Set(value As Decimal)
			oilAddValue = value
		End Set
	End Property

	''' <summary>
	''' 消息
	''' </summary>
	''' <returns></returns>
	Public Property smList As New List(Of ClassSendMsg)

End Class

Public Class ClassDriveReportRun

	Private timeStrValue As String = ""
	Private secondsValue As Long

	Public Property driverName As String = ""

	''' <summary>
	''' The text is formatted from the computed seconds on each read.
	''' </summary>
	Public Property timeStr As String
		Get
			Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(seconds)
		End Get
		Set(value As String)
			timeStrValue = value
		End Set
	End Property

	Public Property seconds As Long
		Get
			' The duration is the whole seconds from the start message's MyRecDate to the end
			' message's. It is negative if the end precedes the start.
			Return DateDiff(DateInterval.Second, startBasic.MyRecDate, endBasic.MyRecDate)
		End Get
		Set(value As Long)
			secondsValue = value
		End Set
	End Property

	''' <summary>
	''' Both messages are created with the run, so seconds and timeStr can be read before real
	''' messages are assigned.
	''' </summary>
	Public Property startBasic As New ClassSendMsg
	Public Property endBasic As New ClassSendMsg

	''' <summary>
	''' 平均速度
	''' </summary>
	''' <returns></returns>
	Public Property avgSpeed As Short

	Public Property alertList As New List(Of ClassAlertMsg)

	Public Property distance As Decimal

	''' <summary>
	''' 耗油量，普车
	''' </summary>
	''' <returns></returns>
	Public Property oilPerMile As Decimal = 0

	''' <summary>
	''' 加油量
	''' </summary>
	''' <returns></returns>
	Public Property oilAdd As Decimal = 0

	''' <summary>
	''' 消耗油量/平均不加油
	''' </summary>
	''' <returns></returns>
	Public Property oilSub As Decimal = 0

	Public Property maxSpeed As Short = 0

End Class

''' <summary>
''' A stop period mirrors a run. Its duration and text come from its two boundary messages, and its
''' oil figures feed the report's oilSub and oilAdd totals.
''' </summary>
Public Class ClassDriveReportStop

	Private secondsValue As Long
	Private timeStrValue As String = ""

	''' <summary>
	''' 加油量
	''' </summary>
	''' <returns></returns>
	Public Property oilAdd As Decimal

	''' <summary>
	''' 消耗油量/平均不加油
	''' </summary>
	''' <returns></returns>
	Public Property oilSub As Decimal

	Public Property seconds As Long
		Get
			' As for runs, the duration is measured from the start message's MyRecDate to the end
			' message's.
			Return DateDiff(DateInterval.Second, startBasic.MyRecDate, endBasic.MyRecDate)
		End Get
		Set(value As Long)
			secondsValue = value
		End Set
	End Property

	Public Property timeStr As String
		Get
			Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(seconds)
		End Get
		Set(value As String)
			timeStrValue = value
		End Set
	End Property


	Public Property startBasic As New ClassSendMsg
	Public Property endBasic As New ClassSendMsg
End Class

''' <summary>
''' This class holds the message list and the job details side by side, with no totals derived
''' between them.
''' </summary>
Public Class ClassDriverWorkLogReport

	''' <summary>
	''' 消息
	''' </summary>
	''' <returns></returns>
	Public Property smList As New List(Of ClassSendMsg)

	''' <summary>
	''' 作业信息
	''' </summary>
	''' <returns></returns>
	Public Property extendInfoList As New List(Of ClassExtendInfoReport)

End Class
