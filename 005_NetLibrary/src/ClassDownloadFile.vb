' Starts asynchronous file downloads and uploads on one shared WebClient and reports their outcome
' through two events. DownloadFile and UpLoadFIle only begin the transfer. The WebClient
' completion and progress handlers then log each step and re-raise it as oprOver or oprProgress,
' naming the transfer by its UserState. Because the client is shared, only one transfer can run at
' a time. WebClient rejects a second start while busy, and that failure lands in the starting
' method's Catch block.
Imports System.Net.Security
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports CommonDll

Public Class ClassDownloadFile
    Private WithEvents webClient As Net.WebClient = New Net.WebClient
    Public Event oprOver(fileName As String, isErr As Boolean, errMsg As String)
    Public Event oprProgress(fileName As String, p As Integer)
    ''' <summary>
    ''' Raised on success, failure and cancel alike; oprOver fires every time and tells which.
    ''' </summary>
    Private Sub webClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles webClient.DownloadFileCompleted
        Dim msg = ""
        ' An error takes precedence over cancellation, so a cancelled transfer that also failed
        ' reports the error text.
        If e.Error IsNot Nothing Then
            msg = e.Error.Message
        ElseIf e.Cancelled Then
            msg = "Cancelled"
        End If
        ClassMyLog.WriteEntry($"{e.UserState},{msg}下载完成")
        ' isErr is derived from whether a message was set. For example, a cancel gives isErr True
        ' with errMsg "Cancelled", and a success gives False with an empty message.
        RaiseEvent oprOver(CStr(e.UserState), msg.Length > 0, msg)
    End Sub
    Private Sub webClient_DownloadDataCompleted(sender As Object, e As Net.DownloadDataCompletedEventArgs) Handles webClient.DownloadDataCompleted
    End Sub
    Private Sub webClient_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles webClient.DownloadProgressChanged
        ClassMyLog.WriteEntry($"{e.UserState},下载进度{e.ProgressPercentage}")
        ' Download starts pass no user token, so the name reported here is whatever an empty
        ' UserState converts to.
        RaiseEvent oprProgress(CStr(e.UserState), e.ProgressPercentage)
    End Sub
    Private Sub webClient_UploadDataCompleted(sender As Object, e As Net.UploadDataCompletedEventArgs) Handles webClient.UploadDataCompleted
    End Sub

    Private Sub webClient_UploadFileCompleted(sender As Object, e As Net.UploadFileCompletedEventArgs) Handles webClient.UploadFileCompleted
        Dim msg = ""
        If e.Error IsNot Nothing Then
            msg = e.Error.Message
        ElseIf e.Cancelled Then
            msg = "Cancelled"
        End If
        ClassMyLog.WriteEntry($"{e.UserState},{msg}上传完成")
        RaiseEvent oprOver(CStr(e.UserState), msg.Length > 0, msg)
    End Sub

    Private Sub webClient_UploadProgressChanged(sender As Object, e As Net.UploadProgressChangedEventArgs) Handles webClient.UploadProgressChanged
        ClassMyLog.WriteEntry($"{e.UserState},上传进度{e.ProgressPercentage}")
        RaiseEvent oprProgress(CStr(e.UserState), e.ProgressPercentage)
    End Sub
    ''' <summary>
    ''' Accepts a server certificate only when the platform reports no policy errors. Otherwise the
    ''' HTTPS download fails and the failure arrives through e.Error.
    ''' </summary>
    Private Shared Function ValidateServerCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' isErr and errMsg are written only when starting the download throws. On a normal start they
    ''' keep the caller's values, so the caller must initialise them.
    ''' </summary>
    Public Sub DownloadFile(url As String, savePath As String, ByRef isErr As Boolean, ByRef errMsg As String, Optional fileName As String = "")
        Try
            With webClient
                ' ServicePointManager holds this callback process-wide, so it also applies to
                ' other HTTPS requests in the process.
                ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)
                Dim origFileName As String = Path.GetFileName(url)
                ' A malformed url throws here and is reported through isErr and errMsg.
                Dim uri As New Uri(url)
                If fileName.Length > 0 Then
                    origFileName = fileName
                End If
                If Not Directory.Exists(savePath) Then
                    Directory.CreateDirectory(savePath)
                End If
                ' The target is savePath and the name joined with a backslash. For example, "C:\d"
                ' and "b.zip" give "C:\d\b.zip".
                .DownloadFileAsync(uri, String.Format("{0}\{1}", savePath, origFileName))
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, NameOf(DownloadFile))
            isErr = True
            errMsg = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' mode is passed as the HTTP method. fileName serves as both the local file to send and the
    ''' user token, so both events report it.
    ''' </summary>
    Public Sub UpLoadFIle(url As String, mode As String, fileName As String)
        Try
            With webClient
                Dim origFileName As String = Path.GetFileName(url)
                Dim uri As New Uri(url)
                .UploadFileAsync(uri, mode, fileName, fileName)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, NameOf(UpLoadFIle))
            ' A failure to start is reported through oprOver, unlike DownloadFile, which reports
            ' it through ByRef arguments.
            RaiseEvent oprOver(fileName, True, ex.Message)
        End Try
    End Sub

End Class
