' Watches three tables through SQL Server query notifications: the phone blacklist, a message
' staging table and a zone staging table. When a watched query's results change, the matching
' handler re-reads data on the connection it is given and re-raises it as typed events. The two
' staging handlers drain their tables: they read the pending rows, raise events for them, then
' delete exactly those rows. The constructor starts the notification listener for DbStr before
' registering the three queries, and Dispose stops that listener for the same string. A
' constructor failure is only logged, so registration may be partial.
Imports CommonDll
Imports System.Data.SqlClient
Public Class ClassMonitorTableTaxiChange : Implements IDisposable
    Private disposedValue As Boolean
    ''' <summary>
    ''' The disposedValue flag makes a second call do nothing; the listener is stopped only when
    ''' disposing is True.
    ''' </summary>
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

    ''' <summary>
    ''' Holds the connection string passed to both SqlDependency.Start and SqlDependency.Stop, so
    ''' setting it after construction makes Stop use a different string than Start.
    ''' </summary>
    Public Property DbStr As String
    ''' <summary>
    ''' 电话黑名单监控
    ''' </summary>
    Private WithEvents taxiCallPhoneBlackTableChangeEvent As New ClassSubMonitorTableChange("taxiCallPhoneBlackTableChangeEvent")


    ''' <summary>
    ''' 短信息监控
    ''' </summary>
    Private WithEvents taxiCallMsgTableChange As New ClassSubMonitorTableChange("taxiCallMsgTableChangeTmp")

    ''' <summary>
    ''' 监控线路区域信息表的变化
    ''' </summary>
    Private WithEvents zoneTableChange As New ClassSubMonitorTableChange("zoneTableChange")
    ''' <summary>
    ''' Gates only some log lines; the null-list, message-delete and per-zone entries are written
    ''' regardless.
    ''' </summary>
    Private isWriteLog As Boolean
    ''' <summary>
    ''' The same IDbConnection and dbStr are passed to every Register call, and an exception stops
    ''' any registrations not yet made.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As IDbConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Start must run before any Register, or the queries cannot
            ' subscribe.
            Call SqlDependency.Start(DbStr)
            Dim sql As String
            sql = ""


            ' The queries name their columns and use two-part dbo names, as SQL Server query
            ' notifications require.
            sql = "SELECT id,tel,createDate,oprUser,reason  FROM dbo.TaxiCallPhoneBlack"
            taxiCallPhoneBlackTableChangeEvent.Register(sql, IDbConnection, dbStr)

            sql = "SELECT sn, depAddr, depLng, depLat, destAddr, destLng, destLat, callPhone, callContent, callType, callDate, createDate, callSrc, callLng, callLat, xiaoFei, callID, oprState  FROM dbo.taxiCallMsgTmp"
            taxiCallMsgTableChange.Register(sql, IDbConnection, dbStr)

            sql = "SELECT ZoneName, ZoneSN, zonePts, csn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.ZoneTmp"
            zoneTableChange.Register(sql, IDbConnection, dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableTaxiVoiceChange_New")
        End Try
    End Sub

    ''' <summary>
    ''' Subscribers receive the whole blacklist re-read after each notification, not only the
    ''' changed rows.
    ''' </summary>
    Public Event taxiVoiceCallPhoneBlackEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal taxiCallAckSmsList As List(Of ClassTaxiCallPhoneBlack))

    Dim taxiCallPhoneBlackManager As New ClassTaxiCallPhoneBlackManager
    ''' <summary>
    ''' A null list is logged and no event is raised; an empty list still raises the event.
    ''' </summary>
    Private Sub taxiVoiceCallPhoneBlackTableChange_TableInsertEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles taxiCallPhoneBlackTableChangeEvent.TableChangeEvent
        Try
            Dim pmList As List(Of ClassTaxiCallPhoneBlack) = taxiCallPhoneBlackManager.GetList(sqlCon)
            If pmList IsNot Nothing Then
                RaiseEvent taxiVoiceCallPhoneBlackEvent(sender, e, pmList)
                If isWriteLog Then
                    ' The first placeholder is always the literal 0 and the third an empty string.
                    ClassMyLog.WriteEntry(String.Format("select taxiVoiceCallPhoneBlackEvent Tmp:{0},tcaList.Count:{1},tca:{2}", 0, pmList.Count, ""))
                End If
            Else
                ClassMyLog.WriteEntry("tcaList is nothing")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "taxiVoiceCallPhoneBlackTableChange_TableInsertEvent")
        End Try
    End Sub

    Public Event taxiCallMsgTmpTableChange(ByVal sender As Object, ByVal tmpList As List(Of ClassTaxiCallMsg))
    Dim taxiCallMsgManager As New ClassTaxiCallMsgManager
    ''' <summary>
    ''' A null or empty staging list does nothing, not even logging.
    ''' </summary>
    Private Sub taxiCallMsgTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles taxiCallMsgTableChange.TableChangeEvent
        Try
            Dim tcmList As List(Of ClassTaxiCallMsg) = taxiCallMsgManager.GetListFromTmp(sqlCon)
            If tcmList IsNot Nothing AndAlso tcmList.Count > 0 Then
                RaiseEvent taxiCallMsgTmpTableChange(sender, tcmList)
                ' The rows read are deleted only after every subscriber has returned, so a row
                ' staged meanwhile stays for the next notification. If a handler throws, the
                ' delete is skipped and the same rows come back on the next notification.
                For Each tcm In tcmList
                    ' Matching on both sn and oprState leaves a row that was restaged meanwhile:
                    ' if sn 5 was read with oprState 1 and is rewritten to 2 before this delete,
                    ' nothing matches and the row is read again on the next notification.
                    Using cmd As New SqlCommand("delete from taxiCallMsgTmp where sn=@sn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@sn", tcm.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(tcm.oprState))
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                ' Logs the number of rows read, not the number actually deleted.
                ClassMyLog.WriteEntry(String.Format("删除TaxiCallMsgTableTmp,count:{0}", tcmList.Count))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "taxiCallMsgTableChangeTmp_TableChangeEvent")
        End Try
    End Sub

    Public Event zoneTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)
    Public Event zoneTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)
    Public Event zoneTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zone As Mapx.MMLine)
    Dim zoneManager As New ClassMMLManager
    ''' <summary>
    ''' Each staged zone is dispatched by its DbOprState. A state other than the three handled
    ''' raises no event but is still logged and deleted.
    ''' </summary>
    Private Sub zoneTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles zoneTableChange.TableChangeEvent
        Try
            Dim zoneList As List(Of Mapx.MMLine) = zoneManager.CmdGetZoneListOldFromZoneTmp(sqlCon)
            Dim deleteRecordCount As Integer
            deleteRecordCount = 0
            If zoneList IsNot Nothing AndAlso zoneList.Count > 0 Then
                For Each zone In zoneList
                    Select Case zone.DbOprState
                        Case EnumDatabaseOprState.更新
                            RaiseEvent zoneTableUpdateEvent(sender, e, zone)
                        Case EnumDatabaseOprState.删除
                            RaiseEvent zoneTableDeleteEvent(sender, e, zone)
                        Case EnumDatabaseOprState.添加
                            RaiseEvent zoneTableAddEvent(sender, e, zone)
                    End Select
                    ClassMyLog.WriteEntry(String.Format("{0},{1}",
                                                        zone.infoName,
                                                        [Enum].GetName(GetType(EnumDatabaseOprState), zone.DbOprState)))
                Next

                ' The staging rows read are deleted only after all events have been raised, so
                ' a row staged meanwhile stays. If a handler throws, no rows are deleted.
                For Each zone In zoneList
                    Using cmd As New SqlCommand("delete from ZoneTmp where ZoneSN=@ZoneSN and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@ZoneSN", zone.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(zone.DbOprState))
                        ' Sums the rows actually deleted: if three zones were read and one was
                        ' rewritten meanwhile, this ends at 2 while zoneList.Count is 3.
                        deleteRecordCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ' A null list is logged as count 0, alongside a delete count of 0.
                ClassMyLog.WriteEntry(String.Format("TableInsertEvent CmdDeleteZoneListOldFromZoneTmp:{0},zoneList.Count:{1}", deleteRecordCount, If(zoneList Is Nothing, 0, zoneList.Count)))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "zoneTableChange_TableInsertEvent")
        End Try
    End Sub

End Class
