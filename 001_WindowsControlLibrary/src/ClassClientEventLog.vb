''' <summary>
''' Holds one client connection record and formats it as a comma-separated line of center number,
''' IP, port, user name, online flag, login time and logout time; SN is not included.
''' </summary>
Public Class ClassClientEventLog
    Property IsOnLine As Boolean
    Property LogoutTime As DateTime
    Property LoginTime As DateTime
    Property ClientPort As Integer
    Property ClientIP As String
    Property ClientUserName As String

    Property SN As Integer
    Property centersn As Integer
    Public Overrides Function ToString() As String
        Return centersn & "," & ClientIP & "," & ClientPort & "," & ClientUserName & "," & IsOnLine & "," & LoginTime & "," & LogoutTime
    End Function
End Class
