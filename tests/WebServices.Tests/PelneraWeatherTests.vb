Imports System.Text.RegularExpressions

''' <summary>006's weather window against the stand-in's weather widget.</summary>
Public Class PelneraWeatherTests
    <Fact>
    Public Sub WeatherWindow_FramesTheWidgetOfTheConfiguredAddress()
        ' Showing the form writes myWeather.html into the all-users application data folder, and
        ' that file's frame src must be the widget path under the configured address.
        PointAt(GetType(Pelnera.FormWeather), "appWeatherAddr")
        Using f As New Pelnera.FormWeather
            f.Show()
            Windows.Forms.Application.DoEvents()
        End Using
        Dim page = File.ReadAllText(Microsoft.VisualBasic.FileIO.SpecialDirectories.AllUsersApplicationData & "\myWeather.html")
        Dim src = Regex.Match(page, "src=""([^""]+)""").Groups(1).Value.Trim()
        Assert.Equal(Base & "/m/pn12/weather.htm", src)
        ' UTF-8 decoding is needed for the ℃ sign in the widget page to match.
        Using wc As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Assert.Contains("℃", wc.DownloadString(src))
        End Using
    End Sub
End Class

