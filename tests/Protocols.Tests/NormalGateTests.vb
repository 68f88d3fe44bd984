Imports WindowsControlLibrary

''' <summary>
''' ClassNormalGate turns the service centre's command strings ("command,sequence,terminal,args;")
''' into typed events and an acknowledgement carrying the sequence number.
''' </summary>
Public Class NormalGateTests
    ''' <summary>
    ''' A 12-digit id; the refused cases differ only in length or in having a letter.
    ''' </summary>
    Const Tid As String = "013912345678"

    <Fact>
    Public Sub CommandStrings_RaiseTheirEventsAndAnAck_AndABadTerminalIdIsRefused()
        Dim gate As New ClassNormalGate
        Dim tm As New ClassTerminalLoginInfoManager(10)
        Dim acks As New List(Of Tuple(Of String, AckInfo, Double))
        ' The ack carries the command's sequence number in MyRecBytesTotal, as a Double (17.0).
        AddHandler gate.RecCommCmdAck, Sub(o, sm) acks.Add(Tuple.Create(sm.MyTerminalID, sm.MyProtocolNo, sm.MyRecBytesTotal))
        Dim speed As Integer = 0, continueTime As Integer = 0
        AddHandler gate.RecCommCmdOverspeed, Sub(o, ti, s, t)
                                                 speed = s
                                                 continueTime = t
                                             End Sub
        Dim msg As String = Nothing
        AddHandler gate.RecCommCmdSendMsg, Sub(o, ti, m, isPhone) msg = m

        ' The arguments after the terminal id are speed 80 and duration 30, in that order.
        gate.BatchCommStr("cmdoverspeed,17," & Tid & ",80,30;", 12, True, tm)
        Assert.Equal(80, speed)
        Assert.Equal(30, continueTime)
        Assert.Equal(Tuple.Create(Tid, AckInfo.AckOverspeedOk, 17.0), acks.Last)

        ' ";" and "," inside the text travel as "//" and "\\"
        gate.BatchCommStr("cmdsendmsg,18," & Tid & ",请回电//谢谢\\再见,False;", 12, True, tm)
        ' "//" becomes ";" and "\\" becomes ",", so the text survives the command's own
        ' separators.
        Assert.Equal("请回电;谢谢,再见", msg)
        Assert.Equal(Tuple.Create(Tid, AckInfo.AckSendMsgOk, 18.0), acks.Last)

        ' an ID of the wrong length or with letters is dropped without an ack
        Dim before = acks.Count
        ' 12 characters, but one is a letter.
        gate.BatchCommStr("cmdoverspeed,19,01391234567X,90,30;", 12, True, tm)
        ' Only 10 digits.
        gate.BatchCommStr("cmdoverspeed,20,0139123456,90,30;", 12, True, tm)
        Assert.Equal(before, acks.Count)
        ' Speed still 80, so neither refused command raised its event.
        Assert.Equal(80, speed)
    End Sub

    <Fact>
    Public Sub OilModeCommand_WithOneArgument_RaisesItsEventAndAnAck()
        Dim gate As New ClassNormalGate
        Dim tm As New ClassTerminalLoginInfoManager(10)
        Dim acks As New List(Of AckInfo)
        AddHandler gate.RecCommCmdAck, Sub(o, sm) acks.Add(sm.MyProtocolNo)
        Dim oilOm As String = Nothing
        AddHandler gate.RecCommCmdOilOm, Sub(o, ti, s) oilOm = s

        ' The single argument reaches the handler as the string "2".
        gate.BatchCommStr("cmdoilom,21," & Tid & ",2;", 12, True, tm)
        Assert.Equal("2", oilOm)
        Assert.Equal(AckInfo.cmdoilom, acks.Last)
    End Sub

    <Fact>
    Public Sub CallRequest_StaysUntilEveryVehicleHasAcked()
        Dim gate As New ClassNormalGate
        ' useCarNum 2 keeps the request until two removals have been made.
        gate.AddTaxiMsg(New ClassTaxiMsg With {.TaxiMsgNo = "M1", .Phone = "13800000001", .useCarNum = 2})

        ' After one removal the request is still held.
        gate.RemoveTaxiMsgNew("13800000001", "M1", "test")
        Assert.NotNull(gate.GetTaxiMsg("M1"))
        gate.RemoveTaxiMsgNew("13800000001", "M1", "test")
        Assert.Null(gate.GetTaxiMsg("M1"))
    End Sub
End Class

''' <summary>
''' The register of logged-in terminals (ClassTerminalLoginInfoManager) that the voice channels keep.
''' </summary>
Public Class TerminalLoginInfoManagerTests
    <Fact>
    Public Sub FirstLogin_KeepsItsMode_AndASilentTerminalIsDropped()
        ' Checked every 100 ms, offline after 1 minute without an event.
        Dim tm As New ClassTerminalLoginInfoManager(100, 1)
        ' The mode given at the first update is what IsContainsTerminal reports back.
        tm.UpDateVehicle("013912345678", "127.0.0.1", 9000, Nothing, CommonDll.EnumIsValideGps.有效定位, EnumTerminalLoginMode.UDP登录模式)
        Dim info = tm.IsContainsTerminal("013912345678")
        Assert.Equal(EnumTerminalLoginMode.UDP登录模式, info.LoginMode)

        ' Backdating to five minutes passes the one-minute limit; this works because
        ' IsContainsTerminal returns the registered entry itself. SpinUntil then polls for up to 5
        ' s until the periodic check drops the terminal.
        info.lastEventTime = Now.AddMinutes(-5)
        Assert.True(Threading.SpinWait.SpinUntil(Function() tm.IsContainsTerminal("013912345678") Is Nothing, 5000), "the silent terminal was not dropped")
    End Sub
End Class
