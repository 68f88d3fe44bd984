' Builds command lines of the form command,UserInfo.CenterSN,payload; and queues them. For
' example, command "X" with CenterSN "C1" and payload "a,b" gives "X,C1,a,b;".
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction

Module ModuleSendMsgToComm

    ''' <summary>
    ''' Queues the line on FrmMain.sendCmdSyn and enables TimerSendCmdSyn. Neither public sub
    ''' transmits anything directly.
    ''' </summary>
    Public Sub SendMsgToCommReport(ByVal cmdType As EnumCommCmd, ByVal sendStr As String)
        Dim cmdStr As String = GetCmdStr(cmdType)
        Dim sendCmdStr As String = cmdStr & "," _
         & FrmMain.UserInfo.CenterSN & "," & sendStr & ";"
        FrmMain.sendCmdSyn.Add(sendCmdStr)
        FrmMain.TimerSendCmdSyn.Enabled = True
    End Sub
    ''' <summary>
    ''' Produces the same string and queueing as SendMsgToCommReport, routed through SendToComm.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal cmdType As EnumCommCmd, ByVal sendStr As String)
        Dim cmdStr As String = GetCmdStr(cmdType)
        Dim sendCmdStr As String = cmdStr & "," _
         & FrmMain.UserInfo.CenterSN & "," & sendStr & ";"
        SendToComm(sendCmdStr)
    End Sub
    Private Sub SendToComm(ByVal sendCmdStr As String)
        FrmMain.sendCmdSyn.Add(sendCmdStr)
        FrmMain.TimerSendCmdSyn.Enabled = True
    End Sub

End Module
