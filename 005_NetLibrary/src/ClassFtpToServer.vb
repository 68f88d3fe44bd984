' Sends files to and fetches files from an FTP server with FtpWebRequest, logging failures through
' ClassMyLog. Uploads read the whole local file and report success only for a 226 ClosingData
' reply. Downloads first ask GetLastDate for the server timestamp and skip the transfer when it
' matches the one kept in lastDownDate. While copying, they raise OnProcess with a percentage
' worked out from the byte count in the server's status text. Each method returns False, or
' Nothing for the date, on failure, and hands back the FTP status code by reference where it takes
' one.
Imports System.Drawing
Imports System.Net
Imports CommonDll
Imports System.Text.RegularExpressions
Imports System.IO
''' <summary>
''' 从指定文件目录向FTP服务器发送文件
''' </summary>
''' <remarks></remarks>
Public Class ClassFtpToServer

#Region "Event"
    ''' <summary>
    ''' 下载进度事件
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    Public Event OnProcess(ByVal p As Integer)
#End Region
    ''' <summary>
    ''' This holds the server timestamp of the last download made by this instance; Nothing
    ''' equals DateTime.MinValue. It is recorded only after a transfer completes, so a failed
    ''' transfer is tried again on the next call.
    ''' </summary>
    Private lastDownDate As DateTime = Nothing
    ''' <summary>
    ''' 上传图片到ftp服务器，
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FtpUploadFile(ByVal ftpServer As String, subDir As String, userName As String, pass As String,
                                  ByVal ftpFile As String, ByRef statusCode As System.Net.FtpStatusCode) As Boolean
        ' Returns True only when the server answers the upload with ClosingData; statusCode keeps
        ' its previous value if an exception occurs.
        Try

            If Not ftpServer.Contains("ftp://") Then
                ftpServer = String.Format("ftp://{0}", ftpServer)
            End If
            Dim fileName As String = ModuleFuctions.GetFileNameFromDir(ftpFile)
            If subDir.Length > 0 Then
                If Not subDir.EndsWith("/") Then
                    subDir = String.Format("{0}/", subDir)
                End If
            End If

            Dim reqFTP As System.Net.FtpWebRequest =
               CType(WebRequest.Create(New Uri(String.Format("{0}/{1}{2}", ftpServer, subDir, fileName))),
                     System.Net.FtpWebRequest)
            reqFTP.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            reqFTP.Credentials = New Net.NetworkCredential(userName, pass)
            ' The whole file is read into memory so ContentLength can be set before the request
            ' stream is opened.
            Dim buffer As Byte() = System.IO.File.ReadAllBytes(ftpFile)
            reqFTP.ContentLength = buffer.Length

            Using stream As IO.Stream = reqFTP.GetRequestStream()
                stream.Write(buffer, 0, buffer.Length)
            End Using
            Using response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                statusCode = response.StatusCode
                ClassMyLog.WriteEntry(response.StatusDescription & "  " & response.StatusCode)
                If response.StatusCode = FtpStatusCode.ClosingData Then
                    Return True
                End If
                Return False
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ftp")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 从FTP服务器下载文件，文件时间未变时不重复下载
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DownloadFile(ftpFileUri As String, userName As String, pass As String,
                                 ByVal saveTo As String, ByRef statusCode As System.Net.FtpStatusCode) As Boolean
        ' Returns True both after a full download and when the server timestamp matches the last
        ' completed download, and False when the timestamp cannot be read.
        Try
            Dim lastDate As DateTime = GetLastDate(ftpFileUri, userName, pass)
            ' GetLastDate returns Nothing, that is DateTime.MinValue, on any failure, which is
            ' treated as the file not existing yet.
            If lastDate = Nothing Then
                '文件可能还没生成
                Return False
            End If
            If lastDownDate = lastDate Then
                Return True

            End If
            Dim reqftp As FtpWebRequest = CType(WebRequest.Create(New Uri(ftpFileUri)), FtpWebRequest)
            With reqftp
                .Method = WebRequestMethods.Ftp.DownloadFile
                .UseBinary = True
                .Credentials = New Net.NetworkCredential(userName, pass)
            End With
            Using res As FtpWebResponse = CType(reqftp.GetResponse(), FtpWebResponse)
                Dim resStream As Stream = res.GetResponseStream()
                ' Download: 226 Transfer complete.(18030 bytes of data in 0.00 seconds (3.76 Mbytes / s))
                Dim r As New Regex("\(\d+")
                Dim match As Match = r.Match(res.StatusDescription)
                Dim bytes As Integer = 0
                If match.Success Then
                    Dim tmpStr As String = match.Result("${0}")
                    tmpStr = tmpStr.Remove(0, 1)
                    bytes = CType(tmpStr, Integer)
                End If
                Dim oFile As New FileStream(saveTo, FileMode.Create)

                Try
                    Dim buffer(2047) As Byte
                    Dim read As Integer = resStream.Read(buffer, 0, buffer.Length)
                    While read > 0
                        If bytes > 0 Then
                            ' The percentage uses the bytes already written before this chunk and
                            ' is rounded by CType. Only multiples of 5 are raised: with 18030
                            ' bytes and 2048-byte chunks the first report is 0, while 2048 gives
                            ' 11 and is skipped.
                            Dim proces As Integer = CType((oFile.Length / bytes) * 100, Integer)
                            If (proces Mod 5) = 0 Then
                                '100当中的每5汇报一次
                                RaiseEvent OnProcess(proces)
                            End If
                        End If

                        oFile.Write(buffer, 0, read)
                        read = resStream.Read(buffer, 0, buffer.Length)
                    End While
                    oFile.Flush()
                    oFile.Close()
                    ' Recorded only after the whole stream has been copied and closed.
                    lastDownDate = lastDate
                    Return True
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "DownloadFile1")
                Finally
                    oFile.Close()
                End Try
                Return False
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DownloadFile")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the file's modification time with the GetDateTimestamp method; the parameter takes the
    ''' full file URI, despite its name.
    ''' </summary>
    Public Function GetLastDate(ftpServer As String, userName As String, pass As String) As DateTime
        Try
            Dim reqftp As FtpWebRequest = CType(WebRequest.Create(New Uri(ftpServer)), FtpWebRequest)
            With reqftp
                .Method = WebRequestMethods.Ftp.GetDateTimestamp
                .UseBinary = True
                .Credentials = New Net.NetworkCredential(userName, pass)
            End With
            Using ftpWebResponse As FtpWebResponse = CType(reqftp.GetResponse(), FtpWebResponse)
                Dim dt As DateTime = ftpWebResponse.LastModified

                Return dt
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastDate")
        End Try
        Return Nothing
    End Function
End Class
