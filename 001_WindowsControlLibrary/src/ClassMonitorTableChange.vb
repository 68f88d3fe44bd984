' Watches a set of SQL Server staging tables through query notifications and turns each change
' into a typed event carrying the staged rows. The constructor starts the SqlDependency listener
' for DbStr, opens the shared connection and registers one ClassSubMonitorTableChange per table
' query. When a row change arrives, the sub-monitor raises TableChanged under a lock on that
' shared connection and then subscribes again. The matching handler here loads the rows through a
' manager, raises the public event with the list, and then deletes the delivered rows; mail
' settings are only read. Dispose stops the listener the constructor started.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.Mapx

''' <summary>
''' One instance holds the listener for DbStr from construction until Dispose. The connection passed
''' to the constructor must stay open for the whole lifetime, since every resubscription, read and
''' delete runs on it, and this class never closes it.
''' </summary>
Public Class ClassMonitorTableChange
    Implements IDisposable

    ''' <summary>
    ''' Set on the first Dispose call whatever the argument, so a second call neither stops the
    ''' listener again nor reads DbStr.
    ''' </summary>
    Private disposedValue As Boolean '跟踪冗余调用

    ' IDisposable dispose 函数
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' SqlDependency.Stop runs only on the explicit Dispose path; a call with disposing
            ' False just marks the object disposed.
            If disposing Then
                ' 在此处添加终止应用程序代码，如关闭文件、
                ' 释放其他资源

                '要停止侦听SqlDependency更改通知，需要调用SqlDependency.Stop方法。
                '通常可以在应用程序的Load事件中调用Start方法，并在应用程序Unload事件中调用Stop方法。
                SqlDependency.Stop(DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' IDisposable Dispose 函数
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不能更改此代码。请将终止应用程序代码放入上面的
        ' Dispose(ByVal disposing as Boolean)中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private dbStrValue As String
    ''' <summary>
    ''' Handed to SqlDependency.Start in the constructor and to Stop in Dispose, so changing it
    ''' after construction makes Dispose stop a different listener from the one that was started.
    ''' </summary>
    Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal Value As String)
            dbStrValue = Value
        End Set
    End Property

#Region "Sql变更属性"

    ''' <summary>
    ''' Each sub-monitor owns one query and its current subscription. WithEvents links its
    ''' TableChanged to the handler below with the matching Handles clause, so adding a table takes
    ''' a field here, a Register call in the constructor and a handler.
    ''' </summary>
    Private WithEvents oilOmTableChange As New ClassSubMonitorTableChange
    Private WithEvents ComOilTableChange As New ClassSubMonitorTableChange
    Private WithEvents PointsTableChange As New ClassSubMonitorTableChange
    Private WithEvents PointsAlertSetTableChange As New ClassSubMonitorTableChange
    Private WithEvents roadTableChange As New ClassSubMonitorTableChange
    Private WithEvents roadAlertSetTableChange As New ClassSubMonitorTableChange
    Private WithEvents vehicleTableChange As New ClassSubMonitorTableChange
    Private WithEvents webCommandsTableChange As New ClassSubMonitorTableChange
    Private WithEvents zoneTableChange As New ClassSubMonitorTableChange
    Private WithEvents zoneAlertSetTableChange As New ClassSubMonitorTableChange
    Private WithEvents accAlertSetTableChange As New ClassSubMonitorTableChange
    Private WithEvents distanceTipsTableChange As New ClassSubMonitorTableChange
    Private WithEvents distanceTipsLogTableChange As New ClassSubMonitorTableChange
    Private WithEvents mailSettingsTableChange As New ClassSubMonitorTableChange
    ''' <summary>
    ''' Gates only the per-notification delete-count entries written by the handlers; exceptions and
    ''' the sub-monitor's own entry for each notification are logged regardless.
    ''' </summary>
    Private isWriteLog As Boolean
#End Region

