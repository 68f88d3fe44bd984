' Watches six staging tables through SQL Server query notifications and passes their staged rows
' to subscribers as typed events. The constructor starts the notification listener for the
' connection string and then registers one query per table with its watcher. Dispose stops that
' listener. When a watcher reports a change, its handler reads the staged rows through a manager
' object on the connection the watcher supplies. It raises events for those rows, deletes each row
' read by its key and oprState, and can log a summary. The constructor and every handler log
' exceptions as critical and return without rethrowing them.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary
''' <summary>
''' Turns rows staged in six dbo.*Tmp/Temp tables into add, update or delete events, then deletes
''' from each staging table only the rows read. The six watchers are created at field
''' initialisation, before the constructor registers their queries.
''' </summary>
Public Class ClassMonitorTablePLZChange : Implements IDisposable
    'TO detect redundant call
    Private disposedValue As Boolean
    ''' <summary>
    ''' Stops the notification listener only on the first call made with disposing True. A call with
    ''' disposing False still sets disposedValue, so any later call skips Stop.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Uses DbStr, so the property must still hold the string given to Start in the
                ' constructor. If DbStr is reassigned afterwards, Stop is called for a different
                ' string.
                SqlDependency.Stop(DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Calling this twice calls SqlDependency.Stop only once, because the disposedValue guard skips
    ''' the second pass.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Holds the connection string used for SqlDependency.Start and Stop. The constructor sets it
    ''' before Start.
    ''' </summary>
    Public Property DbStr As String
    '单车设置：
    ''' <summary>
    ''' 单车设置表
    ''' </summary>
    Private WithEvents tangCiSetTableChange As New ClassSubMonitorTableChange("tangCiSetTableChange")
    '路单
    Private WithEvents roadOrdersTableChange As New ClassSubMonitorTableChange("roadOrdersTableChange")
    '车辆信息表
    Private WithEvents vehicleTableChange As New ClassSubMonitorTableChange("vehicleTableChange")
    '区域信息表
    Private WithEvents zoneTableChange As New ClassSubMonitorTableChange("zoneTableChange")
    '区域报警设置信息表
    Private WithEvents zoneAlertSetTableChange As New ClassSubMonitorTableChange("zoneAlertSetTableChange")
    '运输指令
    Private WithEvents transOrdersTableChange As New ClassSubMonitorTableChange("transOrdersTableChange")

    ''' <summary>
    ''' When True, each handler writes one summary line with the delete count and the list size. The
    ''' per-row entries and the exception entries are written whatever this flag says.
    ''' </summary>
    Private isWriteLog As Boolean

    ''' <summary>
    ''' Passes the same connection and string unchanged to all six Register calls, in the order of
    ''' the queries below.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)

        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Dispose calls Stop for the same string.
            System.Data.SqlClient.SqlDependency.Start(dbStr)
            '使用前必须调用 SqlDependency.Start(Me.DbStr)
            '实际上这两个静态方法对应着不同的操作：
            'SqlDependency.Start 开启该静态方法表示希望向sql server请求发送表更新的消息
            'SqlDependency.Stop 关闭该静态方法表示希望停止接收关于表更新的消息

            Dim qu As String = ""
            ' Each query names its columns explicitly and uses a two-part dbo table name, as SQL
            ' Server query notifications require. A SELECT * or a one-part name would not be
            ' accepted for notification.
            qu = "SELECT tcSN, vsn, orderSn, createDate, centersn, oprState, tcName, tcState, isAlwaysEnable FROM  dbo.TangCiSetTmp"
            Me.tangCiSetTableChange.Register(qu, IDbConnection, dbStr)
            qu = "SELECT orderSn, centersn, createDate, orderName, zoneList, oprState, avoidZoneList  FROM  dbo.roadOrdersTmp"
            Me.roadOrdersTableChange.Register(qu, IDbConnection, dbStr)
            ' Line continuations join the long column list, and the leading space in each fragment
            ' keeps the column names separated.
            qu = "SELECT VehicleSN, TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, " _
                & " OwnerPhone2, gongSi, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState, oprState " _
                & " FROM  dbo.VehicleTmp"
            Me.vehicleTableChange.Register(qu, IDbConnection, dbStr)
            qu = "SELECT ZoneName, ZoneSN, zonePts, csn, isVisible, lineColor, lineType, lineWidth, oprState,createDate, isShowAll, displayContent,oprState, centerx, centery, infoType, zoneType, zoneShape,timeArr" _
                & " FROM  dbo.ZoneTmp"
            Me.zoneTableChange.Register(qu, IDbConnection, dbStr)
            qu = "SELECT VSN, ZoneSn, AlertTime, ZoneIn, ZoneOut, zoneTimeOutAlert, overSpeed, zoneSort, alertSn, shiGuQu, stayTime, isBusStation, alertToPhone, oprState,infoType, zoneAlertSetName,distance" _
                   & " FROM  dbo.ZoneAlertSetTmp"
            Me.zoneAlertSetTableChange.Register(qu, IDbConnection, dbStr)
            ' The transport-order table is named transOrdersTemp, unlike the other five, which end
            ' in Tmp. The delete in its handler uses the same name.
            qu = "SELECT     sn, vehicleNo, departAddr, destAddr, orderNo, createDate, oprState FROM dbo.transOrdersTemp"
            Me.transOrdersTableChange.Register(qu, IDbConnection, dbStr)


        Catch ex As System.Exception
            ' If Start or any Register throws, all later registrations are skipped, yet the object
            ' is still constructed. For example, a failure at the vehicle query leaves only the
            ' first two watchers registered.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")

        End Try

    End Sub


    ''' <summary>
    ''' Raised once for each staged per-vehicle-setting row whose oprState is 添加.
    ''' </summary>
    Public Event tangCiSetTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, tcs As ClassTangCiSet)
    ''' <summary>
    '''   删除单车设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="tcs"></param>
    Public Event tangCiSetTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, tcs As ClassTangCiSet)
    ''' <summary>
    ''' 成功修改单车设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="tcs"></param>
    Public Event tangCiSetTableModifyEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, tcs As ClassTangCiSet)

    ''' <summary>
    ''' The road-order events follow the same pattern as the per-vehicle-setting trio: one event per
    ''' oprState value, each carrying a single row.
    ''' </summary>
    Public Event roadOrdersTablAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ros As ClassRoadOrders)
    Public Event roadOrdersTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ros As ClassRoadOrders)
    Public Event roadOrdersTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ros As ClassRoadOrders)

    Public Event userinfoTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
    ''' <summary>
    ''' Raised once per notification with the whole list of staged vehicle rows, unlike the other
    ''' tables, which raise one event per row.
    ''' </summary>
    Public Event vehicleTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal vehicleList As List(Of ClassVehicleInfo))
    ''' <summary>
    ''' The zone, zone-alert-set and transport-order events are raised once per row and pass the
    ''' row's oprState as opr, leaving subscribers to choose the action.
    ''' </summary>
    Public Event zoneTableEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zone As Mapx.MMLine, ByVal opr As EnumDatabaseOprState)

    Public Event zoneAlertSetTableEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal zoneAlertSet As ClassZoneAlertSet, ByVal opr As EnumDatabaseOprState)

    Public Event transOrdersTableEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal transOrders As ClassTransOrders, ByVal opr As EnumDatabaseOprState)
    ''' <summary>
    ''' Each manager reads its staging table on the connection handed to the handler. There is one
    ''' instance of each for the life of this object.
    ''' </summary>
    Private viManager As New ClassVehicleInfoManager()

    Private tangCiSetManager As New ClassTangCiSetManager

    Private zoneAlertSetManager As New ClassMMLAlertSetManager

    Private zoneManager As New ClassMMLManager
    Private roadOrdersManager As New ClassRoadOrdersManager

    Private transOrdersManager As New ClassTransOrdersManager

    ''' <summary>
    ''' Runs when the vehicle watcher reports a change. Reads VehicleTmp through viManager on
    ''' sqlCon, raises a single event for the whole list, then deletes each row read.
    ''' </summary>
    Private Sub vehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As System.Data.SqlClient.SqlConnection) Handles vehicleTableChange.TableChangeEvent
        Try
            Dim vehicleList As List(Of ClassVehicleInfo) = viManager.GetVehicleInfoTmpListFromDB(sqlCon)
            Dim deleteCount As Integer = 0
            If vehicleList IsNot Nothing AndAlso vehicleList.Count > 0 Then
                RaiseEvent vehicleTableChanged(sender, e, vehicleList)
                ' The rows read are deleted only after subscribers have run and only when
                ' rows were read, so an empty read leaves the table untouched and a row staged
                ' meanwhile stays for the next notification. If a subscriber throws, the
                ' delete is skipped and the rows stay staged.
                For Each vi In vehicleList
                    ' Deletes by VehicleSN and oprState together, so a staged row for the same
                    ' vehicle with a different state is kept. The enum is passed as its Integer
                    ' value to match the stored column.
                    Using cmd As New SqlCommand("delete from VehicleTmp where VehicleSN=@VehicleSN and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@VehicleSN", vi.vehiclesn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(vi.OprState))
                        ' ExecuteNonQuery returns the number of rows removed. For example, three
                        ' rows read that each match one staged row give a deleteCount of 3.
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next

            End If
            If isWriteLog Then
                ' When the read returns Nothing, vehicleList?.Count is Nothing and that part of
                ' the text is empty, while deleteCount stays 0.
                ClassMyLog.WriteEntry($"DeleteVehicleInfoTmp:{deleteCount},vehicleList.Count:{vehicleList?.Count}")
            End If

        Catch ex As System.Exception
            ' Exceptions from the read, the subscribers or the deletes all end here and are not
            ' rethrown, so the watcher's caller never sees them.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "vehicleTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the per-vehicle-setting watcher. Reads TangCiSetTmp, sends each row to the Add,
    ''' Modify or Delete event according to its oprState, then removes the rows read.
    ''' </summary>
    Private Sub tangCiSetTableChange_TableChanged(ByVal sender As Object,
                                                                  ByVal e As System.Data.SqlClient.SqlNotificationEventArgs,
                                               ByVal sqlCon As SqlConnection) Handles tangCiSetTableChange.TableChangeEvent
        Try
            ' Events fire in the order in which the manager returns the rows.
            Dim tangCiSetList = Me.tangCiSetManager.GetListFromTmp(sqlCon)
            Dim deleteCount As Integer = 0
            If tangCiSetList IsNot Nothing AndAlso tangCiSetList.Count > 0 Then
                For Each item In tangCiSetList

                    ' A row whose oprState is not 更新, 删除 or 添加 raises no event, but it is
                    ' still logged and then deleted with the rest.
                    Select Case item.oprState
                        Case EnumDatabaseOprState.更新
                            RaiseEvent tangCiSetTableModifyEvent(sender, e, item)
                        Case EnumDatabaseOprState.删除
                            RaiseEvent tangCiSetTableDeleteEvent(sender, e, item)

                        Case EnumDatabaseOprState.添加
                            RaiseEvent tangCiSetTableAddEvent(sender, e, item)
                    End Select
                    ' Written for every row, whatever isWriteLog says, with the state name from
                    ' Enum.GetName. An oprState value outside the enum gives an empty name.
                    ClassMyLog.WriteEntry($"tangCiSetChange,{item.ToString()},{ [Enum].GetName(GetType(EnumDatabaseOprState), item.oprState)}")

                Next
                ' The rows read are deleted after every row has been raised, and only they, so a
                ' row staged meanwhile stays for the next notification.
                For Each item In tangCiSetList
                    ' tcSN plus oprState identify the staged row. An add and a later delete of the
                    ' same tcSN are separate rows, and each is removed by its own command.
                    Using cmd As New SqlCommand("delete from TangCiSetTmp where tcSN=@tcSN and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@tcSN", item.tcSN)
                        cmd.Parameters.AddWithValue("@oprState", CInt(item.oprState))
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ClassMyLog.WriteEntry($" tangCiSetTableChange_TableChanged Delete ZoneAlertSetTmp:{deleteCount},tangCiSetList.Count:{tangCiSetList?.Count}")
            End If
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tangCiSetTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the zone-alert-set watcher. Each row is raised with its own oprState, so one handler
    ''' covers add, update and delete.
    ''' </summary>
    Private Sub zoneAlertSetTableChange_TableInsertEvent(ByVal sender As Object,
                                                                  ByVal e As System.Data.SqlClient.SqlNotificationEventArgs,
                                               ByVal sqlCon As SqlConnection) Handles zoneAlertSetTableChange.TableChangeEvent
        Try
            ' Reads ZoneAlertSetTmp through the alert-set manager on the watcher's connection.
            Dim zoneAlertSetList = Me.zoneAlertSetManager.GetZoneAlertSetListTmpOld(sqlCon)
            Dim deleteCount As Integer = 0
            If zoneAlertSetList IsNot Nothing AndAlso zoneAlertSetList.Count > 0 Then
                For Each item In zoneAlertSetList

                    RaiseEvent zoneAlertSetTableEvent(sender, e, item, item.OprState)
                    ClassMyLog.WriteEntry($"{item.Name},{ [Enum].GetName(GetType(EnumDatabaseOprState), item.OprState)}")

                Next
                ' Same order as the other tables: raise every row first, then delete the
                ' staging rows read. Nothing is deleted when the list is empty.
                For Each item In zoneAlertSetList
                    ' alertSn and oprState select the row, with item.AlertSN supplying the alertSn
                    ' parameter. Rows in other states for the same alert are kept.
                    Using cmd As New SqlCommand("delete from ZoneAlertSetTmp where alertSn=@alertSn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@alertSn", item.AlertSN)
                        cmd.Parameters.AddWithValue("@oprState", CInt(item.OprState))
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ClassMyLog.WriteEntry($" zoneAlertSetTableChange_TableInsertEvent Delete ZoneAlertSetTmp:{deleteCount},zoneAlertSetList.Count:{zoneAlertSetList?.Count}")
            End If
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "zoneAlertSetTableChange_TableInsertEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the zone watcher. Each staged zone arrives as an MMLine together with its
    ''' DbOprState.
    ''' </summary>
    Private Sub zoneTableChange_TableInsertEvent(ByVal sender As Object,
                                                                              ByVal e As System.Data.SqlClient.SqlNotificationEventArgs,
                                                                    ByVal sqlCon As SqlConnection) Handles zoneTableChange.TableChangeEvent
        '不能再次在这个函数运行sqlcon的commmand命令，否则会引起此sqlConnection的关闭，导致系统conn无法连接

        Try
            Dim zoneList = Me.zoneManager.CmdGetZoneListOldFromZoneTmp(sqlCon)
            Dim deleteCount As Integer = 0
            If zoneList IsNot Nothing AndAlso zoneList.Count > 0 Then
                For Each item In zoneList

                    ' Raised synchronously, so every subscriber finishes before this row is logged
                    ' and the next row is raised.
                    RaiseEvent zoneTableEvent(sender, e, item, item.DbOprState)
                    ClassMyLog.WriteEntry($"4zoneTableChange{item.infoName},{ [Enum].GetName(GetType(EnumDatabaseOprState), item.DbOprState)}")

                Next
                ' The rows read are deleted after all events are raised. Nothing is deleted
                ' when the read returns no rows.
                For Each item In zoneList
                    ' item.sn supplies ZoneSN, and together with DbOprState it selects the staging
                    ' row to remove.
                    Using cmd As New SqlCommand("delete from ZoneTmp where ZoneSN=@ZoneSN and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@ZoneSN", item.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(item.DbOprState))
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ClassMyLog.WriteEntry($"TableInsertEvent CmdDeleteZoneListOldFromZoneTmp:{deleteCount},zoneList.Count:{zoneList?.Count}")
            End If
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "zoneTableChange_TableInsertEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the road-order watcher. Reads roadOrdersTmp, sends each row to the event matching
    ''' its state, then deletes the rows read.
    ''' </summary>
    Private Sub roadOrdersTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlCon As System.Data.SqlClient.SqlConnection) Handles roadOrdersTableChange.TableChangeEvent
        Try


            ' The list is typed, so the Select Case below compares each item's oprState with the
            ' enum members directly.
            Dim croList As List(Of ClassRoadOrders) = Me.roadOrdersManager.GetListFromTmp(sqlCon)
            Dim deleteCount As Integer = 0
            If croList IsNot Nothing AndAlso croList.Count > 0 Then
                For Each item In croList

                    ' Same dispatch as the per-vehicle settings: 更新 goes to Update, 删除 to
                    ' Delete, 添加 to Add, and any other state is skipped but still deleted.
                    Select Case item.oprState
                        Case EnumDatabaseOprState.更新
                            RaiseEvent roadOrdersTableUpdateEvent(sender, e, item)
                        Case EnumDatabaseOprState.删除
                            RaiseEvent roadOrdersTableDeleteEvent(sender, e, item)

                        Case EnumDatabaseOprState.添加
                            RaiseEvent roadOrdersTablAddEvent(sender, e, item)
                    End Select
                    ClassMyLog.WriteEntry($"{item.orderName},{ [Enum].GetName(GetType(EnumDatabaseOprState), item.oprState)}")

                Next
                ' Delete only after every row has been dispatched, and only the rows read, so a
                ' row staged meanwhile stays for the next notification. A subscriber exception
                ' jumps to Catch and leaves the staged rows in place.
                For Each item In croList
                    Using cmd As New SqlCommand("delete from roadOrdersTmp where orderSn=@orderSn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@orderSn", item.orderSn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(item.oprState))
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ClassMyLog.WriteEntry($"roadOrdersTableChange_TableChangeEvent TruncateTmp:{deleteCount},croList.Count:{croList?.Count}")
            End If
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "roadOrdersTableChange_TableChangeEvent")

        End Try

    End Sub

    ''' <summary>
    ''' Handles the transport-order watcher. Each row is raised with its oprState and then removed
    ''' by sn and oprState.
    ''' </summary>
    Private Sub transOrdersTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles transOrdersTableChange.TableChangeEvent
        Try


            Dim transOrdersList As List(Of ClassTransOrders) = Me.transOrdersManager.GetListFromTemp(sqlCon)

            Dim deleteCount As Integer = 0
            If transOrdersList IsNot Nothing AndAlso transOrdersList.Count > 0 Then
                For Each item In transOrdersList
                    ' An exception from a subscriber stops this loop before the delete pass, so
                    ' every row of this read, including those already raised, stays staged.
                    RaiseEvent transOrdersTableEvent(sender, e, item, item.oprState)

                    ClassMyLog.WriteEntry($"{item.orderNo},{ [Enum].GetName(GetType(EnumDatabaseOprState), item.oprState)}")

                Next
                ' The rows read are deleted only when rows were read and all events
                ' returned without an exception.
                For Each item In transOrdersList
                    Using cmd As New SqlCommand("delete from transOrdersTemp where sn=@sn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@sn", item.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(item.oprState))
                        deleteCount += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If isWriteLog Then
                ' Written only when isWriteLog is True. The count part is empty if the manager
                ' returned Nothing.
                ClassMyLog.WriteEntry($"transOrdersTableChange_TableChangeEvent TruncateTmp:{deleteCount},croList.Count:{transOrdersList?.Count}")
            End If
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "transOrdersTableChange_TableChangeEvent")

        End Try

    End Sub

End Class
