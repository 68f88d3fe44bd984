''' <summary>
''' Formats commands as the GetCmdStr text, CenterSN and payload joined by commas and ended with
''' ";". For example, command "X", center "C1" and payload "a,b" give "X,C1,a,b;". Both public subs
''' queue the result on FrmMain.sendCmdSyn and enable TimerSendCmdSyn, so nothing is sent
''' synchronously here.
''' </summary>
Module ModuleSendMsgToComm
    Public Sub SendMsgToCommReport(ByVal cmdType As WindowsControlLibrary.EnumCommCmd, ByVal sendStr As String)
        Dim cmdStr As String = WindowsControlLibrary.ModulePublicFunction.GetCmdStr(cmdType)
        Dim sendCmdStr As String = cmdStr & "," & UserInfo.CenterSN & "," & sendStr & ";"
        FrmMain.sendCmdSyn.Add(sendCmdStr)
        FrmMain.TimerSendCmdSyn.Enabled = True
    End Sub
    Public Sub SendMsgToComm(ByVal cmdType As WindowsControlLibrary.EnumCommCmd, ByVal sendStr As String)
        Dim cmdStr As String = WindowsControlLibrary.ModulePublicFunction.GetCmdStr(cmdType)
        Dim sendCmdStr As String = cmdStr & "," & UserInfo.CenterSN & "," & sendStr & ";"
        SendToComm(sendCmdStr)
    End Sub
    Private Sub SendToComm(ByVal sendCmdStr As String)
        FrmMain.sendCmdSyn.Add(sendCmdStr)
        FrmMain.TimerSendCmdSyn.Enabled = True
    End Sub
End Module
