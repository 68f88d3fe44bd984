' Waits for a terminal's acknowledgement of one command and returns the outcome as JSON. SendCmd
' does not send anything itself: it records which terminal and command to expect, then blocks on
' an AutoResetEvent. RecData, called from another thread when a reply arrives, releases the wait
' if the command and terminal match. If the wait times out, the TimeOut event is raised with this
' instance's GUID.
Imports NetLibrary.ModuleEnum
Imports CommonDll

Namespace GBPlatform
Public Class ClassSendCmdToTerminalGBSync
    Dim jsHelper As New ClassJSONHelper
    Dim sp As New System.Threading.AutoResetEvent(False)
    Dim _sendCmd As EnumGBMsgDefine
    Dim _terminalID As String
    ''' <summary>
    ''' Passed to WaitOne, which takes milliseconds, so the default 30000 waits 30 seconds.
    ''' </summary>
    Dim _waitSecond As Integer
    Dim hasRecResultValue As Boolean
    Dim _guidValue As String
    Dim tagValue As String = ""
    Dim _result As EnumACKResult = EnumACKResult.失败
    Public ReadOnly Property hasRecResult As Boolean
        Get
            Return hasRecResultValue
        End Get
    End Property

    Public ReadOnly Property _guid As String
        Get
            Return _guidValue
        End Get
    End Property

    Public Property tag As String
        Get
            Return tagValue
        End Get
        Set(value As String)
            tagValue = value

        End Set
    End Property

    Public Sub New(Optional waitSecond As Integer = 30000)
        MyBase.New()
        _waitSecond = waitSecond
        _guidValue = Guid.NewGuid.ToString
    End Sub

    Public Sub RecData(sendCmd As EnumGBMsgDefine, terminalID As String, result As EnumACKResult, writeLog As Boolean, tag As String)
        ' Before SendCmd runs, _terminalID is Nothing, so no reply can match yet. A match always
        ' records success; the result argument is used only in the log message.
        If sendCmd.Equals(_sendCmd) AndAlso terminalID.Equals(_terminalID) Then
            Me.tag = tag
            If writeLog Then ClassMyLog.WriteEntry(String.Format("找到terminalID:{0}, sensorID:{1}, result:{2}", terminalID, sendCmd, System.Enum.GetName(GetType(EnumACKResult), result)))
            hasRecResultValue = True
            _result = EnumACKResult.成功_确认
            ' An AutoResetEvent stays signaled until a wait consumes it, so a match that arrives
            ' between the field assignments and WaitOne is not lost.
            sp.Set()
        Else
            If writeLog Then ClassMyLog.WriteEntry(String.Format("不匹配terminalID:{0}, sensorID:{1}, result:{2}", terminalID, sendCmd, System.Enum.GetName(GetType(EnumACKResult), result)))
        End If
    End Sub

    Public Function SendCmd(terminalID As String, cmd As EnumGBMsgDefine, vehicleNo As String) As String
        Try
            _terminalID = terminalID
            _sendCmd = cmd
            ' The return value of WaitOne is ignored; hasRecResult decides the outcome. That flag
            ' is never reset, so a later call on the same instance reports success once its wait
            ' ends.
            sp.WaitOne(_waitSecond)
            Dim result As New ClassSendCmdResult
            result.result = Me._result
            result.sendCmd = cmd
            result.terminalID = terminalID
            result.vehicleNo = vehicleNo
            If hasRecResult Then
                ClassMyLog.WriteEntry(String.Format("sendcmd 有结果 {0} {1},tag:{2}", vehicleNo, System.Enum.GetName(GetType(EnumACKResult), Me._result), tag))
                result.result = EnumACKResult.成功_确认
                result.tag = tag
                Return jsHelper.JsSerialize(result)
            Else
                ClassMyLog.WriteEntry(String.Format("sendcmd 无结果 {0} {1},tag:{2}", vehicleNo, System.Enum.GetName(GetType(EnumACKResult), Me._result), tag))
                RaiseEvent TimeOut(Me, _guid)
                result.tag = "超时"
                result.result = EnumACKResult.失败
                Return jsHelper.JsSerialize(result)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSendCmdToTerminalGBSync_ SendCmd")
        End Try
        ' Reached only after an exception. It returns the numeric value of _result as text rather
        ' than as JSON.
        Return CByte(Me._result)
    End Function

    Public Event TimeOut(ByVal sender As Object, ByVal guid As String)

End Class

End Namespace
