Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports Microsoft.VisualBasic.Logging
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class FormAutoUpdate
    ''' <summary>
    ''' Serves three purposes: the ini key that holds the update stamp, the base name of the ini
    ''' file fetched from the server ("autoUpdate" plus ".ini"), and the base name of the log file.
    ''' </summary>
    Const myName As String = "autoUpdate"
    Private iniOpr As New ClassIniOpr(myName)

    Const GoogleClientUpdateUserName As String = "clientupdate"
    Const ClientUpdatePass As String = "<password>"

    Const MapxClientUpdateUserName As String = "mapxupdate"

    Const MotoClientUpdateUserName As String = "motoupdate"

    ''' <summary>
    ''' These credentials are passed to every FTP request made by DoDownload.
    ''' </summary>
    Dim username As String = GoogleClientUpdateUserName
    Dim pass As String = ClientUpdatePass

    ''' <summary>
    ''' Default server folder, replaced by the ini value "ftpBase" when that value is non-empty.
    ''' File names are appended to it directly, so any replacement must end with "/".
    ''' </summary>
    Dim myFtpBase As String = "ftp://updates.example/"

    Public Delegate Sub writeLogInvoke(ByVal s As String)
    Public Delegate Sub writeProcessInvoke(ByVal i As Integer)
    Public Delegate Sub DoDownloadInvoke()

    ''' <summary>
    ''' Sets the working folder and the file log, then starts the background worker. DoWork runs
    ''' DoDownload on a pool thread, and RunWorkerCompleted closes this form when DoDownload
    ''' returns.
    ''' </summary>
    Private Sub FormAutoUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Files are swapped in the current directory: it is the folder of autoUpdate.ini.
            My.Computer.FileSystem.CurrentDirectory = GetCurrentRunningDir()
            With My.Application.Log.DefaultFileLogWriter
                .Location = LogFileLocation.Custom
                .CustomLocation = My.Computer.FileSystem.CurrentDirectory
                .BaseFileName = myName
                .LogFileCreationSchedule = LogFileCreationScheduleOption.None
                .Append = True
                .AutoFlush = True
                .Delimiter = "---"
                .TraceOutputOptions = TraceOptions.DateTime
            End With
            ' WorkerReportsProgress must be set before the worker starts, because GetFtpFile calls
            ' ReportProgress and would otherwise get an InvalidOperationException.
            With Me.BackgroundWorkerMain
                .WorkerReportsProgress = True
                .RunWorkerAsync()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormAutoUpdate_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole update on the worker thread. It compares the local stamp with the server
    ''' stamp, asks the user, and downloads every listed file to the temp folder. It then stops the
    ''' listed running exes, renames the local copies to ".tmp", copies the new files in, removes
    ''' the backups and restarts the exes. Any failure before the rename step ends the run without
    ''' touching local files.
    ''' </summary>
    Sub DoDownload()
        Try
            Dim b As Boolean
            Dim dtDate As String
            Dim dtPath As String
            Dim FileInfoPelneRa As FileInfo

            Dim ftpBase As String = iniOpr.ReadINI("ftpBase", Nothing)
            If ftpBase.Length > 0 Then myFtpBase = ftpBase

            ' The file argument is Nothing here. The later read passes the path of the downloaded
            ' copy in the temp folder, so the same key is read from two files.
            dtDate = iniOpr.ReadINI(myName, Nothing)
            ' On a first run the creation time of pelnera.exe is stored as the stamp. dtDate stays
            ' empty for this run, though, so LocalCreationTime keeps the default Date value and
            ' any server stamp counts as newer.
            If dtDate.Length = 0 Then
                WriteLog(String.Format("没有找到INI文件"))
                FileInfoPelneRa = My.Computer.FileSystem.GetFileInfo("pelnera.exe")
                iniOpr.WriteINI(myName, FileInfoPelneRa.CreationTime)

            End If
            Dim LocalCreationTime As New Date
            ' An unparsable stamp is ignored and leaves LocalCreationTime at the default Date
            ' value, which also forces an update.
            Try
                LocalCreationTime = CDate(dtDate)
            Catch ex As Exception
            End Try


            WriteLog(String.Format("本地更新日期{0}", LocalCreationTime))
            WriteLog("向服务器获取更新日期")
            b = GetFtpIniFile(username, pass, myName)
            If b = False Then
                WriteLog("操作失败！")
                Exit Try
            Else
                WriteLog("ini文件下载成功")
            End If

            ' GetFtpFile saves every download in the temp folder. This trailing backslash lets a
            ' bare file name be appended to form its path.
            dtPath = My.Computer.FileSystem.SpecialDirectories.Temp & "\"

            Dim FileCreationTime As New Date
            Try
                FileCreationTime = (CDate(iniOpr.ReadINI(myName, dtPath & "autoUpdate.ini")))

                ' DateDiff with DateInterval.Day counts calendar-day boundaries crossed. A server
                ' stamp later on the same day as the local one gives 0, so no update is made. One
                ' on the next day gives 1.
                If DateDiff(DateInterval.Day, LocalCreationTime, FileCreationTime) <= 0 Then
                    WriteLog("不需要升级!已是最新...")
                    Exit Try
                Else

                    If MsgBox("发现升级文件，是否升级?", MsgBoxStyle.YesNo, "UNIGPS升级") = MsgBoxResult.No Then
                        Exit Try
                    End If
                End If

                WriteLog("正在获取更新文件")
                Dim fileList As List(Of String) = GetFtpFileList(username, pass)
                If fileList Is Nothing Then
                    WriteLog("获取更新文件失败，请重试...")
                    Exit Sub
                End If

                '下载所有文件到本地临时目录
                For Each str As String In fileList
                    b = GetFtpSingleFile(username, pass, Trim(str))
                    If b = True Then
                        WriteLog(str & "文件下载成功")
                    Else
                        WriteLog(str & "文件下载失败")

                        Exit Try
                    End If
                    System.Threading.Thread.Sleep(100)
                Next

                If MsgBox("文件下载成功,是否替换？", MsgBoxStyle.YesNo, "unigps升级") = MsgBoxResult.No Then
                    Exit Try
                End If

                ' Repeats until no listed exe is running. Each pass asks the running ones to close
                ' or kills them, then waits one second before checking again.
                Do
                    If Me.CheckExeFileIsRun(fileList) = True Then
                        Me.CloseExeFile(fileList)
                    Else
                        Exit Do
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop


                Dim RenameFailedFileList As New List(Of String)
                With My.Computer.FileSystem
                    Try
                        '重命名本地文件
                        RenameFailedFileList = RenameAllLocalFile(fileList)
                        If Not RenameFailedFileList Is Nothing Then
                            RestoreAllLocalFile(RenameFailedFileList)
                            Exit Try
                        End If

                        '复制临时目录中的文件至当前目录
                        Dim CopyFailedFileList As List(Of String)
                        ' On failure the returned list holds the names not yet copied. Only their
                        ' ".tmp" backups are restored, and files already copied keep the new
                        ' version.
                        CopyFailedFileList = CopyFilesFromTmpToLocal(fileList, dtPath)
                        If Not CopyFailedFileList Is Nothing Then
                            RestoreAllLocalFile(CopyFailedFileList)
                            Exit Try
                        End If

                        WriteLog("升级成功")
                        ' Runs only after every copy succeeded, so the ".tmp" backups are no
                        ' longer needed. If the server listing includes autoUpdate.ini, the copied
                        ' file replaces the local one and carries the new stamp.
                        DeleteAllLocalTmpFile(fileList, dtPath)

                        b = RunExeFile(fileList)
                    Catch ex As Exception
                        WriteLog(ex.Message)
                    End Try
                End With
            Catch ex As Exception
                WriteLog(ex.Message)
            End Try

        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts each listed name containing ".exe" from the working folder, unless a process with
    ''' that name is already running. It returns False on the first exception, and later names in
    ''' the list are then not started.
    ''' </summary>
    Function RunExeFile(ByVal fileList As List(Of String)) As Boolean
        Dim fileName As String
        Try
            For Each fileName In fileList
                If fileName.Contains(".exe") Then
                    If CheckExeFileIsRun(fileName) = False Then
                        WriteLog("启动" & fileName)
                        Process.Start(My.Computer.FileSystem.CurrentDirectory & "\" & fileName)
                    End If
                End If
            Next
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The process name is the file name with ".exe" removed, for example "pelnera.exe" gives
    ''' "pelnera". Any process found means True. An exception also returns True, so RunExeFile does
    ''' not start that file.
    ''' </summary>
    Function CheckExeFileIsRun(ByVal file As String) As Boolean
        Try
            If file.Contains(".exe") Then
                Dim p As Process
                Dim file_name As String
                file_name = file.Replace(".exe", "")
                For Each p In Process.GetProcessesByName(file_name)
                    Return True
                Next

            End If

            Return False

        Catch ex As Exception
            WriteLog(ex.Message)
            Return True
        End Try
    End Function

    '判断列表中的文件是否运行
    Function CheckExeFileIsRun(ByVal fileList As List(Of String)) As Boolean
        Try
            Dim tmpFile2 As String
            For Each tmpFile As String In fileList
                If tmpFile.Contains(".exe") Then
                    tmpFile2 = tmpFile.Replace(".exe", "")
                    Dim p As Process
                    For Each p In Process.GetProcessesByName(tmpFile2)
                        Return True
                    Next
                End If
            Next
            Return False
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try
    End Function

    '关闭列表中所有正在运行的exe
    Sub CloseExeFile(ByVal fileList As List(Of String))
        Try
            Dim tmpFile2 As String
            For Each tmpFile As String In fileList
                If tmpFile.Contains(".exe") Then
                    tmpFile2 = tmpFile.Replace(".exe", "")
                    Dim p As Process
                    For Each p In Process.GetProcessesByName(tmpFile2)
                        WriteLog("尝试关闭" & tmpFile)
                        ' CloseMainWindow returns False when the process has no main window.
                        ' OrElse then skips the wait and kills at once; otherwise the process gets
                        ' five seconds to exit before it is killed.
                        If Not p.CloseMainWindow() OrElse Not p.WaitForExit(5000) Then p.Kill()
                    Next
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CloseExeFile")
        End Try
    End Sub

    '把临时目录中的文件列表拷贝至程序所在目录
    Function CopyFilesFromTmpToLocal(ByVal fileList As List(Of String), ByVal tmpDir As String) As List(Of String)
        Dim CopyFailedFileList As New List(Of String)(fileList)
        Try
            With My.Computer.FileSystem
                For Each str As String In fileList
                    Dim tmpFile As String
                    tmpFile = .CurrentDirectory & "\" & str
                    ' An existing target is skipped rather than overwritten, because CopyFile
                    ' without the overwrite flag fails when the target exists.
                    If Not .FileExists(tmpFile) Then
                        WriteLog(String.Format("复制文件{0}到本地", str))
                        .CopyFile(tmpDir & str, .CurrentDirectory & "\" & str)
                        CopyFailedFileList.Remove(str)
                    End If
                Next
            End With
            Return Nothing

        Catch ex As Exception
            WriteLog(ex.Message & "CopyFilesFromTmpToLocal")
            Return CopyFailedFileList
        End Try
    End Function

    '删除所有自动下载的临时文件
    Function DeleteAllLocalTmpFile(ByVal fileList As List(Of String), ByVal tmpDir As String) As List(Of String)
        ' Each file has its own Try, so one failed delete does not stop the rest. A missing ".tmp"
        ' or temp file just skips that step.
        Dim DeleteLocalFailedFileList As New List(Of String)
        Try
            With My.Computer.FileSystem
                For Each str As String In fileList
                    Try
                        Dim tmpFile As String
                        tmpFile = .CurrentDirectory & "\" & str
                        ' The ".tmp" backup is removed only when the new file is present in the
                        ' working folder.
                        If .FileExists(tmpFile) Then
                            .DeleteFile(tmpFile & ".tmp")
                            DeleteLocalFailedFileList.Add(str)
                            WriteLog(String.Format("删除文件{0}", tmpFile))
                        End If

                        tmpFile = tmpDir & str
                        If .FileExists(tmpFile) Then
                            .DeleteFile(tmpFile)
                            WriteLog(String.Format("删除文件{0}", tmpFile))
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End With
            Return Nothing

        Catch ex As Exception
            WriteLog(ex.Message & "RestoreAllLocalFile")
            Return DeleteLocalFailedFileList
        End Try

    End Function

    '恢复删除所有已经重命名的旧文件
    Function RestoreAllLocalFile(ByVal fileList As List(Of String)) As List(Of String)
        Dim RestoreLocalFailedFileList As New List(Of String)
        Try
            With My.Computer.FileSystem
                For Each str As String In fileList
                    Dim tmpFile As String
                    tmpFile = .CurrentDirectory & "\" & str
                    If .FileExists(tmpFile & ".tmp") Then
                        .RenameFile(tmpFile & ".tmp", str)
                        RestoreLocalFailedFileList.Add(str)
                    End If
                Next
            End With
            Return Nothing

        Catch ex As Exception
            WriteLog(ex.Message & "RestoreAllLocalFile")
            Return RestoreLocalFailedFileList
        End Try

    End Function

    '重命名本地文件列表对应的文件
    Function RenameAllLocalFile(ByVal fileList As List(Of String)) As List(Of String)
        ' Moves each existing local file aside as "name.tmp" so the copy step can place the new
        ' one. Names with no local file are skipped. Nothing means success; on failure the list
        ' holds the names renamed so far, for RestoreAllLocalFile.
        Dim RenameLocalFailedFileList As New List(Of String)
        Try
            With My.Computer.FileSystem
                For Each str As String In fileList
                    Dim tmpFile As String
                    tmpFile = .CurrentDirectory & "\" & str
                    If .FileExists(tmpFile) Then
                        Try
                            ' An old ".tmp" left by an earlier run is deleted first, because
                            ' RenameFile fails when the new name already exists.
                            If .FileExists(tmpFile + ".tmp") Then
                                .DeleteFile(tmpFile + ".tmp")
                            End If

                            ' RenameFile takes only the new name, without a folder, so the file
                            ' stays in the working folder.
                            .RenameFile(tmpFile, str & ".tmp")
                            RenameLocalFailedFileList.Add(str)
                        Catch ex As Exception
                            WriteLog(ex.Message & "RenameAllLocalFileFailed:" & tmpFile)
                            Return RenameLocalFailedFileList
                        End Try

                    End If
                Next
            End With
            Return Nothing
        Catch ex As Exception
            WriteLog(ex.Message & "RenameAllLocalFile")
            Return RenameLocalFailedFileList
        End Try
    End Function

    ''' <summary>
    ''' Appends "---" and the current time, and writes the entry to the file log from any thread.
    ''' When called off the UI thread, as from the worker, the text box update is queued with
    ''' BeginInvoke, and the caller does not wait for it.
    ''' </summary>
    Sub WriteLog(ByVal s As String)
        s = s & "---" & Now()
        My.Application.Log.WriteEntry(s)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New writeLogInvoke(AddressOf DoWriteLog), New Object() {s})
        Else
            DoWriteLog(s)
        End If
    End Sub

    ''' <summary>
    ''' Must run on the UI thread, because it touches RichTextBoxLog. WriteLog takes care of that.
    ''' </summary>
    Sub DoWriteLog(ByVal s As String)
        Try
            With RichTextBoxLog
                .AppendText(s & vbNewLine)
                .ScrollToCaret()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteLog")
        End Try
    End Sub

    Function GetFtpIniFile(ByVal userName As String, ByVal pass As String, ByVal iniName As String) As Boolean
        Try
            Dim iniWebRequestUriStr As String = myFtpBase & iniName & ".ini"
            Return GetFtpFile(userName, pass, iniWebRequestUriStr)
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try
    End Function


    Function GetFtpSingleFile(ByVal userName As String, ByVal pass As String, ByVal fileName As String) As Boolean
        Try
            Dim iniWebRequestUriStr As String = myFtpBase & fileName
            Return GetFtpFile(userName, pass, iniWebRequestUriStr)
        Catch ex As Exception
            WriteLog(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets a name-only listing of the server folder. Every space is removed from each line, so a
    ''' name containing spaces is changed. Nothing means the request failed, and an empty folder
    ''' gives an empty list.
    ''' </summary>
    Function GetFtpFileList(ByVal userName As String, ByVal pass As String) As List(Of String)

        Try

            Dim ftpRequest As FtpWebRequest = WebRequest.Create(myFtpBase)
            With ftpRequest
                .Method = WebRequestMethods.Ftp.ListDirectory
                .Credentials = New NetworkCredential(userName, pass)
            End With

            Try

                Using ftpResponse As FtpWebResponse = ftpRequest.GetResponse
                    Dim ftpStream As Stream = ftpResponse.GetResponseStream
                    Dim ftpReader As New StreamReader(ftpStream)
                    Dim FileList As New List(Of String)


                    While Not ftpReader.EndOfStream
                        Dim tmpFile As String = ftpReader.ReadLine
                        tmpFile = tmpFile.Replace(" ", "")
                        FileList.Add(tmpFile)
                    End While
                    ' Returning inside Using still disposes the response.
                    Return FileList
                End Using

            Catch ex As Exception
                WriteLog(ex.Message)
            End Try

        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        Return Nothing
    End Function


    Private Function GetFtpFile(ByVal userName As String, ByVal pass As String, ByVal webRequestUriStr As String) As Boolean

        Try
            '比如ftp://www.yyyy.com/file/aaa.txt网址
            Dim files() As String = webRequestUriStr.Split("/")
            '取到文件名aaa.txt
            Dim fileName As String = files(files.Length - 1)
            '文件以流的方式下载到临时目录里
            Dim tempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & fileName

            Dim ftpWebRq As FtpWebRequest = WebRequest.Create(webRequestUriStr)
            With ftpWebRq
                .Method = WebRequestMethods.Ftp.DownloadFile
                '这个一定要设置成true，表示二进制模式（默认是false，字符模式），一定要是二进制，否则是有可能出现乱码的。
                .UseBinary = True
                '在ftp上的用户名和密码
                .Credentials = New NetworkCredential(userName, pass)

            End With

            Try

                ' The local file is created or truncated before the request is made, so a failed
                ' request can still leave an empty file behind.
                Dim fileStream As New FileStream(tempPath, FileMode.Create)
                Using ftpRp As FtpWebResponse = ftpWebRq.GetResponse
                    Dim ftpStream As Stream = ftpRp.GetResponseStream

                    ' The size is taken from the server status text when it holds a parenthesised
                    ' number. For "(12345 bytes)" the match is "(12345", Remove drops the "(" and
                    ' 12345 remains. Without such a number the size stays 0 and no progress is
                    ' reported.
                    Dim fileSizeReg = New Regex("\(\d+")
                    Dim matchFileSize As Match = fileSizeReg.Match(ftpRp.StatusDescription)
                    Dim fileSizeStr As String
                    Dim fileSize As Integer = 0

                    If matchFileSize.Success Then
                        fileSizeStr = matchFileSize.Result("${0}")
                        fileSizeStr = fileSizeStr.Remove(0, 1)
                        fileSize = CInt(fileSizeStr)
                    End If

                    WriteLog(String.Format("准备下载{0}文件({1}字节)", fileName, fileSize))
                    Try

                        ' Reads 2048 bytes at a time.
                        Dim buffer(2047) As Byte
                        Dim readCount As Integer = ftpStream.Read(buffer, 0, buffer.Length)
                        'When reach the end of the stream, the read function will return 0
                        While readCount > 0
                            If fileSize > 0 Then
                                ' Uses the bytes written before this chunk. With a size of 8192
                                ' and 4096 bytes already written, the progress is 50.
                                Dim progress As Integer = CInt((fileStream.Length / fileSize) * 100)
                                BackgroundWorkerMain.ReportProgress(progress)
                            End If
                            fileStream.Write(buffer, 0, readCount)
                            readCount = ftpStream.Read(buffer, 0, buffer.Length)
                        End While
                        fileStream.Flush()
                        fileStream.Close()
                    Catch ex As Exception
                        WriteLog(ex.Message)
                        Return False
                    End Try
                End Using

            Catch ex As Exception
                WriteLog(ex.Message)
                Return False

            End Try


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateFtpLink")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Only starts the request. It returns True once the request is issued, not when the download
    ''' finishes. The request, file name and temp path travel as a three-item object array that
    ''' FtpClientResp unpacks by position.
    ''' </summary>
    Private Function GetFtpFileAsync(ByVal userName As String, ByVal pass As String, ByVal webRequestUriStr As String) As Boolean

        Try
            '比如ftp://www.yyyy.com/file/aaa.txt网址
            Dim files() As String = webRequestUriStr.Split("/")
            '取到文件名aaa.txt
            Dim fileName As String = files(files.Length - 1)
            '文件以流的方式下载到临时目录里
            Dim tempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & fileName

            Dim ftpWebRq As FtpWebRequest = WebRequest.Create(webRequestUriStr)
            With ftpWebRq
                .Method = WebRequestMethods.Ftp.DownloadFile
                '这个一定要设置成true，表示二进制模式（默认是false，字符模式），一定要是二进制，否则是有可能出现乱码的。
                .UseBinary = True
                '在ftp上的用户名和密码
                .Credentials = New NetworkCredential(userName, pass)

            End With
            Dim ftpTpl As Object = New Object() {ftpWebRq, fileName, tempPath}
            ftpWebRq.BeginGetResponse(AddressOf FtpClientResp, ftpTpl)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateFtpLink")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Completion callback for GetFtpFileAsync. It ends the response, parses the size the same way
    ''' GetFtpFile does, creates the temp file, and starts the read chain with a four-item array:
    ''' buffer, stream, file, size.
    ''' </summary>
    Sub FtpClientResp(ByVal ir As IAsyncResult)
        Dim fileName As String
        Try
            Dim ftpTpl As Object = ir.AsyncState
            Dim ftpWebRp As FtpWebRequest = ftpTpl(0)
            fileName = ftpTpl(1)
            Dim tempPath As String = ftpTpl(2)
            Dim ftpRp As FtpWebResponse = ftpWebRp.EndGetResponse(ir)
            Dim ftpStream As Stream = ftpRp.GetResponseStream()
            Try
                Dim buff(2047) As Byte
                Dim fileSizeReg = New Regex("\(\d+")
                Dim matchFileSize As Match = fileSizeReg.Match(ftpRp.StatusDescription)
                Dim fileSizeStr As String
                Dim fileSize As Integer = 0

                If matchFileSize.Success Then
                    fileSizeStr = matchFileSize.Result("${0}")
                    fileSizeStr = fileSizeStr.Remove(0, 1)
                    fileSize = CInt(fileSizeStr)
                End If

                WriteLog(String.Format("准备下载{0}文件({1}字节)", fileName, fileSize))

                Dim fileStream As New FileStream(tempPath, FileMode.Create)


                Dim readTpl As Object = New Object() {buff, ftpStream, fileStream, fileSize}
                ftpStream.BeginRead(buff, 0, buff.Length, AddressOf RespReadAsync, readTpl)
            Catch ex As Exception
                WriteLog(ex.Message)
            End Try

        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each completed read writes its bytes and starts the next read with the same buffer. Reusing
    ''' the buffer works because the write finishes before the next read begins. A read of 0 bytes
    ''' ends the chain, flushes the file and closes it.
    ''' </summary>
    Sub RespReadAsync(ByVal ir As IAsyncResult)
        Try
            Dim readTpl As Object = ir.AsyncState
            Dim buff As Byte() = readTpl(0)
            Dim ftpStream As Stream = readTpl(1)
            Dim fileStream As FileStream = readTpl(2)
            Dim fileSize As Integer = readTpl(3)

            Dim readCount As Integer = ftpStream.EndRead(ir)

            If readCount > 0 Then
                If fileSize > 0 Then
                    Dim progress As Integer = CInt((fileStream.Length / fileSize) * 100)
                    BackgroundWorkerMain.ReportProgress(progress)
                End If
                fileStream.Write(buff, 0, readCount)
                Dim readTplNext As Object = New Object() {buff, ftpStream, fileStream, fileSize}
                ftpStream.BeginRead(buff, 0, buff.Length, AddressOf RespReadAsync, readTplNext)
            Else
                fileStream.Flush()
                fileStream.Close()
            End If
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub

    Private Sub BackgroundWorkerMain_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerMain.DoWork
        DoDownload()
    End Sub

    ''' <summary>
    ''' Raised on the UI thread for each ReportProgress call from GetFtpFile or RespReadAsync.
    ''' </summary>
    Private Sub BackgroundWorkerMain_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorkerMain.ProgressChanged
        With Me.ProgressBarMain
            .Value = e.ProgressPercentage
        End With
    End Sub

    ''' <summary>
    ''' DoDownload catches its own exceptions. The form therefore closes after an update, a decline
    ''' or a failure alike.
    ''' </summary>
    Private Sub BackgroundWorkerMain_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerMain.RunWorkerCompleted
        Me.Close()
    End Sub
End Class
