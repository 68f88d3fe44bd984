' Shows a text report in an embedded web browser and lets the user save its visible text as a
' file. The caller must set fileStr before the form loads. The Load handler navigates to it, and
' the save menu later reads the rendered body text back out of the browser.
Option Explicit On

Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.CompilerServices
Imports System.Drawing.Imaging


Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Imports NetLibrary.Mapx
Imports System.Web


Public Class FormReportTxt
    Property fileStr() As String

    Private Sub FormReportTxt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            WebBrowserFile.Navigate(fileStr)
            Me.Refresh()
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormReportTxt_Load")
        End Try

    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        Try
            With My.Computer.FileSystem
                Dim fileName As String = .SpecialDirectories.MyDocuments & "\" & Now.ToString("yyyyMMdd") & ".txt"
                Dim strTemp As String = WebBrowserFile.Document.Body.InnerText.ToString

                ' Append is False, so every save made on the same day overwrites that day's
                ' yyyyMMdd.txt in My Documents instead of adding to it.
                .WriteAllText(fileName, strTemp, False, System.Text.Encoding.Default)

                MsgBox("保存到：" & fileName, MsgBoxStyle.Information, appDisplayTitle)
            End With
        Catch ex As Exception
            MsgBox("保存失败！", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
End Class
