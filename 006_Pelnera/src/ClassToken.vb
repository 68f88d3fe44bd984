''' <summary>
''' Holds token response fields; the constructor starts the three strings as empty rather than
''' Nothing, and expires_in at zero.
''' </summary>
Public Class ClassToken
    Public Property access_token As String
    Public Property token_type As String
    Public Property expires_in As Integer
    Public Property refresh_token As String

    Public Sub New()
        access_token = ""
        token_type = ""
        refresh_token = ""
    End Sub
End Class
