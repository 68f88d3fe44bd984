Imports System.Windows.Forms
Imports WindowsControlLibrary

''' <summary>User controls (under Xvfb) and the terminal command strings.</summary>
Public Class ControlsAndCommandsTests

    ''' <summary>
    ''' Find searches all descendants; if no control has the name, indexing the empty result throws.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(host As Control, name As String) As T
        Return DirectCast(host.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub DateTimePicker_PresetsGiveWholeDays()
        Using f As New Form, p As New UserControlDateTimePicker
            f.Controls.Add(p)
            ' Showing the form creates the controls' window handles before the combo box is used.
            f.Show()
            Dim list = Find(Of ComboBox)(p, "ComboBoxList")
            ' A preset covers whole days: the start is at 00:00:01 and the end at 23:59:59, one
            ' second inside each end.
            list.SelectedItem = "昨天"
            Dim y = Date.Today.AddDays(-1)
            Assert.Equal(New Date(y.Year, y.Month, y.Day, 0, 0, 1), p.StartTime)
            Assert.Equal(New Date(y.Year, y.Month, y.Day, 23, 59, 59), p.EndTime)
            ' 本月 runs from the first of the month at 00:00:01 to the end of today.
            list.SelectedItem = "本月"
            Assert.Equal(New Date(Date.Today.Year, Date.Today.Month, 1, 0, 0, 1), p.StartTime)
            Assert.Equal(Date.Today.AddHours(23).AddMinutes(59).AddSeconds(59), p.EndTime)
        End Using
    End Sub

    <Fact>
    Public Sub DateTimePicker_RecentWeekCoversSevenDaysWithToday()
        Using f As New Form, p As New UserControlDateTimePicker
            f.Controls.Add(p)
            f.Show()
            Find(Of ComboBox)(p, "ComboBoxList").SelectedItem = "最近一周"
            ' Six days back plus today make seven days; the start is again one second past
            ' midnight.
            Assert.Equal(Date.Today.AddDays(-6).AddSeconds(1), p.StartTime)
            Assert.Equal(Date.Today.AddHours(23).AddMinutes(59).AddSeconds(59), p.EndTime)
        End Using
    End Sub

    <Fact>
    Public Sub DateTimePicker_EndBeforeStartMovesTheEndThreeDaysOn()
        Using f As New Form, p As New UserControlDateTimePicker
            f.Controls.Add(p)
            f.Show()
            Dim raised = 0
            AddHandler p.MyValueChange, Sub(s, e) raised += 1
            ' An end one day before the start is moved to the start plus three days, at the same
            ' time of day, and MyValueChange is raised.
            p.StartTime = New Date(2024, 5, 10, 8, 0, 0)
            p.EndTime = New Date(2024, 5, 9, 8, 0, 0)
            Assert.Equal(New Date(2024, 5, 13, 8, 0, 0), p.EndTime)
            Assert.True(raised > 0)
        End Using
    End Sub

    <Fact>
    Public Sub IPAddr_SetAndGet_ClampsPartsAndIgnoresBadAddresses()
        Using f As New Form, ip As New UserControlIPAddr
            f.Controls.Add(ip)
            f.Show()
            ip.SetIP("127.0.0.1")
            Assert.Equal("127.0.0.1", ip.GetIP())
            ' A three-part address is ignored and the earlier value kept; a part of 300 is clamped
            ' to 255.
            ip.IP = "10.20.30"
            Assert.Equal("127.0.0.1", ip.IP)
            ip.SetIP("192.168.300.4")
            Assert.Equal("192.168.255.4", ip.GetIP())
        End Using
    End Sub

    <Fact>
    Public Sub TerminalCommands_CarryCenterTerminalAndArguments()
        ' Commands read name, center number, terminal id and arguments, ending in ";". A speed of
        ' 300, a short terminal id or port 0 give Nothing.
        Assert.Equal("cmdoverspeed,3,013800001111,90,30;", ModuleTerminalCommand.GetCmdOverSpeed(3, "013800001111", 90, 30))
        Assert.Null(ModuleTerminalCommand.GetCmdOverSpeed(3, "013800001111", 300, 30))
        Assert.Null(ModuleTerminalCommand.GetCmdOverSpeed(3, "123", 90, 30))
        ' The text is trimmed, with "," written as "\\" and ";" as "//".
        Assert.Equal("cmdsendmsg,3,013800001111,a\\b//c,False;", ModuleTerminalCommand.GetCmdSendMsg(3, "013800001111", " a,b;c ", False))
        Assert.Equal("cmdmodifyip,3,013800001111,127.0.0.1,浙A1,7001;", ModuleTerminalCommand.GetCmdModifyIp(3, "013800001111", "127.0.0.1", "浙A1", 7001))
        Assert.Null(ModuleTerminalCommand.GetCmdModifyIp(3, "013800001111", "127.0.0.1", "浙A1", 0))
    End Sub

    <Fact>
    Public Sub VoiceAdvCommand_TextWithCommaAndSemicolon_ReachesTheGateWhole()
        Dim gate As New ClassNormalGate
        Dim content As String = Nothing, prop As String = Nothing
        AddHandler gate.RecVoiceAdv, Sub(o, ti, advType, c, p)
                                         content = c
                                         prop = p
                                     End Sub
        ' The command from GetCmdVoiceAdv must parse back with the content and the "30,5" property
        ' whole, although both contain separators.
        gate.BatchCommStr(ModuleTerminalCommand.GetCmdVoiceAdv(3, "013800001111", 2, "欢迎乘车,请系好安全带;谢谢", "30,5"), 12, True, Nothing)
        Assert.Equal("欢迎乘车,请系好安全带;谢谢", content)
        Assert.Equal("30,5", prop)
    End Sub

    <Fact>
    Public Sub TaxiFeeSetCommand_JsonWithSeveralMembers_ReachesTheGateWhole()
        Dim gate As New ClassNormalGate
        Dim feeSet As ClassTaxiFeeSet = Nothing
        AddHandler gate.RecCmdTaxiFeeSet, Sub(o, ti, f) feeSet = f
        ' The JSON's comma between members must not split the command; nightPrice 3.2 is the
        ' second member.
        gate.BatchCommStr(ModuleTerminalCommand.GetCmdTaxiFeeSet(3, "013800001111", "{""dayPrice"":2.5,""nightPrice"":3.2}"), 12, True, Nothing)
        Assert.Equal(3.2D, feeSet.nightPrice)
    End Sub

    <Fact>
    Public Sub TencentToiletReport_DropsOnlyTheHsEntry()
        Dim toilet As New Toilet.ClassToilet
        toilet.male.kvList.Add(New KeyValuePair(Of String, Integer)("washstand_1", 1))
        ' The Hs extension of 5 is added and then InitExtension runs. The serialized body must
        ' keep only washstand_1, with its count as the string "1", followed by "in":0.
        toilet.male.AddExtensionHs(5)
        toilet.male.InitExtension()
        Dim body = New Toilet.ClassTencentToiletAsync().BatchJson(New CommonDll.ClassJSONHelper().JsonSerializer(toilet))
        Assert.Contains("""male"":{""extension"":""{""washstand_1"":""1""}"",""in"":0", body)
    End Sub
End Class
