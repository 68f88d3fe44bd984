' On load, this form writes a small HTML page to the all-users application data folder and shows
' it in the docked browser control. The page holds a single iframe that points to the configured
' weather address.
Imports System.Text
Imports Microsoft.VisualBasic.MyServices

Public Class FormWeather
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Private Sub FormWeather_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim path As String
        With My.Computer.FileSystem
            path = .SpecialDirectories.AllUsersApplicationData & "\myWeather.html"
            ' WriteAllText below runs in append mode, so deleting the old file first leaves only
            ' this load's markup in it.
            If .FileExists(path) Then
                .DeleteFile(path)
            End If
            .WriteAllText(path, writer(), True)
            With WebBrowserWeather
                .Navigate(path)
            End With
        End With
    End Sub

    Private Shared Function writer() As String
        Dim sb As New StringBuilder()
        sb.Append("<iframe src=""" & My.Settings.appWeatherAddr & "/m/pn12/weather.htm "" width=""245"" height=""110"" marginwidth=""0""")
        sb.Append("")
        sb.Append("marginheight=""0"" hspace=""0"" vspace=""0"" frameborder=""0"" scrolling=""no""></iframe>")
        Return sb.ToString
    End Function
End Class
