' Lets one thread send a command and block until a reply for a given device and sensor arrives or
' a wait runs out, using an AutoResetEvent shared by the waiting thread and the replying thread.
' SendCmd records the device and sensor identifiers and waits. RecSensorData is called elsewhere
' with each reply; it stores the result and signals only when both identifiers match. ContinueRun
' signals without a result, so SendCmd takes the same path as an expired wait: it raises TimeOut
' with the instance's Guid, identifiers and tag, and returns the default failure text. Dispose
' closes the event.
Imports Newtonsoft.Json
Imports System.Threading

Public Class ClassSendCmdSync
    Implements IDisposable
    ''' <summary>
    ''' An AutoResetEvent stays signalled until one wait takes it, so a matching reply that arrives
    ''' before SendCmd starts waiting still releases that wait.
    ''' </summary>
    Dim sp As New Threading.AutoResetEvent(False)
    Private _sensorID As String
    Private _deviceId As String
    Private _waitSecond As Integer
    Private _isTimeOutRemove As Boolean

    ''' <summary>
    ''' Backing field for _tag, a caller-supplied object passed back unchanged in the TimeOut event.
    ''' </summary>
    Dim _tagValue As Object = Nothing

    Public Property _tag As Object
        Get
            Return _tagValue
        End Get
        Set(value As Object)
            _tagValue = value
        End Set
    End Property

    ''' <summary>
    ''' RecSensorData sets this on a matching reply, and SendCmd clears it once the result is taken,
    ''' so a reused instance does not report an old reply.
    ''' </summary>
    Dim hasRecResultValue As Boolean

    Public ReadOnly Property hasRecResult As Boolean
        Get
            Return hasRecResultValue
        End Get
    End Property
    Dim _guidValue As String

    Public ReadOnly Property _guid As String
        Get
            Return _guidValue
        End Get
    End Property
    ''' <summary>
    ''' Default result, returned with the vehicle number when no matching reply came, and restored
    ''' after each reply is taken.
    ''' </summary>
    Private _result As String = "发送失败"


    ''' <summary>
    ''' waitSecond goes straight to WaitOne, which takes milliseconds, so the default 30000 waits 30
    ''' seconds. Because this constructor sets the identifiers, an early reply can already match.
    ''' </summary>
    Public Sub New(ByVal deviceId As String, sensorID As String, ByVal tag As Object, Optional waitSecond As Integer = 30000, Optional isTimeOutRemove As Boolean = True)
        _waitSecond = waitSecond
        _guidValue = Guid.NewGuid().ToString()
        _deviceId = deviceId
        _sensorID = sensorID
        _isTimeOutRemove = isTimeOutRemove
        _tag = tag
    End Sub
    ''' <summary>
    ''' This constructor leaves both identifiers unset, so no reply can match until SendCmd supplies
    ''' them.
    ''' </summary>
    Public Sub New(Optional waitSecond As Integer = 30000)
        _waitSecond = waitSecond
        _guidValue = Guid.NewGuid().ToString()
    End Sub
    Public Sub RecSensorData(ByVal sensorID As String, deviceId As String, result As String, writeLog As Boolean)
        ' Equals is called on the incoming identifiers, so they must not be Nothing; replies that
        ' don't match are logged only when writeLog is True.
        If sensorID.Equals(_sensorID) AndAlso deviceId.Equals(_deviceId) Then
            hasRecResultValue = True
            ' The result is stored before Set so that the waiting thread finds it when it wakes.
            _result = result
            sp.Set()
        Else
            If (writeLog = True) Then
                CommonDll.ClassMyLog.WriteEntry(String.Format("不匹配deviceId:{0}, sensorID:{1}, result:{2}, Me._sensorID:{3}, Me._deviceId:{4}", deviceId, sensorID, result, _sensorID, _deviceId))
            End If
        End If
    End Sub
    Public Sub ContinueRun()
        sp.Set()
    End Sub
    Public Function SendCmd(ByVal deviceId As String, sensorID As String, ByVal vehicleNo As String) As String
        Try
            ' These identifiers replace any given to the constructor, and later replies are
            ' matched against them.
            _deviceId = deviceId
            _sensorID = sensorID
            ' WaitOne returns on a Set or when the wait runs out; its return value is not read,
            ' and hasRecResult alone decides which path follows.
            sp.WaitOne(_waitSecond)
            If hasRecResult Then
                Dim recResult As String = _result
                ' Both fields are reset so that the same instance can wait again.
                hasRecResultValue = False
                _result = "发送失败"
                Return String.Format("{0} {1}", vehicleNo, recResult)
            End If
            ' Reached on expiry or after ContinueRun; isTimeOutRemove is passed on to handlers
            ' unchanged.
            RaiseEvent TimeOut(Me, Me._guid, _deviceId, _sensorID, _isTimeOutRemove, _tag)
            Return String.Format("{0} {1}", vehicleNo, _result)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSendCmdSync_ SendCmd")
            ' On an exception the stored result is returned without the vehicle number prefix.
            Return _result
        End Try
    End Function
    ''' <summary>
    ''' 超时事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="guid"></param>
    ''' <param name="deviceId"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="isTimeOutRemove"></param>
    ''' <param name="tag"></param>
    ''' <remarks></remarks>
    Public Event TimeOut(ByVal sender As Object, guid As String, ByVal deviceId As String, ByVal sensorId As String, isTimeOutRemove As Boolean, ByVal tag As Object)
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes a second Dispose call do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' 释放托管状态(托管对象)
                sp.Close()
            End If
            Me.disposedValue = True
        End If
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入以上 Dispose(disposing As Boolean)中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
