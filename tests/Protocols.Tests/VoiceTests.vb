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
End Class