#Region "事件"

    ''' <summary>
    ''' Every event below is raised on the thread that delivers the SqlDependency notification,
    ''' while the sub-monitor holds the lock on the shared connection. Subscribers therefore run
    ''' before the staged rows are deleted, and a slow subscriber delays every other table's
    ''' handling and resubscription.
    ''' </summary>
    Event DistanceTipsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of DistanceTips))
    Event DistanceTipsLogTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of ClassDistanceTipsLog))
    Event AccAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal accAlertSetList As List(Of ClassAccAlert))
    Event OilOmTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal oilOmTmpList As List(Of ClassOilOm))
    Event ComOilTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal comOilList As List(Of ClassComOil))
    Event PointsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal mmlList As List(Of MMLine))
    Event PointsAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal mmlAlertSetList As List(Of ClassZoneAlertSet))
    Event roadTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal roadList As List(Of MMLine))
    Event roadAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal roadAlertSetList As List(Of ClassZoneAlertSet))
    Event tangCiTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
    Event userinfoTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
    Event vehicleTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal vehicleList As List(Of ClassVehicleInfo))
    Event webCommandsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal webCmdList As List(Of ClassWebCommands))
    Event zoneTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zoneList As List(Of MMLine))
    Event zoneAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zoneAlertSetList As List(Of ClassZoneAlertSet))
    ''' <summary>
    ''' Carries whatever GetMailSettings returns; no rows are removed from MailSetting after it is
    ''' raised.
    ''' </summary>
    Event mailSettingsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal mailSettingsList As List(Of ClassMailSetting))
#End Region

#Region "空对象"
    ''' <summary>
    ''' Each manager loads rows from its staging table (and empties the distance tips log one), all on
    ''' the connection supplied with the notification.
    ''' </summary>
    Private oilOmManager As New ClassOilOmManager
    Private comOilManager As New ClassComOilManager
    Private mapxManager As New Mapx.ClassMMLineManager
    Private webCommandsManager As New ClassWebCommandsManager
    Private accAlertManager As New ClassAccAlertManager
    Private viManager As New ClassVehicleInfoManager
    Private distanceTipsManager As New DistanceTipsManager
    Private mailSettingsManager As New ClassMailSettingManager
