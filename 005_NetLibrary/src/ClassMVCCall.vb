' Turns the event-driven requests of ClassMVCCallInterface(Of T) into blocking calls that return a
' T. Each GetMvcCallData* overload does the same three steps. It clears the reply state, hands its
' payload (form pairs, a string, an object of type P or raw bytes) to one of the interface's
' BatchMvcCall methods, and then waits on an AutoResetEvent. The recData and recErrorData handlers
' fill the shared reply fields and signal the event. The waiting call then copies those fields
' into its ByRef outputs. The fields and the event belong to the instance, so one instance serves
' one outstanding request at a time.
Imports CommonDll
Imports CommonDll.ClassJSONHelper
Imports System.Threading

Public Class ClassMVCCall(Of T)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this object's recData and recErrorData,
    ''' and those handlers are the only code that sets the event.
    ''' </summary>
    Private WithEvents mvcCallInterface As ClassMVCCallInterface(Of T)
    ''' <summary>
    ''' True once a handler has run for the current request; ResetReply clears it again.
    ''' </summary>
    Private hasRecDataResult As Boolean = False
    ''' <summary>
    ''' Starts unsignaled. As an AutoResetEvent it keeps a Set raised before WaitOne until the wait
    ''' comes, and a successful WaitOne unsignals it again.
    ''' </summary>
    Private mes As New AutoResetEvent(initialState:=False)

    Private _recStr As String = ""
    Private contentType As String = "application/x-www-form-urlencoded"
    Private _isWriteLog As Boolean
    ''' <summary>
    ''' Holds the value carried by recData; stays the default of T after an error reply or a
    ''' timeout.
    ''' </summary>
    Private tResult As T
    Private _isSuccess As Boolean = False

    Public Sub New(isWriteLog As Boolean, Optional contentType As String = "",
                   Optional headers As Dictionary(Of String, String) = Nothing,
                   Optional userAgent As String = "")
        _isWriteLog = isWriteLog
        ' The content type, headers and user agent are passed unchanged to the interface object
        ' that sends the requests.
        mvcCallInterface = New ClassMVCCallInterface(Of T)(_isWriteLog, contentType, headers, userAgent)
    End Sub

    ''' <summary>
    ''' Sends key/value pairs and blocks until a reply or the timeout. On success isSuccess is True
    ''' and the result is the T from recData; on an error reply isSuccess is False, recStr holds the
    ''' text from the event and the result is the default of T.
    ''' </summary>
    Public Function GetMvcCallData(url As String, tList As List(Of KeyValuePair(Of String, String)),
                                   ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            ' Must run before sending: it discards a previous reply and any Set left by a late
            ' answer, so the wait cannot be released by stale data, while a reply raised during
            ' BatchMvcCall is still kept.
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, tList)
            ' 180000 ms is three minutes. A timeout throws nothing: the call returns whatever the
            ' fields hold, which after ResetReply is False, "" and the default of T.
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ' Any exception from sending or waiting is logged, then the method returns Nothing
            ' with the ByRef values read from the fields, which are False and "" when the failure
            ' came before a reply.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    Public Function GetMvcCallData(Of P)(url As String, tList As List(Of KeyValuePair(Of String, String)),
                                   ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, tList)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Same wait-and-copy flow as the pair overload; only the payload handed to BatchMvcCall
    ''' differs.
    ''' </summary>
    Public Function GetMvcCallData(url As String, t As String, ByRef isSuccess As Boolean,
                                   ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, t)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the object t together with paraName; how P is encoded is left to BatchMvcCall(Of P).
    ''' </summary>
    Public Function GetMvcCallData(Of P)(url As String, t As P, paraName As String,
                                         ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(Of P)(url, t, paraName)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Differs from the overload above only in calling BatchMvcCallManualSerial for the request.
    ''' </summary>
    Public Function GetMvcCallDataManualSerial(Of P)(url As String, t As P, paraName As String,
                                         ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCallManualSerial(Of P)(url, t, paraName)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends t without a parameter name through the two-argument BatchMvcCall(Of P).
    ''' </summary>
    Public Function GetMvcCallDataNoList(Of P)(url As String, t As P, ByRef isSuccess As Boolean,
                                               ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(Of P)(url, t)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallDataNoList")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    Public Function GetMvcCallDataNoList(url As String, t As String, ByRef isSuccess As Boolean,
                                         ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, t)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallDataNoList")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends raw bytes as the request; the reply arrives through the same handlers.
    ''' </summary>
    Public Function GetMvcCallData(url As String, sendContent As Byte(), ByRef isSuccess As Boolean,
                                   ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, sendContent)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    Public Function GetMvcCallData(Of P)(url As String, sendContent As Byte(), ByRef isSuccess As Boolean,
                                         ByRef recStr As String) As T
        Try
            ResetReply()
            mvcCallInterface.BatchMvcCall(url, sendContent)
            mes.WaitOne(180000)
            If hasRecDataResult Then
                recStr = _recStr
                isSuccess = _isSuccess
                Return tResult
            End If
            recStr = _recStr
            isSuccess = _isSuccess
            Return tResult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        isSuccess = _isSuccess
        recStr = _recStr
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts every reply field back to its no-reply value and unsignals the event; each request
    ''' overload calls it first.
    ''' </summary>
    Private Sub ResetReply()
        hasRecDataResult = False
        _isSuccess = False
        _recStr = ""
        tResult = Nothing
        mes.Reset()
    End Sub

    ''' <summary>
    ''' _isSuccess becomes False whatever isSuccess the event carries, and tResult keeps the default
    ''' set by ResetReply.
    ''' </summary>
    Private Sub mvcCallInterface_recErrorData(o As Object, recStr As String, isSuccess As Boolean) _
            Handles mvcCallInterface.recErrorData
        hasRecDataResult = True
        _isSuccess = False

        _recStr = recStr
        ' Fields are written before Set, so the waiting call sees the whole reply once WaitOne
        ' returns. A reply that arrives after the timeout still lands here and is cleared by the
        ' next ResetReply.
        mes.Set()
    End Sub

    ''' <summary>
    ''' Success path: fdf becomes the method's return value and recStr is handed back through the
    ''' caller's ByRef recStr.
    ''' </summary>
    Private Sub mvcCallInterface_recData(o As Object, fdf As T, recStr As String, isSuccess As Boolean) _
            Handles mvcCallInterface.recData
        hasRecDataResult = True
        _recStr = recStr
        _isSuccess = True
        tResult = fdf
        mes.Set()
    End Sub
End Class
