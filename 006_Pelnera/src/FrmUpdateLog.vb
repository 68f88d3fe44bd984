''' <summary>
''' The 更新日志 document: the program's update log, the text file updatelog.txt beside the program
''' (AutoUpdate brings it with each update).
''' </summary>
Public Class FrmUpdateLog

    Private Sub FrmUpdateLog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim fn As String = IO.Path.Combine(Application.StartupPath, "updatelog.txt")
        If IO.File.Exists(fn) Then
            Me.TextBoxUpdateLog.Text = IO.File.ReadAllText(fn, System.Text.Encoding.Default)
        Else
            Me.TextBoxUpdateLog.Text = "没有更新日志"
        End If
    End Sub
End Class
