' Shows a report file in an embedded browser and saves its rendered text to My Documents. The
' caller must set fileStr before the form loads, because Load navigates to it; saving then reads
' the page body's plain text.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Text

Public Class FormReportTxt
    Public Property fileStr As String

    Private Sub FormReportTxt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            WebBrowserFile.Navigate(fileStr)
            Me.Refresh()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormReportTxt_Load")
        End Try
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        Try
            With My.Computer.FileSystem
                '保存txt
                Dim sFile As String = .SpecialDirectories.MyDocuments & "\" & Now.ToString("yyyyMMdd") & ".txt"
                Dim sContent As String = WebBrowserFile.Document.Body.InnerText.ToString   '内容
                ' The append argument is False, so a second save on the same day replaces the
                ' earlier file.
                .WriteAllText(sFile, sContent, False, Encoding.Default)
                MsgBox("保存到：" & sFile, MsgBoxStyle.Information, GetDisplayTitle())
            End With
        Catch ex As Exception
            ' Any failure here, including a page that has not loaded, shows only this generic
            ' message and is not logged.
            MsgBox("保存失败！", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

End Class
