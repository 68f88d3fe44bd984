''' <summary>
''' Holds one log entry's fields: server, tag, time, result code, weixin value and sn.
''' </summary>
Public Class ClassWeixinLog
    Public Property server As String
    Public Property tag As String
    Public Property systemTime As Date
    Public Property actCode As EnumACKResult
    Public Property weixin As String
    Public Property sn As Integer


End Class
