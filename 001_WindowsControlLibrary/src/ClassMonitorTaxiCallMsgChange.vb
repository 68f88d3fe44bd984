' Watches the taxiCallMsg table with one query notification and forwards each notification,
' together with its connection, to its own subscribers. It reads no data itself, so subscribers do
' the querying. Dispose stops the listener for DbStr, and repeat calls do nothing.
Imports CommonDll
Imports System.Data.SqlClient
Public Class ClassMonitorTaxiCallMsgChange : Implements IDisposable
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Call SqlDependency.Stop(DbStr)
            End If
            Me.disposedValue = True
        End If
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请不要更改此代码。请将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Property DbStr As String

    Private WithEvents taxiCallMsgTableChange As New ClassSubMonitorTableChange("taxiCallMsgTableChange")
    Private isWriteLog As Boolean
    ''' <summary>
    ''' Same start-up rules as ClassMonitorTableTaxiChange: the listener starts before Register,
    ''' and a failure is only logged.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As IDbConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            Call SqlDependency.Start(DbStr)
            Dim sql As String
            sql = ""
            ' The column list and the dbo prefix keep the query usable for query notifications.
            sql = "SELECT sn, depAddr, depLng, depLat, destAddr, destLng, destLat, callPhone, callContent, callType, callDate, createDate, callSrc, callLng, callLat, xiaoFei, callID  FROM dbo.taxiCallMsg"
            taxiCallMsgTableChange.Register(sql, IDbConnection, dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClasstaxiCallMsgTableChange_New")
        End Try
    End Sub

    ''' <summary>
    ''' The SqlConnection is handed on unchanged, so subscribers query through the connection the
    ''' sub-monitor supplied.
    ''' </summary>
    Public Event taxiCallMsgTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection)
    Dim tcmmManager As New ClassTaxiCallMsgManager
    ''' <summary>
    ''' Runs no query and catches nothing, so an exception from a subscriber propagates back into
    ''' the sub-monitor's event.
    ''' </summary>
    Private Sub taxiCallMsgTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles taxiCallMsgTableChange.TableChangeEvent
        RaiseEvent taxiCallMsgTableChanged(sender, e, sqlCon)
    End Sub

End Class
