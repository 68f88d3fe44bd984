' Uploads a file to an FTP server, downloads a file with progress reporting, and reads a remote
' file's modification time with the FTP MDTM command. DownloadFile calls GetLastDate first and
' compares the result with lastDownDate, the timestamp of the last completed download on this
' instance, so an unchanged remote file is not fetched again. Progress is reported through the
' OnProcess event as a whole-number percentage. Every method catches its own exceptions, logs them
' through My.Application.Log and returns False or Nothing instead of throwing.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ClassFtpToServer
    Public Event OnProcess(ByVal p As Integer)
    ''' <summary>
    ''' Timestamp of the last completed download on this instance; it stays Nothing until the first
    ''' download succeeds.
    ''' </summary>
    Private lastDownDate As Date = Nothing
    ''' <summary>
    ''' Returns True only when the server replies ClosingData (226); on any other reply statusCode
    ''' gets that code, and on an exception statusCode is left unchanged.
    ''' </summary>
    Public Function FtpUploadFile(ByVal ftpServer As String, ByVal userName As String, ByVal pass As String, ByVal ftpFile As String, ByRef statusCode As FtpStatusCode) As Boolean
        Try
            Dim request As FtpWebRequest = WebRequest.Create(New Uri(ftpServer))
            request.Method = WebRequestMethods.Ftp.UploadFile '上传文件
            request.Credentials = New NetworkCredential(userName, pass)
            Using reader = New StreamReader(ftpFile)
                ' The local file is read as text and sent as its UTF-8 encoding, so the bytes
                ' uploaded are the re-encoded text.
                Dim fileContents = Encoding.UTF8.GetBytes(reader.ReadToEnd())
                ' ContentLength is the encoded byte count, not the file size on disk.
                request.ContentLength = fileContents.Length
                Using requestStream = request.GetRequestStream()
                    requestStream.Write(fileContents, 0, fileContents.Length)
                End Using
            End Using
            Using response As FtpWebResponse = request.GetResponse()
                My.Application.Log.WriteEntry(response.StatusDescription & "  " & response.StatusCode)
                If response.StatusCode = FtpStatusCode.ClosingData Then
                    Return True
                Else
                    statusCode = response.StatusCode
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ftp")
        End Try
        Return False
    End Function


    Public Function DownloadFile(ByVal ftpFileUri As String, ByVal userName As String, ByVal pass As String, ByVal saveTo As String, ByRef statusCode As FtpStatusCode) As Boolean
        Try
            Dim lastDate As Date = GetLastDate(ftpFileUri, userName, pass)
            ' GetLastDate returns Nothing on failure, so an unreadable timestamp aborts before any
            ' transfer.
            If lastDate = Nothing Then Return False
            ' An unchanged remote timestamp counts as success without touching saveTo.
            If lastDownDate = lastDate Then Return True
            Dim request As FtpWebRequest = WebRequest.Create(New Uri(ftpFileUri))
            With request
                .Method = WebRequestMethods.Ftp.DownloadFile '下载文件
                .UseBinary = True
                .Credentials = New NetworkCredential(userName, pass)
            End With
            Using response As FtpWebResponse = request.GetResponse
                Dim sr As Stream = response.GetResponseStream
                ' Takes the size from the reply text: a description ending "(2048 bytes)" matches
                ' "(2048", the "(" is removed, and len becomes 2048. With no match len stays 0 and
                ' no progress is raised.
                Dim reg As New Regex("\(\d+") '254,245 bytes) 正则获取多少bytes
                Dim mc As Match = reg.Match(response.StatusDescription)
                Dim len As Integer = 0
                If mc.Success Then
                    Dim result As String = mc.Result("${0}")
                    result = result.Remove(0, 1)
                    len = result
                End If
                Dim fs As New FileStream(saveTo, FileMode.Create)
                Try
                    Const buffLen As Integer = 2048
                    Dim buff(buffLen - 1) As Byte
                    Dim i As Integer = sr.Read(buff, 0, buff.Length)
                    While i > 0
                        If len > 0 Then
                            ' The percentage uses the bytes written before this chunk: with len
                            ' 10000 and 5000 bytes written, 5000 / 10000 * 100 = 50, which raises
                            ' OnProcess(50). Values that are not multiples of 5 are skipped.
                            Dim p As Integer = fs.Length / len * 100
                            If p Mod 5 = 0 Then RaiseEvent OnProcess(p)
                        End If
                        fs.Write(buff, 0, i)
                        i = sr.Read(buff, 0, buff.Length)
                    End While
                    fs.Flush()
                    fs.Close()
                    ' lastDownDate moves only after the whole stream is written and flushed, so a
                    ' failed transfer is retried on the next call.
                    lastDownDate = lastDate
                    Return True
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "DownloadFile1")
                Finally
                    ' Runs on every path, including after the explicit Close above; closing a
                    ' FileStream twice does no harm.
                    fs.Close()
                End Try
                Return False
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DownloadFile")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends the raw MDTM command and returns the server's LastModified value; on an exception it
    ''' returns Nothing.
    ''' </summary>
    Public Function GetLastDate(ByVal ftpServer As String, ByVal userName As String, ByVal pass As String) As System.DateTime
        Try
            Dim request As FtpWebRequest = WebRequest.Create(New Uri(ftpServer))
            With request
                .Method = "MDTM"
                .UseBinary = True
                .Credentials = New NetworkCredential(userName, pass)
            End With
            Using response As FtpWebResponse = request.GetResponse
                Return response.LastModified
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastDate")
        End Try
        Return Nothing
    End Function
End Class
