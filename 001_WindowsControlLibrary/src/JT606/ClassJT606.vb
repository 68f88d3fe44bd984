' Wraps content in an ASCII frame: '@', two-digit terminal ID, command character, two-hex-digit
' content length, content, two-hex-digit additive checksum from ModuleCRC, then '#'.
Imports NetLibrary
Imports System.Text

Namespace JT606
Public Class ClassJT606
    Property ID As Byte '终端编号
    Public Function EscapeBasic(ByVal cmd As EnumCommand, ByVal content As String) As String
        Dim f = "@" + ID.ToString("D2") + Chr(cmd) + content.Length.ToString("X2") + content
        Dim bt = System.Text.Encoding.ASCII.GetBytes(f)
        Dim crc As Byte = ModuleCRC.GetAddCrc(bt, False, 1, bt.Length - 1)
        f = f + crc.ToString("X2")
        f = f + "#"
        Return f

    End Function
End Class
End Namespace
