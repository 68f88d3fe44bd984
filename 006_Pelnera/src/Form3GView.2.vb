''' <summary>
''' Stores an address from SetNavi, reinterpreting its default-code-page bytes as UTF-8, and opens
''' it in the browser on load, so SetNavi must run first.
''' </summary>
Public Class Form3GView
    Dim naviStr As String

    Private Sub Form3GView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me.WebBrowser3G
            .Navigate(naviStr)
        End With

    End Sub

    Public Sub SetNavi(ByVal s As String)
        Dim t As Byte() = System.Text.Encoding.Default.GetBytes(s)
        s = System.Text.Encoding.UTF8.GetString(t)
        naviStr = s
    End Sub
End Class
