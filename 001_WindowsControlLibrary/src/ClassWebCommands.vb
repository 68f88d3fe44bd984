''' <summary>网页下发的命令（表 WebCommands 的一行），ClassWebCommandsManager 读写</summary>
Public Class ClassWebCommands
    Public Property sn As Integer
    Public Property centerSn As Integer
    ''' <summary>
    ''' OprTime defaults to creation time and the text fields to empty strings, so a new command
    ''' holds no Nothing in them until set.
    ''' </summary>
    Public Property OprTime As Date = Now
    Public Property OprCmd As String = ""
    Public Property IpAddress As String = ""
    Public Property ComputerName As String = ""
    Public Property UserName As String = ""
    Public Property Batched As Boolean
    Public Property CmdSrc As EnumUserLoginMode
    Public Property cmdResult As EnumACKResult
    Public Property oprState As EnumDatabaseOprState
End Class
