Imports System.IO
Imports System.Xml.Serialization
Imports System.Net
Imports System.Web.HttpUtility
Imports CommonDll
Imports System.Threading

Namespace SoltetixSms
''' <summary>
''' 发送短信管理类
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassSoltetixSmsManager
    '''<summary>
    ''' 短信接口
    ''' </summary>
    Private WithEvents smsAsync As New ClassSoltetixSmsAsync

#Region "非异步发送短信"
    '''<summary>
    ''' 线程同步对象
    ''' </summary>
    ''' <remarks></remarks>
    Private sp As New AutoResetEvent(False)

    ''' <summary>
    ''' 短信返回结果
    ''' </summary>
    ''' <remarks></remarks>
    Private lr As New ClassSoltetixReturnsms

    ''' <summary>
    ''' Blocks the calling thread until the sendOver event fires or 180000 ms (three minutes) pass.
    ''' SendSms1 goes through Send1 and the first configured gateway address; SendSms goes through
    ''' Send and the second address. Otherwise the two are identical.
    ''' </summary>
    Public Function SendSms1(ByVal userID As String, ByVal account As String, _
                             ByVal password As String, ByVal mobileList As String, _
                             ByVal content As String, ByVal o As Object) As ClassSoltetixReturnsms
        ' One send at a time, each on a sender of its own, so a late reply of an earlier send is
        ' not heard; on timeout the caller gets the message "timeout".
        SyncLock sp
            ' Because smsAsync is declared WithEvents, assigning a new instance moves the Handles
            ' hookup of smsAsync_sendOver from the old sender to this one.
            smsAsync = New ClassSoltetixSmsAsync
            ' If the wait times out, the caller receives this object: only message is set, the
            ' other strings are Nothing and successCounts is 0.
            lr = New ClassSoltetixReturnsms With {.message = "timeout"}
            ' Reset clears a signal left by a reply that arrived after an earlier wait had timed
            ' out. Without it, WaitOne would return at once with a stale state.
            sp.Reset()
            ' If the request cannot even be created, Send1 raises sendOver on this thread before
            ' WaitOne starts. The AutoResetEvent keeps that signal, so the wait then returns
            ' immediately.
            smsAsync.Send1(userID, account, password, mobileList, content, o)
            ' The WaitOne result is not checked. A timeout is told apart from a reply only by the
            ' contents of lr.
            sp.WaitOne(180000)

            Return lr
        End SyncLock
    End Function

    Public Function SendSms(ByVal userID As String, ByVal account As String, _
                              ByVal password As String, ByVal mobileList As String, _
                              ByVal content As String, ByVal o As Object) As ClassSoltetixReturnsms
        SyncLock sp
            smsAsync = New ClassSoltetixSmsAsync
            lr = New ClassSoltetixReturnsms With {.message = "timeout"}
            sp.Reset()
            smsAsync.Send(userID, account, password, mobileList, content, o)
            sp.WaitOne(180000)

            Return lr
        End SyncLock
    End Function

    ''' <summary>
    ''' This runs on the thread-pool thread of the response callback, or on the caller's thread when
    ''' the request fails synchronously. lr is written before Set so the waiting thread sees the
    ''' result when it wakes.
    ''' </summary>
    Private Sub smsAsync_sendOver(ByVal sender As Object, ByVal sendResult As ClassSoltetixReturnsms, ByVal sendObj As Object) Handles smsAsync.sendOver
        lr = sendResult
        sp.Set()
    End Sub
#End Region
End Class

''' <summary>
''' 发送短信异步类
''' 20110507新版
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassSoltetixSmsAsync

    ''' <summary>
    ''' 获取短信状态事件
    ''' </summary>
    ''' <remarks></remarks>
    Public Event sendOver(ByVal sender As Object, ByVal sendResult As ClassSoltetixReturnsms, ByVal sendObj As Object)

    ''' <summary>
    '''发送短信  
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <param name="account"></param>
    ''' <param name="password"></param>
    ''' <param name="mobileList">手机号列表,多个手机号以,隔开,最多40个,最少1个手机号</param>
    ''' <param name="content">短信内容</param>
    ''' <param name="o">随便你拿这个对象来标识什么了!不想传就传Nothing</param>
    ''' <remarks></remarks>
    Public Function Send1(ByVal userID As String, ByVal account As String, _
                         ByVal password As String, ByVal mobileList As String, _
                         ByVal content As String, ByVal o As Object) As String
        Try
            ' The query string is built by String.Format with every value inserted exactly as
            ' passed in.
            Dim mb As String = String.Format(My.Settings.appSoltetixSmsAddr & "/sms.aspx?action=send&userid={0}&account={1}&password={2}&mobile={3}&content={4}", userID, account, password, mobileList, content)
            Try
                Dim request As HttpWebRequest = WebRequest.Create(mb)
                ' The request and o travel together as a two-element array in AsyncState;
                ' BatchGetSms reads them back by index 0 and 1.
                request.BeginGetResponse(AddressOf BatchGetSms, New Object() {request, o})
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassSoltetixSmsAsync_send")
                ' A failure to create or start the request is reported through sendOver with the
                ' exception message, the same way as a failed response.
                RaiseEvent sendOver(Me, New ClassSoltetixReturnsms With {.message = ex.Message}, o)
            End Try
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassSoltetixSmsAsync_Send1")
        End Try
        ' The return value is always Nothing. The outcome is delivered only through the sendOver
        ' event.
        Return Nothing
    End Function

    Public Function Send(ByVal userID As String, ByVal account As String, _
                               ByVal password As String, ByVal mobileList As String, _
                               ByVal content As String, ByVal o As Object) As String
        Try
            ' Identical to Send1 except that it uses the second configured gateway address.
            Dim mb As String = String.Format(My.Settings.appSoltetixSmsAddr2 & "/sms.aspx?action=send&userid={0}&account={1}&password={2}&mobile={3}&content={4}", userID, account, password, mobileList, content)
            Try
                Dim request As HttpWebRequest = WebRequest.Create(mb)
                request.BeginGetResponse(AddressOf BatchGetSms, New Object() {request, o})
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassSoltetixSmsAsync_send")
                RaiseEvent sendOver(Me, New ClassSoltetixReturnsms With {.message = ex.Message}, o)
            End Try
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassSoltetixSmsAsync_Send1")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Completion callback for BeginGetResponse, running on a thread-pool thread.
    ''' </summary>
    Private Sub BatchGetSms(ByVal ir As IAsyncResult)
        Try
            ' AsyncState is typed Object, so these index reads are late-bound.
            Dim hr As HttpWebRequest = ir.AsyncState(0)
            Dim o As Object = ir.AsyncState(1)
            ' EndGetResponse throws a WebException for transport failures and non-success HTTP
            ' statuses. That exception is reported through the Catch below.
            Using sr As New StreamReader(hr.EndGetResponse(ir).GetResponseStream)
                ' The response body must be XML whose root element is returnsms, matching
                ' ClassSoltetixReturnsms. Malformed XML also ends in the Catch.
                Dim aa As New XmlSerializer(GetType(ClassSoltetixReturnsms))
                RaiseEvent sendOver(Me, DirectCast(aa.Deserialize(sr), ClassSoltetixReturnsms), o)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "BatchGetSms")
            ' o is read directly from AsyncState, so the event still carries the caller's tag
            ' object after a failure.
            RaiseEvent sendOver(Me, New ClassSoltetixReturnsms With {.message = ex.Message}, ir.AsyncState(1))
        End Try
    End Sub

