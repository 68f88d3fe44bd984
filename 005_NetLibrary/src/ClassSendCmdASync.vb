' Tracks one pending command reply per instance and raises a timeout when no matching reply
' arrives in time. SendCmd records the device and sensor pair, clears the received flag and starts
' the wait timer. RecSensorData, called with incoming sensor replies, marks the result received
' and stops the timer when both IDs match. If the timer elapses first, TimeOut is raised with this
' instance's GUID and tag so listeners can identify the command. Dispose stops the timer and
' blocks any later timeout.
Imports System.Timers
Imports CommonDll

Public Class ClassSendCmdASync
    Implements IDisposable

    ''' <summary>
    ''' isTimeOutRemove and tag are only passed through from the constructor; this class does not
    ''' act on them itself.
    ''' </summary>
    Public Event TimeOut(ByVal sender As Object, ByVal guid As String, ByVal deviceId As String, ByVal sensorId As String, ByVal isTimeOutRemove As Boolean, ByVal tag As Object)
    Dim WithEvents waitTimer As New Timers.Timer


    Private _sensorID As String
    Private _deviceId As String
    ''' <summary>
    ''' Used directly as the timer interval, so it is in milliseconds: the default 30000 waits 30
    ''' seconds.
    ''' </summary>
    Private _waitSecond As Integer

    Private _isTimeOutRemove As Boolean
    Private _tagValue As Object = Nothing
    Public Property _tag As Object
        Get
            Return _tagValue
        End Get
        Set(value As Object)
            _tagValue = value
        End Set
    End Property
    Private hasRecResultValue As Boolean ' 是否已收到
    Public ReadOnly Property hasRecResult As Boolean
        Get
            Return hasRecResultValue
        End Get
    End Property

    Private ReadOnly _guidValue As String
    Public ReadOnly Property _guid As String
        Get
            Return _guidValue
        End Get
    End Property

    Public Sub New(ByVal deviceId As String, sensorID As String, tag As Object, Optional waitSecond As Integer = 30000, Optional isTimeOutRemove As Boolean = True)

        _waitSecond = waitSecond
        _guidValue = System.Guid.NewGuid.ToString
        _deviceId = deviceId
        _sensorID = sensorID
        _isTimeOutRemove = isTimeOutRemove
        _tag = tag
    End Sub

    ''' <summary>
    ''' Leaves the device and sensor IDs unset until SendCmd assigns them.
    ''' </summary>
    Public Sub New(Optional waitSecond As Integer = 30000)
        _waitSecond = waitSecond
        _guidValue = System.Guid.NewGuid.ToString
    End Sub
    ''' <summary>
    ''' 收到传感器返回值
    ''' </summary>
    ''' <param name="sensorID"></param>
    ''' <param name="deviceId"></param>
    ''' <param name="result"></param>
    ''' <param name="writeLog"></param>
    Public Sub RecSensorData(ByVal sensorID As String, ByVal deviceId As String, ByVal result As String, ByVal writeLog As Boolean)
        ' Both IDs must match exactly, case-sensitively; stopping the timer here keeps TimeOut
        ' from firing for an answered command.
        If (sensorID.Equals(_sensorID) AndAlso deviceId.Equals(_deviceId)) Then
            hasRecResultValue = True
            _result = result
            waitTimer.Stop()
        Else
            If writeLog = True Then
                ClassMyLog.WriteEntry($"不匹配deviceId:{deviceId}, sensorID:{sensorID}, result:{result}, Me._sensorID:{_sensorID}, Me._deviceId:{_deviceId}")
            End If

        End If
    End Sub

    ''' <summary>
    ''' 停止等待
    ''' </summary>
    Public Sub ContinueRun()
        waitTimer.Stop()
    End Sub

    ''' <summary>
    ''' 发送指令,并等待返回结果，不分PC端和工辅端
    ''' </summary>
    ''' <param name="deviceId">终端号码</param>
    ''' <param name="sensorID">传感器编号</param>
    ''' <param name="vehicleNo">车号</param>
    ''' <returns></returns>
    Public Function SendCmd(ByVal deviceId As String, ByVal sensorID As String, ByVal vehicleNo As String) As String
        Try

            ' Reset before starting so a reply from an earlier send does not count for this one.
            hasRecResultValue = False
            _result = "发送失败"
            _deviceId = deviceId
            _sensorID = sensorID
            With waitTimer
                .Interval = _waitSecond
                .Start()
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSendCmdSync_ SendCmd")
            Return _result

        End Try

        ' Returns as soon as the timer starts, so the text carries _result as it stands at that
        ' moment.
        Return $"{vehicleNo} { _result}"
    End Function
    Private _result As String = "发送失败"
    Private Sub waitTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles waitTimer.Elapsed
        ' Stopping on the first tick makes each wait fire once; Elapsed runs on a thread-pool
        ' thread.
        waitTimer.Stop()
        If hasRecResultValue OrElse disposedValue Then Return
        RaiseEvent TimeOut(Me, _guid, _deviceId, _sensorID, _isTimeOutRemove, _tag)
    End Sub

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                waitTimer.Stop()
                waitTimer.Dispose()
            End If

            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。请将清理代码放入“Dispose(disposing As Boolean)”方法中
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
