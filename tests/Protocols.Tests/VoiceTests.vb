Imports WindowsControlLibrary
Imports WindowsControlLibrary.Voice

''' <summary>
''' The taxi voice server's terminal messages (Voice.ModuleFunction): 7E, command, terminal id
''' BCD[10], user id BCD[5], channel, content length WORD, content, 7F.
''' </summary>
Public Class VoiceTests
    Private Shared Function Pack(cmd As Byte, content As Byte()) As Byte()
        Return Cat({&H7E, cmd}, Bcd("00000000013912345678"), Bcd("0000012345"), {3}, W(content.Length), content, {&H7F})
    End Function

    <Fact>
    Public Sub LoginHeartbeatAndCallMessages_AreBuiltAsTheLayoutSays()
        Assert.Equal(Pack(1, New Byte() {}), ModuleFunction.SendLogin("12345", "013912345678", 3))
        Assert.Equal(Pack(0, New Byte() {}), ModuleFunction.SendHeart("12345", "013912345678", 3))
        ' call source, phone channel, call index WORD, phone length, phone, voice data
        Dim voice As Byte() = {9, 8, 7, 6}
        Assert.Equal(Pack(&HD, Cat({CByte(EnumAccessDeviceType.网约车安卓司机端), 2}, W(300), {11}, Text.Encoding.ASCII.GetBytes("13800138000"), voice)),
                     ModuleFunction.SendCallVoice("12345", "013912345678", 3, EnumAccessDeviceType.网约车安卓司机端, 2, 300, "13800138000", voice))
        Assert.Equal(Pack(&HC, Cat({CByte(EnumAccessDeviceType.网约车安卓司机端), 2}, W(300), {11}, Text.Encoding.ASCII.GetBytes("13800138000"))),
                     ModuleFunction.ReqSendCallVoice("12345", "013912345678", 3, EnumAccessDeviceType.网约车安卓司机端, 2, 300, "13800138000"))
    End Sub
End Class

''' <summary>
''' A voice channel (ClassTaxiVoiceChannel): one speaker at a time, and what one terminal says
''' goes to the others on the channel as 7E, command, result, length WORD, voice, 7F.
''' </summary>
Public Class TaxiVoiceChannelTests
    <Fact>
    Public Sub FloorControl_AndVoiceToTheOtherTerminals_OverLoopback()
        Using a As New LoopbackLink, b As New LoopbackLink
            Dim ch As New ClassTaxiVoiceChannel(3, "00000000013900000001", a.Itcp, False)
            ch.AddTerminal("00000000013900000002", b.Itcp)
            Dim over As Byte() = Nothing
            AddHandler ch.SpeakOverEvent, Sub(o, tid, channelId, startTime, endTime, data) over = {channelId}

            Assert.Equal(EnumVoiceCmdResult.成功, ch.ReqSpeaking("00000000013900000001"))
            Assert.Equal(EnumVoiceCmdResult.失败_通道被占用, ch.ReqSpeaking("00000000013900000002"))

            ch.SendVoiceMsgToAll({1, 2, 3}, a.Itcp, False, False, Nothing, EnumVoiceCmd.通话, EnumVoiceCmdResult.成功)
            Assert.Equal(Cat({&H7E, CByte(EnumVoiceCmd.通话), CByte(EnumVoiceCmdResult.成功)}, W(3), {1, 2, 3}, {&H7F}), b.Receive(9))
            Assert.Empty(a.Receive(1, 300))   ' not back to the speaker

            Assert.Equal(EnumVoiceCmdResult.失败_别人在占用通道您无法结束, ch.EndSpeaking("00000000013900000002"))
            Assert.Equal(EnumVoiceCmdResult.成功, ch.EndSpeaking("00000000013900000001"))
            Assert.Equal(New Byte() {3}, over)
            Assert.Equal(EnumVoiceCmdResult.成功, ch.ReqSpeaking("00000000013900000002"))
        End Using
    End Sub

    <Fact>
    Public Sub ForceSpeakAfterAFloor_RecordsOnlyTheForceSpeakersVoice()
        Using a As New LoopbackLink
            Dim ch As New ClassTaxiVoiceChannel(3, "00000000013900000001", a.Itcp, False)
            Dim recorded As Byte() = Nothing
            AddHandler ch.SpeakOverEvent, Sub(o, tid, channelId, startTime, endTime, data) recorded = data

            Assert.Equal(EnumVoiceCmdResult.成功, ch.ReqSpeaking("00000000013900000001"))
            ' header length 0, two bytes, then the voice that is recorded
            ch.SendVoice({}, "00000000013900000001", False, False, {0, 0, 0, 1, 2, 3}, "", 3, 3)
            Assert.Equal(EnumVoiceCmdResult.成功, ch.EndSpeaking("00000000013900000001"))
            Assert.Equal(New Byte() {1, 2, 3}, recorded)

            Assert.Equal(EnumVoiceCmdResult.成功, ch.ForceSpeak("00000000013900000009", {}, False, ""))
            Assert.Equal(EnumVoiceCmdResult.成功, ch.EndForceSpeak("00000000013900000009"))
            Assert.Empty(recorded)
        End Using
    End Sub
End Class

''' <summary>
''' One user's call dispatch (ClassTaxiVoiceUserID): drivers answer calls by call index; a forced
''' answer takes the call at once, a plain one is awarded after the 3 s of grabbing.
''' </summary>
Public Class TaxiVoiceUserIDTests
    <Fact>
    Public Sub DriverAnswers_TakeTheCallTheyAnswer_NotTheLatestCall()
        Using link As New LoopbackLink
            Dim user As New ClassTaxiVoiceUserID("0000012345", "00000000013900000001", 1, link.Itcp, False)
            Dim src = EnumAccessDeviceType.转接器自动发送_语音
            Dim first = user.AddCallVoice("13800000001", src, 255, "0000012345", 0)
            Dim second = user.AddCallVoice("13800000002", src, 255, "0000012345", 0)
            Dim latest = user.AddCallVoice("13800000003", src, 255, "0000012345", 0)

            user.SetCallVoiceAcked(first, "00000000013900000001", "浙A00001", Nothing, 0, 0, 0, link.Itcp, {}, "13800000001", "13900000001", "0000012345", True, "A")
            user.SetCallVoiceAcked(second, "00000000013900000002", "浙A00002", Nothing, 0, 0, 0, link.Itcp, {}, "13800000002", "13900000002", "0000012345", False, "B")
            Threading.Thread.Sleep(4500)

            Assert.True(user.GetCallVoice(first).IsAcked)
            Assert.Equal("浙A00001", user.GetCallVoice(first).AckVno)
            Assert.True(user.GetCallVoice(second).IsAcked)
            Assert.Equal("浙A00002", user.GetCallVoice(second).AckVno)
            Assert.False(user.GetCallVoice(latest).IsAcked)
        End Using
    End Sub
End Class
