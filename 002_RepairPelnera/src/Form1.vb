Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Public Class Form1

    ''' <summary>
    ''' Shows the startup warning in the log box; if that fails, the error appears as a critical
    ''' message box, because the log itself may be what failed.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            WriteLog("将删除监控软件的配置文件，如有问题请在回收站恢复,只能在无法打开软件时使用。")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Every status, deletion and error message in this form is appended here as its own line.
    ''' </summary>
    Sub WriteLog(ByVal s As String)
        RichTextBoxLog.AppendText(s & vbNewLine)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The per-user local application data folder, e.g. "...\Local Settings\Application Data".
            Dim dic As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

            ' Nothing is searched or deleted unless the user answers OK.
            If MsgBox("确认是否执行！", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

            Dim dirExists As Boolean = My.Computer.FileSystem.DirectoryExists(dic)
            With My.Computer.FileSystem
                ' A missing folder throws, which the outer Catch logs, ending the run.
                For Each dicName As String In ListDirectories(dic)

                    ' The test runs on the full lowercased path, so every subfolder beneath a
                    ' folder whose name contains "pelnera.exe" matches as well.
                    If dicName.ToLower.Contains("pelnera.exe") Then
                        For Each fileName As String In .GetFiles(dicName, FileIO.SearchOption.SearchAllSubDirectories, "*")
                            If fileName.ToLower.Contains("user.config") Then
                                WriteLog("删除文件" & fileName)
                                Try
                                    ' With ThrowException, cancelling a dialog raises an
                                    ' exception. The inner Catch logs it so the remaining files
                                    ' are still processed.
                                    .DeleteFile(fileName, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                                Catch ex As OperationCanceledException
                                    WriteLog("用户已取消删除" & fileName)
                                Catch ex As Exception
                                    WriteLog(ex.Message)
                                End Try
                            End If

                        Next
                    End If

                Next
            End With


        Catch ex As Exception
            ' Errors outside the per-file block, such as those from GetFiles, end the whole run
            ' after being logged.
            WriteLog(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Walks the tree with an explicit stack instead of recursion and returns every directory below
    ''' root, but not root itself; for example, root's direct children are added first, then the
    ''' children of the last one pushed.
    ''' </summary>
    Private Function ListDirectories(ByVal root As String) As List(Of String)
        Dim result As New List(Of String)
        Dim pending As New Stack(Of String)
        pending.Push(root)
        While pending.Count > 0
            Dim current As String = pending.Pop()
            ' Folders the current user may not read are skipped together with their subtrees,
            ' while any other exception reaches the caller.
            Try
                For Each d As String In Directory.GetDirectories(current)
                    result.Add(d)
                    pending.Push(d)
                Next
            Catch ex As UnauthorizedAccessException
            End Try
        End While
        ' The list is empty when root has no readable subdirectories.
        Return result
    End Function
End Class
