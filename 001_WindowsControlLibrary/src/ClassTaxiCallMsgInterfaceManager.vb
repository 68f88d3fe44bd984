' Blocks a caller until a database change notification yields the taxi call message for a given
' monitor line and call phone, or until a timeout passes. GetResult stores the search keys in
' _rowId and _callPhone, resets the wait handle and waits. The monitor's table-changed handler
' reads those keys, queries the record, stores it in taxiCallMsg, sets hasRecDataResult and
' signals the handle. The keys must be set before a notification arrives, because the handler
' queries with whatever values they hold at that moment.
Imports CommonDll

Public Class ClassTaxiCallMsgInterfaceManager
    Dim WithEvents taxiCallMsgMonitor As ClassMonitorTaxiCallMsgChange
    Dim hasRecDataResult As Boolean = False
    ''' <summary>
    ''' Auto-reset event: the single Set in the handler releases one WaitOne and then returns to
    ''' unsignalled.
    ''' </summary>
    Dim sp As New System.Threading.AutoResetEvent(False)
    Dim taxiCallMsg As New ClassTaxiCallMsg
    Dim taxiCallMsgManager As New ClassTaxiCallMsgManager
    Private recStrValue As String
    Public Property recStr() As String
        Get
            Return Me.recStrValue
        End Get
        Set(ByVal Value As String)
            Me.recStrValue = Value
        End Set
    End Property

    Private _rowIdValue As Integer
    Public Property _rowId() As Integer
        Get
            Return Me._rowIdValue
        End Get
        Set(ByVal Value As Integer)
            Me._rowIdValue = Value
        End Set
    End Property
    Private _callPhoneValue As String = ""
    Public Property _callPhone() As String
        Get
            Return Me._callPhoneValue
        End Get
        Set(ByVal Value As String)
            Me._callPhoneValue = Value
        End Set
    End Property
    Dim _dbStr As String

    Public Sub New(ByVal sqlCon As IDbConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)

        ' The monitor raises taxiCallMsgTableChanged, handled below; nothing else here calls
        ' sp.Set.
        taxiCallMsgMonitor = New ClassMonitorTaxiCallMsgChange(sqlCon, dbStr, isWriteLog)
        _dbStr = dbStr
    End Sub

    Function GetResult(ByVal monitorLine As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            hasRecDataResult = False
            sp.Reset()
            _rowId = monitorLine
            _callPhone = callPhone


            ' Waits at most 56000 ms (56 s). On a timeout hasRecDataResult stays False, so the
            ' same taxiCallMsg object, holding whatever an earlier match stored, is returned with
            ' success False.
            sp.WaitOne(56000)
            If hasRecDataResult Then
                taxiCallMsg.success = True
                Return taxiCallMsg
            Else
                taxiCallMsg.success = False
                Return taxiCallMsg
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgInterfaceManager_GetTaxiCallMsg")
        End Try
        Return Nothing
    End Function
    Private Sub taxiCallMsgMonitor_taxiCallMsgTableChanged(ByVal sender As System.Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As System.Data.IDbConnection) Handles taxiCallMsgMonitor.taxiCallMsgTableChanged
        Try
            Dim recStr = New Text.StringBuilder
            recStr.AppendLine(String.Format("taxiCallMsgTableChanged,rowid:{0},callPhone:{1}", _rowId, _callPhone))
            Dim sqlStr As String = ""
            ' Only a found record signals the waiter, so a change that matches nothing leaves
            ' GetResult waiting.
            Dim tcmm As ClassTaxiCallMsg = taxiCallMsgManager.GetClassBySnCallPhone(sqlCon, _rowId, _callPhone, sqlStr)

            If tcmm IsNot Nothing Then
                recStr.AppendLine("tcmm:" & tcmm.ToString)
                recStr.AppendLine("sqlStr:" & sqlStr)
                taxiCallMsg = tcmm
                ' Appends to the property, so its text accumulates across notifications.
                Me.recStr += recStr.ToString
                hasRecDataResult = True

                sp.Set()
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "taxiCallMsgMonitor_taxiCallMsgTableChanged")
        End Try
    End Sub
End Class