#End Region

    ''' <summary>
    ''' Register's Boolean result is ignored here, so a query that fails to subscribe leaves only
    ''' that table unwatched while the others carry on.
    ''' </summary>
    Sub New(ByVal sqlConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Start must run before any SqlDependency is created with the default options, or
            ' executing the command fails.
            SqlDependency.Start(Me.DbStr)
            ' The connection must be open before the first Register, which executes its query on
            ' it at once; it is opened only when Closed and is then left open for the handlers'
            ' reads and deletes.
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            '引擎油耗研究表
            Dim queryString As String = _
                "SELECT vsn, oilOm, oprState, sensorType FROM  dbo.OilOmTmp"
            ' Register runs the query once just to subscribe and discards its rows; the handler
            ' fetches the staged rows through a manager when a change arrives.
            oilOmTableChange.Register(queryString, sqlConnection)
            '串口油量通信表
            queryString = _
                "SELECT vsn, comType, fullOil, oilBoxHeight, oilSensorLen, remainLen, isRoll, isEnable, oprState FROM  dbo.ComOilTmp"
            ComOilTableChange.Register(queryString, sqlConnection)
            'infoPoints表
            queryString = _
                "SELECT lng, lat, ptName, csn, ptsn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.pointsTmp"
            PointsTableChange.Register(queryString, sqlConnection)
            'infoPoints 报警设置
            queryString = _
                "SELECT vsn, ptsn, alertDistance, alertTime, overSpeed, TimeOutAlert, alertSn, stayTime, alertToPhone, zoneIn, zoneOut, zoneSort, shiGuQu, isBusStation, oprState FROM  dbo.pointsAlertSetTmp"
            PointsAlertSetTableChange.Register(queryString, sqlConnection)
            'roadPoints
            queryString = _
                "SELECT RoadName, RoadSn, RoadPoints, CSN, isVisible, lineColor, lineType, lineWidth, oprState FROM dbo.ROADTmp"
            roadTableChange.Register(queryString, sqlConnection)

            'roadPoint alert set
            queryString = _
                "SELECT Vsn, RoadSn, alertTime, alertDistance, overSpeed, TimeOutAlert, alertSn, stayTime, alertToPhone, oprState FROM dbo.RoadAlertSetTmp"
            roadAlertSetTableChange.Register(queryString, sqlConnection)

            '车辆信息表
            queryString = _
                "SELECT VehicleSN, TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, " & _
                " OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState, oprState " & _
                " FROM  dbo.VehicleTmp"
            vehicleTableChange.Register(queryString, sqlConnection)
            'webCommands
            queryString = _
                "SELECT centersn, oprTime, oprCmd, ipAddress, computerName, userName, batched, oprState " & _
                " FROM  dbo.WebCommandsTmp"
            webCommandsTableChange.Register(queryString, sqlConnection)
            'zone
            queryString = _
                "SELECT ZoneName, ZoneSN, zonePts, csn, isVisible, lineColor, lineType, lineWidth, oprState FROM  dbo.ZoneTmp"
            zoneTableChange.Register(queryString, sqlConnection)
            '电围栏报警设置
            queryString = _
                "SELECT VSN, ZoneSn, AlertTime, ZoneIn, ZoneOut, zoneTimeOutAlert, overSpeed, zoneSort, alertSn, shiGuQu, stayTime, isBusStation, alertToPhone, oprState FROM  dbo.ZoneAlertSetTmp"
            zoneAlertSetTableChange.Register(queryString, sqlConnection)
            'acc报警表
            queryString = _
                "SELECT sn, vehiclesn, startDate, endDate, denyTime, isEnabled, createDate, centersn, accOnAlert, accOffAlert, oprState FROM  dbo.AccAlertSetTmp"
            accAlertSetTableChange.Register(queryString, sqlConnection)
            '里程提醒
            queryString = _
                "SELECT terminalID, basicDistance, intervalDistance, batched, displayInfo, sn, batchTime, isPhoneTips, basicDate, intervalTime, batchType, oprState " & _
                "FROM  dbo.DistanceTipsTmp"
            distanceTipsTableChange.Register(queryString, sqlConnection)
            '里程提醒日志表
            queryString = _
                "SELECT terminalID, batchTime, displayInfo, basicDistance FROM  dbo.distanceTipsLogTmp"
            distanceTipsLogTableChange.Register(queryString, sqlConnection)
            '邮件设置
            queryString = _
                "SELECT sn, sendTimer1, sendTimer2, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, createDate FROM  dbo.MailSetting"
            ' The only query that is not on a staging table; its handler reads but never deletes.
            mailSettingsTableChange.Register(queryString, sqlConnection)
        Catch ex As Exception
            ' Reached only if Start or Open throws, because Register catches its own errors. The
            ' tables not yet registered then stay unwatched, while DbStr is already set for
            ' Dispose.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub

#Region "TableChanged"
    ''' <summary>
    ''' Runs inside the sub-monitor's SyncLock on sqlConn, so these reads and deletes cannot
    ''' interleave with another table's registration or handling on the same connection.
    ''' </summary>
    Private Sub oilOmTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles oilOmTableChange.TableChanged
        Try
            Dim oilOmList As List(Of ClassOilOm) = oilOmManager.GetOilOmFromDBTmp(sqlConn)
            ' Rows are read and handed to subscribers before the rows read are deleted from the
            ' staging table. If a subscriber throws, the catch below skips the delete, so the same
            ' rows stay and are delivered again on the next notification; a row staged meanwhile
            ' is not among those deleted, so it stays too.
            RaiseEvent OilOmTableChanged(sender, e, oilOmList)

            ' i sums the rows each delete really removed and is logged next to the list size.
            ' Example: two list entries both with vsn 7, sensorType 1 and oprState 2 give a first
            ' delete of 2 rows and a second of 0, so i is 2 and Count is 2; i below Count means
            ' some rows were already gone.
            Dim i As Integer = 0
            For Each om In oilOmList
                ' A row is matched by its key together with the oprState it was read with, so a
                ' row for the same vsn and sensor staged with a different operation survives until
                ' a later notification delivers it.
                Using cmd As New SqlCommand("delete from OilOmTmp where vsn=@vsn and sensorType=@sensorType and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@vsn", om.Vsn)
                    cmd.Parameters.AddWithValue("@sensorType", CInt(om.sensorType))
                    cmd.Parameters.AddWithValue("@oprState", CInt(om.DBOprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            ' An exception from any delete jumps to the catch before this entry, leaving the
            ' remaining rows in OilOmTmp to be delivered again with the next notification.
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteOilOmFromDBTmp:{0},oilOmTmpList.Count:{1}", i, oilOmList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilOmTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Same read, raise, delete order as the oil handler, but ComOilTmp rows are matched on vsn and
    ''' oprState only, so each delete removes every row of that vehicle with that state.
    ''' </summary>
    Private Sub ComOilTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles ComOilTableChange.TableChanged
        Try
            Dim comOilList As List(Of ClassComOil) = comOilManager.GetComOilTmpList(sqlConn)
            RaiseEvent ComOilTableChanged(sender, e, comOilList)

            Dim i As Integer = 0
            For Each co In comOilList
                ' A new command per row keeps each delete's parameters separate; each one is
                ' disposed before the next row.
                Using cmd As New SqlCommand("delete from ComOilTmp where vsn=@vsn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@vsn", co.Vsn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(co.DbOprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteComOilTmp:{0},comOilList.Count:{1}", i, comOilList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComOilTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Points come back as MMLine entries whose sn is the ptsn value used to delete them from
    ''' pointsTmp.
    ''' </summary>
    Private Sub infoPointsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles PointsTableChange.TableChanged
        Try
            Dim mmlList As List(Of MMLine) = mapxManager.CmdGetPtListOldFromPointTmp(sqlConn)
            RaiseEvent PointsTableChanged(sender, e, mmlList)

            Dim i As Integer = 0
            For Each pt In mmlList
                Using cmd As New SqlCommand("delete from pointsTmp where ptsn=@ptsn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@ptsn", pt.sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(pt.DbOprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("CmdDeletePtListOldFromPointTmp:{0},mmlList.Count:{1}", i, mmlList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "infoPointsTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Point alert settings are matched by alertSn, so deleting by it and the operation state
    ''' removes just the setting that was delivered.
    ''' </summary>
    Private Sub infoPointsAlertSetTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles PointsAlertSetTableChange.TableChanged
        Try
            Dim mmlAlertSetList As List(Of ClassZoneAlertSet) = mapxManager.CmdGetPointAlertSetTmpOld(sqlConn)
            RaiseEvent PointsAlertSetTableChanged(sender, e, mmlAlertSetList)

            Dim i As Integer = 0
            For Each pas In mmlAlertSetList
                Using cmd As New SqlCommand("delete from pointsAlertSetTmp where alertSn=@alertSn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@alertSn", pas.AlertSN)
                    cmd.Parameters.AddWithValue("@oprState", CInt(pas.OprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeletePointAlertSetTmp:{0},mmlAlertSetList.Count:{1}", i, mmlAlertSetList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "infoPointsAlertSetTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Roads are MMLine entries as well; here sn carries RoadSn.
    ''' </summary>
    Private Sub roadTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles roadTableChange.TableChanged
        Try
            Dim roadList As List(Of MMLine) = mapxManager.CmdGetLnListOldFromRoadTmp(sqlConn)
            RaiseEvent roadTableChanged(sender, e, roadList)

            Dim i As Integer = 0
            For Each rd In roadList
                Using cmd As New SqlCommand("delete from ROADTmp where RoadSn=@RoadSn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@RoadSn", rd.sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(rd.DbOprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteRoadAlertSetTmp:{0},roadList.Count:{1}", i, roadList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "roadTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Road alert settings share ClassZoneAlertSet with the point and zone settings and are removed
    ''' the same way, by alertSn and OprState.
    ''' </summary>
    Private Sub roadAlertSetTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles roadAlertSetTableChange.TableChanged
        Try
            Dim roadAlertSetList As List(Of ClassZoneAlertSet) = mapxManager.GetRoadAlertSetTmpListOld(sqlConn)
            RaiseEvent roadAlertSetTableChanged(sender, e, roadAlertSetList)

            Dim i As Integer = 0
            For Each ras In roadAlertSetList
                Using cmd As New SqlCommand("delete from RoadAlertSetTmp where alertSn=@alertSn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@alertSn", ras.AlertSN)
                    cmd.Parameters.AddWithValue("@oprState", CInt(ras.OprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteRoadAlertSetTmp:{0},roadAlertSetList.Count:{1}", i, roadAlertSetList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "roadAlertSetTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Vehicle rows are matched on VehicleSN and the operation state they were staged with.
    ''' </summary>
    Private Sub vehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles vehicleTableChange.TableChanged
        Try
            Dim vehicleList As List(Of ClassVehicleInfo) = viManager.GetVehicleInfoTmpListFromDB(sqlConn)
            RaiseEvent vehicleTableChanged(sender, e, vehicleList)

            Dim i As Integer = 0
            For Each vi In vehicleList
                Using cmd As New SqlCommand("delete from VehicleTmp where VehicleSN=@VehicleSN and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@VehicleSN", vi.vehiclesn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(vi.OprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteVehicleInfoTmp:{0},vehicleList.Count:{1}", i, vehicleList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "vehicleTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Web commands are deleted by their sn and state after subscribers have seen them, so a
    ''' command is handed out once per successful pass.
    ''' </summary>
    Private Sub webCommandsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles webCommandsTableChange.TableChanged
        Try
            Dim webCmdList As List(Of ClassWebCommands) = webCommandsManager.GetWebCommandsTmpList(sqlConn)
            RaiseEvent webCommandsTableChanged(sender, e, webCmdList)

            Dim i As Integer = 0
            For Each wc In webCmdList
                Using cmd As New SqlCommand("delete from WebCommandsTmp where sn=@sn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@sn", wc.sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(wc.oprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteWebCommandsTmp:{0},webCmdList.Count:{1}", i, webCmdList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "webCommandsTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Zone alert settings follow the same pattern as the point and road ones, against
    ''' ZoneAlertSetTmp.
    ''' </summary>
    Private Sub zoneAlertSetTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles zoneAlertSetTableChange.TableChanged

        Try
            Dim zoneAlertSetList As List(Of ClassZoneAlertSet) = mapxManager.GetZoneAlertSetListTmpOld(sqlConn)
            RaiseEvent zoneAlertSetTableChanged(sender, e, zoneAlertSetList)


            Dim i As Integer = 0
            For Each zas In zoneAlertSetList
                Using cmd As New SqlCommand("delete from ZoneAlertSetTmp where alertSn=@alertSn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@alertSn", zas.AlertSN)
                    cmd.Parameters.AddWithValue("@oprState", CInt(zas.OprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteZoneAlertSetTmp:{0},zoneAlertSetList.Count:{1}", i, zoneAlertSetList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneAlertSetTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Zones come back as MMLine entries whose sn is the ZoneSN used to delete them.
    ''' </summary>
    Private Sub zoneTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles zoneTableChange.TableChanged
        Try
            Dim zoneList As List(Of MMLine) = mapxManager.CmdGetZoneListOldFromZoneTmp(sqlConn)
            RaiseEvent zoneTableChanged(sender, e, zoneList)


            Dim i As Integer = 0
            For Each zn In zoneList
                Using cmd As New SqlCommand("delete from ZoneTmp where ZoneSN=@ZoneSN and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@ZoneSN", zn.sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(zn.DbOprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("CmdDeleteZoneListOldFromZoneTmp:{0},zoneList.Count:{1}", i, zoneList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' ACC alert settings are matched on their sn and state when removed from AccAlertSetTmp.
    ''' </summary>
    Private Sub accAlertSetTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles accAlertSetTableChange.TableChanged
        Try
            Dim accAlertList As List(Of ClassAccAlert) = accAlertManager.GetAccAlertSetFromTmp(sqlConn)
            RaiseEvent AccAlertSetTableChanged(sender, e, accAlertList)

            Dim i As Integer = 0
            For Each aa In accAlertList
                Using cmd As New SqlCommand("delete from AccAlertSetTmp where sn=@sn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@sn", aa.Sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(aa.OprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteAccAlertSetTmp:{0},accAlertList.Count:{1}", i, accAlertList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AccAlertSetTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' The only handler that does not delete row by row: after raising, it lets the manager clear
    ''' the log staging table in one call and logs the count that call returns next to the list
    ''' size.
    ''' </summary>
    Private Sub distanceTipsLogTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles distanceTipsLogTableChange.TableChanged
        Try
            Dim dtLogList As List(Of ClassDistanceTipsLog) = distanceTipsManager.GetDistanceTipsLogFromTmp(sqlConn)
            RaiseEvent DistanceTipsLogTableChanged(sender, e, dtLogList)

            Dim i As Integer = distanceTipsManager.DeleteDistanceTipsLogTmp(sqlConn)
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteDistanceTipsLogTmp:{0},dtLogList.Count:{1}", i, dtLogList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "distanceTipsLogTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Distance tips are matched on sn and oprState when removed from DistanceTipsTmp.
    ''' </summary>
    Private Sub distanceTipsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles distanceTipsTableChange.TableChanged
        Try
            Dim dtList As List(Of DistanceTips) = distanceTipsManager.GetDistanceTipsFromTmp(sqlConn)
            RaiseEvent DistanceTipsTableChanged(sender, e, dtList)

            Dim i As Integer = 0
            For Each dt In dtList
                Using cmd As New SqlCommand("delete from DistanceTipsTmp where sn=@sn and oprState=@oprState", sqlConn)
                    cmd.Parameters.AddWithValue("@sn", dt.sn)
                    cmd.Parameters.AddWithValue("@oprState", CInt(dt.oprState))
                    i += cmd.ExecuteNonQuery()
                End Using
            Next
            If IsWriteLog Then My.Application.Log.WriteEntry(String.Format("DeleteDistanceTipsTmp:{0},dtList.Count:{1}", i, dtList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "distanceTipsTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is deleted here, so MailSetting keeps its rows between notifications and the list
    ''' goes straight from the manager to subscribers.
    ''' </summary>
    Private Sub mailSettingsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection) Handles mailSettingsTableChange.TableChanged
        Try
            RaiseEvent mailSettingsTableChanged(sender, e, mailSettingsManager.GetMailSettings(sqlConn))

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "mailSettingsTableChange_TableChanged")
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' 单条数据库表数据变更类
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ClassSubMonitorTableChange
        ''' <summary>
        ''' The connection is passed along so the outer handler reads and deletes on the same
        ''' connection, and inside the same lock, as the subscription.
        ''' </summary>
        Public Event TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlConn As SqlConnection)
        ''' <summary>
        ''' Kept so dep_OnChange can subscribe again with the same query after each notification.
        ''' </summary>
        Private cmdTxtValue As String : Property CmdTxt() As String
            Get
                Return cmdTxtValue
            End Get
            Set(ByVal Value As String)
                cmdTxtValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Shared with every other sub-monitor and used as the lock object, so all commands on this
        ''' connection across all tables are serialized through it.
        ''' </summary>
        Private sqlConnValue As SqlConnection : Property SqlConn() As SqlConnection
            Get
                Return sqlConnValue
            End Get
            Set(ByVal Value As SqlConnection)
                sqlConnValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Any failure of the demand, not only a security exception, is treated as missing
        ''' permission; under full trust the demand succeeds.
        ''' </summary>
        Private Function CanRequestNotifications() As Boolean
            ' In order to use the callback feature of the 
            ' SqlDependency, the application must have 
            ' the SqlClientPermission permission.  
            Dim permission As New SqlClientPermission(System.Security.Permissions.PermissionState.Unrestricted)

            Try
                permission.Demand()
                Return True
            Catch e As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 通知处理函数
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub dep_OnChange(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
            ' SqlDependency calls this on its own thread, once for the dependency that fired.
            Try
                Dim dep As SqlDependency = DirectCast(sender, SqlDependency)
                ' Notices are only a one shot deal
                ' so remove the existing one so the 
                ' new data can be reloaded.
                RemoveHandler dep.OnChange, AddressOf dep_OnChange
                ' A SqlConnection serves one command at a time, and the outer handler plus the
                ' resubscription both issue commands, so they run only while this lock on the
                ' shared connection is held.
                SyncLock SqlConn


                    ' Only row changes reach the outer class. Other changes, such as Truncate or an
                    ' expired subscription, raise nothing but still re-register; a refused
                    ' subscription or an error notice does not, so it cannot loop.
                    If e.Info = SqlNotificationInfo.Update Or e.Info = SqlNotificationInfo.Delete _
                        Or e.Info = SqlNotificationInfo.Insert Then
                        ' sender is the SqlDependency that fired, so the outer events receive the
                        ' dependency rather than this sub-monitor as their sender.
                        RaiseEvent TableChanged(sender, e, SqlConn)
                    End If

                    ' Resubscribing only after TableChanged has returned means the handler's own
                    ' deletes from the staging table happen with no active subscription for it and
                    ' do not trigger another notification. The result is ignored, so if this
                    ' Register fails, for example on a closed connection, this table stops being
                    ' watched and only the log shows it.
                    If e.Type = SqlNotificationType.Change AndAlso e.Info <> SqlNotificationInfo.Error Then Register(CmdTxt, SqlConn)
                End SyncLock

                ' Written for every notification, including those that raised nothing, whatever
                ' the outer isWriteLog flag says.
                My.Application.Log.WriteEntry(String.Format("e.Source:{0}, e.Info:{1}, e.Type:{2},sqlDep .Id :{3}", e.Source, e.Info, e.Type, dep.Id))
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "dep_OnChange")
            End Try
        End Sub

        ''' <summary>
        ''' Stores the query and connection first so a later notification can repeat this call.
        ''' Returns False without subscribing if the permission check fails or anything throws, and
        ''' True once the query has run with the dependency attached.
        ''' </summary>
        Public Function Register(ByVal commandTxt As String, ByVal sqlConnection As SqlConnection) As Boolean
            Try
                CmdTxt = commandTxt
                SqlConn = sqlConnection

                ' CmdTxt and SqlConn are already stored even when this check fails.
                If Not Me.CanRequestNotifications() Then
                    My.Application.Log.WriteEntry("SqlDependcy没有权限")
                    Return False
                End If

                ' Setup the command
                SyncLock SqlConn
                    ' Created inside the lock, because the shared connection must not run this
                    ' command while another sub-monitor's command is running on it.
                    Dim cmd As SqlCommand = New SqlCommand(CmdTxt, SqlConn)

                    Try
                        ' Start the listener
                        Dim sqlDep As SqlDependency = New SqlDependency()
                        ' The dependency has to be attached before the command executes, since
                        ' that execution is what sends the subscription request to the server.
                        sqlDep.AddCommandDependency(cmd)
                        AddHandler sqlDep.OnChange, AddressOf dep_OnChange

                        ' ExecuteNonQuery is enough, because the rows are not needed here and
                        ' running the command is what creates the subscription.
                        cmd.ExecuteNonQuery()
                    Finally
                        ' Dispose the command
                        If cmd IsNot Nothing Then cmd.Dispose()
                    End Try
                End SyncLock
                Return True

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Register")
            End Try
            ' Reached only after an exception; this query then has no subscription until Register
            ' is called again.
            Return False
        End Function


    End Class

End Class
