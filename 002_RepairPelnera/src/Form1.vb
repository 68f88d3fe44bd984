Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            WriteLog("将删除监控软件的配置文件，如有问题请在回收站恢复,只能在无法打开软件时使用。")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Sub WriteLog(ByVal s As String)
        RichTextBoxLog.AppendText(s & vbNewLine)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim dic As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ' Drops the last four characters of the temp path, assuming it ends in "Temp", so
            ' "...\Local Settings\Temp" becomes "...\Local Settings\Application Data". A path
            ' shorter than four characters throws here.
            dic = dic.Remove(dic.Length - 4, 4)
            dic += "Application Data"

            If MsgBox("确认是否执行！", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

            Dim dirExists As Boolean = My.Computer.FileSystem.DirectoryExists(dic)
            With My.Computer.FileSystem
                ' A missing folder throws, which the outer Catch logs, ending the run.
                For Each dicName As String In .GetDirectories(dic, FileIO.SearchOption.SearchAllSubDirectories)

                    If dicName.ToLower.Contains("pelnera.exe") Then
                        For Each fileName As String In .GetFiles(dicName, FileIO.SearchOption.SearchAllSubDirectories, "*")
                            If fileName.ToLower.Contains("user.config") Then
                                WriteLog("删除文件" & fileName)
                                Try
                                    ' With ThrowException, cancelling a dialog raises an
                                    ' exception. The inner Catch logs it so the remaining files
                                    ' are still processed.
                                    .DeleteFile(fileName, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                                Catch ex As Exception
                                    WriteLog("用户已取消删除" & fileName)
                                End Try
                            End If

                        Next
                    End If

                Next
            End With


        Catch ex As Exception
            WriteLog(ex.Message)
        End Try


    End Sub
End Class
