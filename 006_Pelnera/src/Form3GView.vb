''' <summary>
''' Shows a WebBrowser that goes on load to the address stored by SetNavi. SetNavi turns the string
''' into default-encoding bytes and decodes them as UTF-8, so it must be called before the form
''' loads.
''' </summary>
Public Class Form3GView
    Private naviStr As String

    Private Sub Form3GView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me.WebBrowser3G
            .Navigate(naviStr)
        End With
    End Sub

    Public Sub SetNavi(ByVal s As String)
        Dim bs As Byte() = System.Text.Encoding.Default.GetBytes(s)
        s = System.Text.Encoding.UTF8.GetString(bs) ''utf-8
        Me.naviStr = s
    End Sub
End Class
