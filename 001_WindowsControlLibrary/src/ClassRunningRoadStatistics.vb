''' <summary>
''' Plain data holders for road-running statistics: run counts per road with vehicle and group, and
''' a log report that holds per-vehicle summary rows, raw log entries and their totals. Each
''' duration text property is worked out on read from its numeric time field, so only the numbers
''' need to be filled in.
''' </summary>
Public Class ClassRunningRoadActivityReport
    Public Property roadName As String = ""
    Public Property runCount As Int32

    Public Property vehicleNo As String = ""
    Public Property groupName As String = ""

End Class
Public Class ClassRunningRoadLogReport
    Private totalTimeStrValue As String

    Public Property reportList As New List(Of ClassRunningRoadLogReportSum)
    Public Property logList As New List(Of ClassRunningRoadLog)
    Public Property totalTc As Int32
    Public Property totalDistance As Decimal
    Public Property totalOilAdd As Decimal
    Public Property totalOilSub As Decimal
    Public Property totalTime As Int64
    ''' <summary>
    ''' The getter always passes totalTime to ConvertSecondToHourStrChinese, so the text read back
    ''' follows totalTime.
    ''' </summary>
    Public Property totalTimeStr As String
        Get
            Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(totalTime)
        End Get
        Set(value As String)
            totalTimeStrValue = value
        End Set
    End Property

End Class

Public Class ClassRunningRoadLogReportSum
    Private avgTimeStrValue As String

    Public Property avgOilSub As Decimal = 0
    Public Property avgOilAdd As Decimal = 0
    Public Property avgDis As Decimal = 0
    ''' <summary>
    ''' As with totalTimeStr, the text read back is derived from avgTime each time.
    ''' </summary>
    Public Property avgTimeStr As String
        Get
            Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(avgTime)
        End Get
        Set(value As String)
            avgTimeStrValue = value
        End Set
    End Property
    Public Property avgTime As Int32 = 0
    Public Property tcCount As Int32 = 0
    Public Property vehicleNo As String = ""
End Class
