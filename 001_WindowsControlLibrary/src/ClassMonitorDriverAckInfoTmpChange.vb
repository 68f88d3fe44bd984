' Watches dbo.TaxiDriverAckInfoTmp with a SQL Server query notification and hands the staged rows
' to listeners each time the table changes. The constructor restarts the SqlDependency listener
' for the connection string, then registers a SELECT with ClassSubMonitorTableChange. That
' object's TableChangeEvent runs the handler below, which loads the rows through
' ClassTaxiDriverAckInfoManager.GetListFromTmp on the connection it is given. Dispose stops the
' listener with DbStr, so DbStr must still hold the string used at construction.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports CommonDll


Public Class ClassMonitorDriverAckInfoTmpChange
    Implements IDisposable

    Private disposedValue As Boolean ' 检测冗余的调用	
    Private dbStrValue As String
    ''' <summary>
    ''' WithEvents lets the Handles clause below attach to TableChangeEvent.
    ''' </summary>
    WithEvents taxiDriverAckinfoTableChangeEvent As New ClassSubMonitorTableChange("taxiDriverAckinfoTableChangeEvent")
    Private isWriteLog As Boolean
    Private taxiDriverAckInfoManager As New ClassTaxiDriverAckInfoManager
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Pairs with the Start call in New.
                Call SqlDependency.Stop(DbStr)
            End If
        End If
        ' Set after the first call so a repeated Dispose does not call Stop again.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放在上面的Dispose(disposing As Boolean)中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property

    ''' <summary>定义类初始化方法，传入参数SqlConnection连接数据库</summary>
    Sub New(ByVal IDbConnection As SqlConnection, ByVal dbStr As String, isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Stopping first releases a listener already running for this connection string before
            ' this instance starts its own.
            Call SqlDependency.Stop(dbStr)
            Call SqlDependency.Start(dbStr)

            Dim sqlStr As String = ""
            ' Query notifications need an explicit column list and a two-part table name, so the
            ' columns are listed rather than using SELECT *.
            sqlStr = "SELECT sn, ackTid, ackVno, ackDriverPhone, callId, companyID, createDate, oprState, callPhoneNum,callSrc ,ackLng ,ackLat FROM dbo.TaxiDriverAckInfoTmp"
            taxiDriverAckinfoTableChangeEvent.Register(sqlStr, IDbConnection, dbStr)
        Catch ex As Exception
            ' Errors are logged, not rethrown, so the object is still created but may never raise
            ' events.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "taxiDriverAckinfoTableChangeEvent_New")
        End Try

    End Sub

    Public Event taxiDriverAckinfoChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal taxiCallAckSmsList As List(Of ClassTaxiDriverAckInfo))

    Private Sub taxiDriverAckinfoTableChangeEvent_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, sqlCon As SqlConnection) Handles taxiDriverAckinfoTableChangeEvent.TableChangeEvent
        Try
            ' sqlCon is the connection supplied with the notification.
            Dim tcaList As List(Of ClassTaxiDriverAckInfo) = taxiDriverAckInfoManager.GetListFromTmp(sqlCon)
            Dim recCount As Integer = 0
            ' The event is raised only when at least one row was read.
            If Not (tcaList Is Nothing) Then
                If tcaList.Count > 0 Then
                    RaiseEvent taxiDriverAckinfoChangeEvent(sender, e, tcaList)
                End If
            End If
            If Me.isWriteLog Then
                ClassMyLog.WriteEntry(String.Format("Delete taxiDriverAckinfo Tmp:{0},tcaList.Count:{1}", recCount, tcaList.Count))
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "taxiDriverAckinfoTableChangeEvent_TableInsertEvent")
        End Try
    End Sub


End Class
