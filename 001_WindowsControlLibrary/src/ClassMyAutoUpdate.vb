Imports System.Net
Imports Microsoft.VisualBasic.FileIO
Imports CommonDll
Imports System.IO

Public Class ClassMyAutoUpdate
    ''' <summary>
    ''' Base FTP address ending in a slash, set in the constructor and put in front of every request
    ''' path by plain string joining, so names passed in should not start with a slash.
    ''' </summary>
    Dim myFtpBase As String
    ''' <summary>
    ''' Starts as a private box that is never displayed, so messages are only visible after
    ''' CreateLog supplies the caller's box.
    ''' </summary>
    Private logRef As New RichTextBox
    Public Sub New()
        myFtpBase = "ftp://updates.example/"
    End Sub

    ''' <summary>
    ''' Adds one line per call and then scrolls to the caret; s is untyped, so any value is joined
    ''' through its string form.
    ''' </summary>
    Sub WriteLog(ByVal s)
        With logRef
            .AppendText(s & ControlChars.NewLine)
            .ScrollToCaret()
        End With
    End Sub
    ''' <summary>
    ''' 赋值给更新日志空间
    ''' </summary>
    ''' <param name="log"></param>
    ''' <remarks></remarks>
    Public Sub CreateLog(ByVal log As RichTextBox)
        Try
            ' Swaps the log target, so every later WriteLog call from any method writes to the
            ' caller's box.
            logRef = log
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetFtpIniFile(ByVal userName As String, ByVal pass As String, ByVal iniName As String) As Boolean
        Try
            Dim FtpPath As String = myFtpBase & iniName & ".ini"
            Return GetFtpFile(userName, pass, FtpPath)
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 获取更新版本文件
    ''' </summary>
    ''' <param name="userName">用户名</param>
    ''' <param name="pass">密码</param>
    ''' <param name="fileName">更新版本文件名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFtpSingleFile(ByVal userName As String, ByVal pass As String, ByVal fileName As String) As Boolean
        Try
            ' fileName is used as given, so it must include its extension and any subfolder path.
            Dim FtpPath As String = myFtpBase & fileName
            Return GetFtpFile(userName, pass, FtpPath)
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 获取ftp路径下的文件列表（仅文件）
    ''' </summary>
    ''' <param name="userName">用户名</param>
    ''' <param name="pass">密码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFtpFileList(ByVal userName As String, ByVal pass As String) As List(Of String)
        Try
            ' Lists the base directory itself; ListDirectory returns bare names, one per line.
            Dim ftpRq As FtpWebRequest = WebRequest.Create(myFtpBase)
            ftpRq.Method = Net.WebRequestMethods.Ftp.ListDirectory
            ftpRq.Credentials = New NetworkCredential(userName, pass)
            Try
                Using ftpResponse As FtpWebResponse = ftpRq.GetResponse()
                    WriteLog(ftpResponse.BannerMessage)
                    WriteLog(ftpResponse.ResponseUri.ToString)
                    WriteLog(ftpResponse.StatusDescription)
                    Dim responseStream As IO.Stream = ftpResponse.GetResponseStream()
                    Dim readStream As New IO.StreamReader(responseStream)
                    Dim filelist As New List(Of String)

                    While Not readStream.EndOfStream
                        Dim itm = readStream.ReadLine()
                        ' Removes every space, including spaces inside names, and empty lines are
                        ' still added.
                        itm = itm.Replace(" ", "")
                        filelist.Add(itm)
                    End While
                    ' Returning inside Using disposes the response on the way out.
                    Return filelist
                End Using
            Catch ex As Exception
                WriteLog(ex.Message)
            End Try
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        ' Reached only after one of the catches logged an error, so callers get Nothing instead of
        ' an empty list on failure.
        Return Nothing
    End Function

    Private Function GetFtpFile(ByVal userName As String, ByVal pass As String, ByVal webRequestUriStr As String) As Boolean
        Try
            Dim filename As String() = webRequestUriStr.Split("/")
            Dim Ftpfilename As String = filename(filename.Length - 1)
            ' Downloads go to a temp folder under the application's base directory, which is
            ' created when it is missing.
            Dim savePath As String = System.AppDomain.CurrentDomain.BaseDirectory & "\temp"

            If Not FileIO.FileSystem.DirectoryExists(savePath) Then
                FileIO.FileSystem.CreateDirectory(savePath)
            End If
            Dim saveFile = savePath & "\" & Ftpfilename
            Try
                ' The arguments show a progress dialog, allow 60000 ms for the connection and
                ' overwrite any existing file; with DoNothing, a cancel in the dialog raises no
                ' exception.
                My.Computer.Network.DownloadFile(webRequestUriStr, saveFile, userName, pass, True, 60000, True, FileIO.UICancelOption.DoNothing)
            Catch ex As ArgumentException
                ' Each known exception type logs a fixed message and returns False; the general
                ' Exception catch must stay last or it would hide them.
                WriteLog("驱动器名称无效或下载文件目标名称错误")
                Return False
            Catch ex As IO.IOException
                WriteLog("目标文件已存在")
                Return False
            Catch ex As TimeoutException
                WriteLog("服务器没有在指定的时间内响应")
                Return False
            Catch ex As System.Security.SecurityException
                WriteLog("用户身份验证失败或用户缺少必要的权限，无法执行网络操作")
                Return False
            Catch ex As WebException
                WriteLog("请求被目标 Web 服务器拒绝。")

                Return False
            Catch ex As Exception
                WriteLog(ex.Message)
                Return False
            End Try

        Catch ex As Exception
            ' Only failures outside the download, such as creating the folder, reach here and go
            ' to the shared log rather than the box.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateFtpLink")
            Return False
        End Try
        ' Reached only when DownloadFile returned without throwing.
        Return True
    End Function

End Class
