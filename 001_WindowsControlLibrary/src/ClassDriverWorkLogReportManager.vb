''' <summary>
''' Holds one batch entry point that creates a ClassDriverWorkLogManager inside a Try block. Any
''' exception is written to the application log as critical under BatchDriverWorkLog.
''' </summary>
Public Class ClassDriverWorkLogReportManager

    ''' <summary>
    ''' 批量汇报某个时间段驾驶员工作时间 
    ''' </summary>
    ''' <param name="driverName"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <remarks></remarks>
    Public Sub BatchDriverWorkLog(ByVal driverName As String, ByVal startTime As Date, ByVal endTime As Date, ByVal dbstr As String)
        Try
            Dim dwlm As New ClassDriverWorkLogManager
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDriverWorkLog")
        End Try

    End Sub

End Class
