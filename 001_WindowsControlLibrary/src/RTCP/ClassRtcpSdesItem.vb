' Holds one decoded SDES item, with its type, declared byte length and UTF-8 content, and formats
' the three for logging.
Namespace RTCP
Public Class ClassRtcpSdesItem
    Public Property itemType As EnumRtcpSdesItemType
    Public Property itemLen As Integer
    Public Property content As String = ""
    Public Overrides Function ToString() As String
        Return String.Format("itemType:{0},itemLen:{1},content:{2}", itemType, itemLen, content)
    End Function
End Class
End Namespace
