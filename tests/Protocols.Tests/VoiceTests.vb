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
