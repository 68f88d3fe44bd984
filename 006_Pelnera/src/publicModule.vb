' Holds the client's shared state and wraps web calls in one place. The shared state covers the
' server address and API base URL, the login token, the vehicle, user and group managers, and the
' outgoing message queue. DoGet and DoPost read loginToken.access_token to build a bearer
' authorization header, so they return Nothing until a token has been set. DoPostToken does not
' need a token, posts to the URL it is given, and retries on failure. The generic call helpers
' unwrap the returned WSPacket, decompressing and deserializing its result. Failures are reported
' through a message box or the log and never by an exception to the caller.
Imports Pelnera.ClassMonitor
Imports System.Net
Imports System.Web
Imports System.Collections.Specialized
Imports CommonDll
Imports System.Threading
Imports WindowsControlLibrary
Imports NetLibrary
Imports Newtonsoft.Json.Linq
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module publicModule
    Public serverIP As String = ""

    Public serverPort As Integer
    Public appCopyRight As String = ""
    Public appDisplayTitle As String = ""
    Public appGaodeKey As String = ""
    Private serverUrlValue As String = My.Settings.appDomain
    ''' <summary>
    ''' Module fields are initialized in textual order, so serverUrlValue must stay above this line
    ''' or baseUrl would be built from an empty server URL.
    ''' </summary>
    Public baseUrl As String = $"{serverUrl}/ws/api/"
    Public Property serverUrl As String
        Get
            Return serverUrlValue
        End Get
        Set(value As String)
            serverUrlValue = value
            baseUrl = $"{value}/ws/api/"
        End Set
    End Property
    Public oilAddValue As Double
    Public oilSubValue As Double
    Public overSpeedValue As Integer
    Public lowSpeedValue As Integer
    Public isWriteLog As Boolean
    ''' <summary>
    ''' Starts as a synchronized Hashtable wrapper, but the vehiclelist setter accepts any
    ''' Hashtable, so a replacement keeps that wrapping only if the caller supplies one.
    ''' </summary>
    Private vehiclelistValue As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' A new GUID is generated each time the process starts, so the id is not kept across runs.
    ''' </summary>
    Public clientId As String = Guid.NewGuid().ToString
    Public loginToken As New ClassToken
    Public monitorTid As New ClassHashtableHelper(Of String)
    Public _frmGisClientNew As FrmGisClientNew = New FrmGisClientNew
    Property vehiclelist As Hashtable
        Get
            Return vehiclelistValue
        End Get
        Set(value As Hashtable)
            vehiclelistValue = value
        End Set
    End Property

    Private userInfoValue As New ClassUserInfo

    Property UserInfo As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(value As ClassUserInfo)
            userInfoValue = value
        End Set
    End Property

    Private uvManagerValue As New ClassUserVehicleManager

    Property UvManager As ClassUserVehicleManager
        Get
            Return uvManagerValue
        End Get
        Set(value As ClassUserVehicleManager)
            uvManagerValue = value
        End Set
    End Property

    Private groupManagerValue As New ClassGroupManager

    Property GroupManager As ClassGroupManager
        Get
            Return groupManagerValue
        End Get
        Set(value As ClassGroupManager)
            groupManagerValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the raw WSPacket without checking ErrorCode or decompressing GResult. It returns
    ''' Nothing when the token is empty, when the transport fails (after a message box), or when an
    ''' exception occurs. A Nothing token raises on .Length inside the Try and is logged.
    ''' </summary>
    Public Function DoGet(serviceUri As String, pList As List(Of KeyValuePair(Of String, String)), src As String) As WSPacket
        Try
            Dim isok As Boolean
            Dim pl As New List(Of KeyValuePair(Of String, String))
            If loginToken.access_token.Length = 0 Then
                ClassMyLog.WriteEntry($"token为空,{src}")
                Return Nothing
            End If
            pl.Add(New KeyValuePair(Of String, String)("authorization", $"bearer {loginToken.access_token}"))
            ' serviceUri is passed to the caller object as well as being appended to the request
            ' URL.
            Dim obyHttp As New ClassWebApiCallSync(Of WSPacket)(serviceUri, isWriteLog, pl)
            Dim errMsg As String = ""
            ClassMyLog.WriteEntry($"DoGet2,{serviceUri},{src}")
            ' The URL is baseUrl, then a slash, then serviceUri; pList is forwarded unchanged.
            Dim br As WSPacket = obyHttp.GetWebApiCallData($"{baseUrl}/{serviceUri}", pList, isok, errMsg)
            If Not isok Then
                MsgBox($"服务失败{errMsg}", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                Return Nothing
            End If
            Return br
        Catch ex As Exception
            ClassMyLog.WriteException(ex, ex.StackTrace)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same transport as the non-generic DoGet, but it unwraps the packet into T. Return Nothing
    ''' yields T's default value, so for a value type such as Integer a failure returns 0, which
    ''' cannot be told apart from a real 0.
    ''' </summary>
    Public Function DoGet(Of T)(serviceUri As String, pList As List(Of KeyValuePair(Of String, String)), src As String) As T
        Try
            Dim isok As Boolean
            Dim pl As New List(Of KeyValuePair(Of String, String))
            If loginToken.access_token Is Nothing OrElse loginToken.access_token.Length = 0 Then
                ClassMyLog.WriteEntry($"token为空,{src}")
                Return Nothing
            End If
            pl.Add(New KeyValuePair(Of String, String)("authorization", $"bearer {loginToken.access_token}"))
            Dim obyHttp As New ClassWebApiCallSync(Of WSPacket)(serviceUri, isWriteLog, pl)
            Dim errMsg As String = ""
            ClassMyLog.WriteEntry($"DoGet1,{serviceUri},{src}")
            Dim br As WSPacket = obyHttp.GetWebApiCallData($"{baseUrl}/{serviceUri}", pList, isok, errMsg)
            If Not isok Then
                MsgBox($"服务失败{errMsg}", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                Return Nothing
            End If
            ' Only the ok code leads to a result. An isZip value other than GZip, Zip or None also
            ' falls through to the default return.
            Select Case br.ErrorCode
                Case EnumWsResult.ok
                    Select Case br.isZip
                        Case NetLibrary.ModuleEnum.EnumIsZip.GZip
                            ' GResult is converted to a string and passed to the deserializer
                            ' matching the compression flag.
                            Return ClassJSONHelper.JsDeserializeGZipShared(Of T)(CStr(br.GResult))
                        Case NetLibrary.ModuleEnum.EnumIsZip.Zip
                            Return ClassJSONHelper.JsDeserializeZipShare(Of T)(CStr(br.GResult))
                        Case NetLibrary.ModuleEnum.EnumIsZip.None
                            Return ClassJSONHelper.JsDeserializeShared(Of T)(CStr(br.GResult))
                    End Select

                Case Else
                    ' Shows the error code's enum member name; for a code that is not a defined
                    ' member, Enum.GetName returns Nothing and the box shows no text.
                    MsgBox([Enum].GetName(GetType(EnumWsResult), br.ErrorCode), MsgBoxStyle.Information, My.Resources.strAppTitle)
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' POST counterpart of the generic DoGet, sending body with contentType through
    ''' ClassMVCCallSync and unwrapping the WSPacket the same way. The token must still be non-empty
    ''' even when a header is supplied.
    ''' </summary>
    Public Function DoPost(Of T)(serviceUri As String, body As String, src As String, Optional contentType As String = "application/json", Optional header As NameValueCollection = Nothing) As T
        Try
            Dim isok As Boolean
            If loginToken.access_token.Length = 0 Then
                ClassMyLog.WriteEntry($"token为空,{src}")
                Return Nothing
            End If
            ' The bearer header is added only when the caller passes no header, so a supplied
            ' collection must carry its own authorization entry.
            If header Is Nothing Then
                header = New NameValueCollection()
                header.Add("authorization", $"bearer {loginToken.access_token}")
            End If
            Dim mc As New ClassMVCCallSync(Of WSPacket)(contentType, header)
            Dim errMsg As String = ""
            ClassMyLog.WriteEntry($"DoPost,{serviceUri}")
            Dim br As WSPacket = mc.GetMvcCallData($"{baseUrl}/{serviceUri}", body, isok, errMsg)
            If Not isok Then
                MsgBox($"服务失败{errMsg}", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                Return Nothing
            End If

            Select Case br.ErrorCode
                Case EnumWsResult.ok
                    Select Case br.isZip
                        Case NetLibrary.ModuleEnum.EnumIsZip.GZip
                            Return ClassJSONHelper.JsDeserializeGZipShared(Of T)(CStr(br.GResult))
                        Case NetLibrary.ModuleEnum.EnumIsZip.Zip
                            Return ClassJSONHelper.JsDeserializeZipShare(Of T)(CStr(br.GResult))
                        Case NetLibrary.ModuleEnum.EnumIsZip.None
                            Return ClassJSONHelper.JsDeserializeShared(Of T)(CStr(br.GResult))
                    End Select

                Case Else
                    MsgBox([Enum].GetName(GetType(EnumWsResult), br.ErrorCode), MsgBoxStyle.Information, My.Resources.strAppTitle)
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Posts to serviceUri exactly as given, without baseUrl, and deserializes the response
    ''' directly into ClassToken, with no WSPacket unwrapping. There is no token check here. It
    ''' blocks the calling thread while retrying and returns Nothing after all attempts fail or on
    ''' an exception.
    ''' </summary>
    Public Function DoPostToken(serviceUri As String, body As String, src As String, Optional contentType As String = "application/json", Optional header As NameValueCollection = Nothing) As ClassToken
        Dim isok As Boolean
        Dim errMsg As String = ""
        Try
            If header Is Nothing Then
                header = New NameValueCollection()
                ' With an empty token this header still goes out as "bearer " followed by nothing.
                header.Add("authorization", $"bearer {loginToken.access_token}")
            End If
            Dim mc As New ClassMVCCallSync(Of ClassToken)(contentType, header)
            ClassMyLog.WriteEntry($"DoPostToken,{serviceUri},{src}")
            Dim i As Integer = 0
            ' i runs from 0 to 4 for five attempts, logged as attempts 0 to 4, each failure
            ' followed by a one-second sleep; at i = 5 it returns Nothing, so a full failure
            ' blocks for about five seconds.
            While i <= 5
                If i < 5 Then


                    Dim result As ClassToken = mc.GetMvcCallData($"{serviceUri}", body, isok, errMsg)

                    If Not isok Then
                        ClassMyLog.WriteEntry($"DoPostToken服务失败{errMsg},尝试第{i}次")
                        Thread.Sleep(1000)
                    Else
                        Return result
                    End If
                Else
                    Return Nothing
                End If
                i += 1
            End While


        Catch ex As Exception
            ClassMyLog.WriteException(ex, ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 显示文件下载状态
    ''' </summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Sub ShowDownloadStatus(s As String)
        ' IsHandleCreated tells the first call apart from later ones. The first call shows the
        ' form owned by FrmMain, calls StartProcess and sets the label. Later calls only update
        ' the label and make the form visible again. Exceptions are logged as Critical.
        Try
            With FrmProcessInfo
                If .IsHandleCreated Then
                    .LabelProcessInfo.Text = s
                    If Not .Visible Then
                        .Visible = True
                    End If
                Else
                    .Show(FrmMain)
                    .StartProcess()
                    .LabelProcessInfo.Text = s
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ShowDownloadStatus")
        End Try
    End Sub

    ''' <summary>
    ''' 隐藏文件下载状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopDownloadStatus()
        ' Hide keeps the form's handle, so the next ShowDownloadStatus takes the update branch and
        ' does not call StartProcess again. Any exception here is discarded without logging.
        Try
            With FrmProcessInfo
                .Hide()
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' msgCache holds at most one message per tid, and msgQueue receives the messages to be sent.
    ''' </summary>
    Public msgQueue As New Queue(Of ClassSendMsg)
    Public msgCache As New ClassHashtableHelper(Of ClassSendMsg)

    ''' <summary>
    ''' 将消息体添加到发送队列
    ''' </summary>
    Public Sub CopyMsgToQueue(tid As String)
        ' The cache entry stays in place after copying, so calling this twice for one tid enqueues
        ' the message twice; an unknown tid enqueues nothing.
        Dim msg = msgCache.GetValue(tid)
        If msg IsNot Nothing Then
            msgQueue.Enqueue(msg)
        End If
    End Sub

    ''' <summary>
    ''' 将所有消息体添加到发送队列
    ''' </summary>
    Public Sub CopyMsgToQueue()
        ' The keys are read first and each value is then looked up; a key whose value is Nothing
        ' by then is skipped.
        Dim keys = msgCache.GetKeys
        For Each key In keys
            Dim msg = msgCache.GetValue(key)
            If msg IsNot Nothing Then
                msgQueue.Enqueue(msg)
            End If
        Next
    End Sub

End Module