End Class

''' <summary>
''' 发送短信返回值
''' </summary>
''' <remarks></remarks>
<XmlRoot(ElementName:="returnsms", Namespace:="", IsNullable:=True)> _
Public Class ClassSoltetixReturnsms
    ''' <summary>
    ''' Formats all five reply fields on one line for logging. Unset string fields appear as empty
    ''' text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("message:{0}, remainpoint:{1}, returnstatus:{2}, successCounts:{3}, taskID:{4}", message, remainpoint, returnstatus, successCounts, taskID)
    End Function


    ''' <summary>
    ''' 返回状态
    ''' </summary>
    ''' <remarks></remarks>
    Private returnstatusValue As String
    ''' <summary>
    ''' XmlSerializer maps the reply's child elements to these properties by exact, case-sensitive
    ''' name: returnstatus, message, remainpoint, taskID and successCounts.
    ''' </summary>
    Public Property returnstatus() As String
        Get
            Return returnstatusValue
        End Get
        Set(ByVal Value As String)
            returnstatusValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 返回信息
    ''' </summary>
    ''' <remarks></remarks>
    Private messageValue As String
    Public Property message() As String
        Get
            Return messageValue
        End Get
        Set(ByVal Value As String)
            messageValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 帐户现在的点数 
    ''' </summary>
    ''' <remarks></remarks>
    Private remainpointValue As String
    Public Property remainpoint() As String
        Get
            Return remainpointValue
        End Get
        Set(ByVal Value As String)
            remainpointValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 任务ID
    ''' </summary>
    ''' <remarks></remarks>
    Private taskIDValue As String
    Public Property taskID() As String
        Get
            Return taskIDValue
        End Get
        Set(ByVal Value As String)
            taskIDValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 下发的短信中的成功条数
    ''' </summary>
    ''' <remarks></remarks>
    Private successCountsValue As Integer
    ''' <summary>
    ''' Because this property is an Integer, a reply whose successCounts element is not integer text
    ''' fails deserialization. The whole reply is then reported as an exception message.
    ''' </summary>
    Public Property successCounts() As Integer
        Get
            Return successCountsValue
        End Get
        Set(ByVal Value As Integer)
            successCountsValue = Value
        End Set
    End Property
End Class
End Namespace
