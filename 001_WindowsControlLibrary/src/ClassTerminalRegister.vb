''' <summary>
''' Holds one terminalRegister row's values as ClassTerminalRegisterManager reads and writes them.
''' </summary>
Public Class ClassTerminalRegister
    Property sn As Integer
    Property regMac As String
    Property regType As EnumTerminalRegType
    Property createDate As Date
    Property terminalID As String
End Class
