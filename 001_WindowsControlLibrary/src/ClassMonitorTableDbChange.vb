' Turns SQL Server query notifications on staging tables into typed .NET events. The constructor
' starts SqlDependency for the connection string and then registers one explicit-column query per
' table with its ClassSubMonitorTableChange watcher. Each watcher's TableChangeEvent lands in a
' handler below, which loads the pending rows through the matching manager class over the
' connection the watcher hands in. Most handlers pass the whole batch to subscribers in one event,
' while the program model and program vehicle handlers raise one add, update or delete event per
' row. Dispose stops the dependency listener through DbStr, so DbStr must still hold the string
' that was started.
Imports System.Data.SqlClient
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
#Disable Warning BC42358 ' 由于该调用不会等待，因此在调用“Register”完成前将会继续执行当前方法。
''' <summary>
''' Watches each pending-change table through its own ClassSubMonitorTableChange. Each handler reads
''' the pending rows, raises a typed event with them, then deletes the rows it read from that table
''' (the distance tips log and operation log handlers clear the whole table). Event handlers run
''' synchronously inside RaiseEvent, so a table is cleared only after every subscriber has returned.
''' If a subscriber throws, the Catch logs the exception, the clear is skipped, and the rows stay in
''' the table.
''' </summary>
Public Class ClassMonitorTableDbChange
    Implements IDisposable
    ''' <summary>
    ''' Guards Dispose so that SqlDependency.Stop runs at most once, even when Dispose is called
    ''' repeatedly.
    ''' </summary>
    Private disposedValue As Boolean ' 检测冗余的调用
    ''' <summary>
    ''' With disposing True, this stops the listener that New started. With disposing False, nothing
    ''' is released and only the flag is set.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Stop is given the current DbStr. If the property is reassigned after
                ' construction, this stops a different string from the one passed to Start.
                SqlDependency.Stop(DbStr)
            End If
        End If
        ' Set on both paths, so a later call does nothing.
        Me.disposedValue = True
    End Sub


    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入以上 Dispose(disposing As Boolean)中。
        Dispose(True)
        ' Dispose(True) has already done the cleanup, so finalization is suppressed to keep it
        ' from running again.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Backing store for DbStr. New sets it before anything else reads it.
    ''' </summary>
    Private dbStrValue As String

    ''' <summary>
    ''' Connection string that New hands to SqlDependency.Start and that Dispose hands to
    ''' SqlDependency.Stop. The two must match for Stop to release that listener.
    ''' </summary>
    Public Property DbStr As String
        Get
            Return Me.dbStrValue
        End Get
        Set(value As String)
            Me.dbStrValue = value
        End Set
    End Property
    ''' <summary>
    ''' Each watcher is built with a name string, and WithEvents lets the Handles clauses below
    ''' attach to its TableChangeEvent. Nothing is watched until New calls Register on it.
    ''' </summary>
    Dim WithEvents oilOmTableChange As New ClassSubMonitorTableChange("oilOmTableChange")
    Dim WithEvents ComOilTableChange As New ClassSubMonitorTableChange("ComOilTableChange")
    Dim WithEvents vehicleTableChange As New ClassSubMonitorTableChange("vehicleTableChange")
    Dim WithEvents webCommandsTableChange As New ClassSubMonitorTableChange("webCommandsTableChange")

    ''' <summary>
    ''' Watchers for the remaining staging tables are declared the same way. Each one is registered
    ''' in New with its own query.
    ''' </summary>
    Dim WithEvents accAlertSetTableChange As New ClassSubMonitorTableChange("accAlertSetTableChange")
    Dim WithEvents distanceTipsTableChange As New ClassSubMonitorTableChange("distanceTipsTableChange")
    Dim WithEvents distanceTipsLogTableChange As New ClassSubMonitorTableChange("distanceTipsLogTableChange")
    Dim WithEvents mailSettingsTableChange As New ClassSubMonitorTableChange("mailSettingsTableChange")
    Dim WithEvents oprLogTableChange As New ClassSubMonitorTableChange("oprLogTableChange")

    ''' <summary>
    ''' These two watchers feed the per-row handlers, which raise separate add, update and delete
    ''' events instead of a batch list.
    ''' </summary>
    Dim WithEvents programVehicleTableChange As New ClassSubMonitorTableChange("programVehicleTableChange")
    Dim WithEvents programModelTableChange As New ClassSubMonitorTableChange("programModelTableChange")

    ''' <summary>
    ''' When False, most handlers skip their count log line. The program model and program vehicle
    ''' handlers log every record whether it is set or not.
    ''' </summary>
    Dim isWriteLog As Boolean
    ''' <summary>
    ''' Batch events pass on the notification args the watcher received, together with the full list
    ''' read from the staging table in a single call.
    ''' </summary>
    Public Event DistanceTipsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of DistanceTips))
    Public Event DistanceTipsLogTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal DistanceTipsList As List(Of ClassDistanceTipsLog))
    Public Event AccAlertSetTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal accAlertSetList As List(Of ClassAccAlert))
    Public Event OilOmTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal oilOmTmpList As List(Of ClassOilOm))
    Public Event ComOilTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal comOilList As List(Of ClassComOil))
    Public Event tangCiTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
    Public Event userinfoTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
    Public Event vehicleTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal vehicleList As List(Of ClassVehicleInfo))
    Public Event webCommandsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal webCmdList As List(Of ClassWebCommands))

    ''' <summary>
    ''' Raised once per row, chosen by the row's oprState, so one notification can fire several of
    ''' these events in the order the rows were read.
    ''' </summary>
    Public Event programVehicleTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)
    Public Event programVehicleTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)
    Public Event programVehicleTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)

    Public Event programModelTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)
    Public Event programModelTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)
    Public Event programModelTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)

    Public Event oprLogTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal oprLog As List(Of ClassOprLog))
    ''' <summary>
    ''' Each manager reads its staging table over the SqlConnection passed in by the handler. These
    ''' instances live for the whole object and are shared across notifications.
    ''' </summary>
    Dim oilOmManager As New ClassOilOmManager()
    Dim comOilManager As New ClassComOilManager()
    Dim webCommandsManager As New ClassWebCommandsManager()
    Dim accAlertManager As New ClassAccAlertManager()
    Dim viManager As New ClassVehicleInfoManager()

    Dim distanceTipsManager As New DistanceTipsManager()
    Dim mailSettingsManager As New ClassMailSettingManager()
    Dim oprLogManager As New ClassOprEventLogManager()

    Dim programModelManager As New ClassProgramModelManager()
    Dim programVehicleManager As New ClassProgramVehicleManager()

    ''' <summary>
    ''' In VB the parameter dbStr and the property DbStr are the same identifier, so inside this
    ''' body the bare name refers to the parameter. The SqlConnection parameter is passed to every
    ''' Register call.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As SqlClient.SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try

            ' Me is required here because the bare name is the parameter, and without it the
            ' property would stay Nothing for Dispose.
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog
            ' Start has to come before the Register calls below so their notifications can be
            ' delivered.
            SqlDependency.Start(DbStr)

            ' Reused for each registration. SQL Server query notifications require explicit column
            ' lists and two-part names, which is why every query names its columns and uses the
            ' dbo. prefix.
            Dim commandstring As String

            commandstring = "SELECT vsn, oilOm, oprState, sensorType FROM  dbo.OilOmTmp"
            ' Each Register receives the query, the shared connection and the connection string.
            ' The watcher then raises TableChangeEvent with a connection that the handlers use.
            oilOmTableChange.Register(commandstring, IDbConnection, dbStr)
            commandstring = "SELECT vsn, comType, fullOil, oilBoxHeight, oilSensorLen, remainLen, isRoll, isEnable, oprState FROM  dbo.ComOilTmp"
            ComOilTableChange.Register(commandstring, IDbConnection, dbStr)
            commandstring = "SELECT VehicleSN, TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, " &
                "OwnerMobileTelephone, OwnerPhone1,  OwnerPhone2, gongSi, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState, oprState  FROM  dbo.VehicleTmp"
            vehicleTableChange.Register(commandstring, IDbConnection, dbStr)
            commandstring = "SELECT sn,centersn, oprTime, oprCmd, ipAddress, computerName, userName, batched, cmdSrc,cmdResult, oprState  FROM  dbo.WebCommandsTmp"
            webCommandsTableChange.Register(commandstring, IDbConnection, dbStr)
            '##########################
            commandstring = "SELECT sn, vehiclesn, startDate, endDate, denyTime, isEnabled, createDate, centersn, accOnAlert, accOffAlert, oprState " &
                "FROM  dbo.AccAlertSetTmp"
            accAlertSetTableChange.Register(commandstring, IDbConnection, dbStr)

            commandstring = "SELECT terminalID, basicDistance, intervalDistance, batched, displayInfo, sn, batchTime, isPhoneTips, basicDate, intervalTime, " &
            "batchType, oprState, distanceCorrect, basicTerminalDistance FROM  dbo.DistanceTipsTmp"
            distanceTipsTableChange.Register(commandstring, IDbConnection, dbStr)

            ' This query has no sn column, which matches the handler that clears the whole table
            ' instead of deleting row by row.
            commandstring = "SELECT terminalID, batchTime, displayInfo, basicDistance FROM  dbo.distanceTipsLogTmp"
            distanceTipsLogTableChange.Register(commandstring, IDbConnection, dbStr)


            commandstring = "SELECT sn, sendTimer1, sendTimer2, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, " &
            "createDate FROM  dbo.MailSetting"
            ' Registered like the others. Its change events go to whatever handles
            ' mailSettingsTableChange.TableChangeEvent.
            mailSettingsTableChange.Register(commandstring, IDbConnection, dbStr)


            commandstring = "SELECT     centersn, oprDate, oprlog, oprNum, oprState FROM  dbo.oprLogTmp"
            oprLogTableChange.Register(commandstring, IDbConnection, dbStr)

            commandstring = "SELECT centersn, sn, createDate, beginDate, endDate, beginTime, endTime, displayContent, stayTime, displayType, msgName, " &
                "msgType, Priority, memo, oprState FROM dbo.programModelTmp"
            programModelTableChange.Register(commandstring, IDbConnection, dbStr)

            commandstring = "SELECT vehicleSn, programID, terminalID, sn, oprState FROM dbo.programVehicleTmp"
            programVehicleTableChange.Register(commandstring, IDbConnection, dbStr)


        Catch ex As Exception
            ' If any Register throws, the ones after it are skipped. The exception is logged, the
            ' object is still constructed, and SqlDependency stays started until Dispose.
            WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub

    ''' <summary>
    ''' Raises one event per record, chosen by its oprState. A record with any other state raises
    ''' nothing, but it is still logged and still deleted with the other rows read.
    ''' </summary>
    Private Sub programModelTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles programModelTableChange.TableChangeEvent
        ' Any exception from the read, a subscriber or a delete ends up here. The remaining
        ' deletes are then skipped, and those rows are read again on the next notification.
        Try
            ' The connection supplied by the watcher is used both to read the pending rows and to
            ' delete them.
            Dim croList As List(Of ClassProgramModel) = programModelManager.GetListFromTmp(sqlCon)
            ' Adds up the rows affected by every delete, so the log line can compare it against
            ' the number of records read.
            Dim i As Integer = 0
            ' A Nothing result from the manager is logged separately, while an empty list logs a
            ' count of zero.
            If Not croList Is Nothing Then
                If croList.Count > 0 Then
                    For Each cro In croList
                        ' There is no Case Else, so a record with any other state fires no event.
                        Select Case cro.oprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent programModelTableUpdateEvent(sender, e, cro)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent programModelTableDeleteEvent(sender, e, cro)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent programModelTableAddEvent(sender, e, cro)
                        End Select
                        ' Logged for every record whatever isWriteLog says, and written after the
                        ' event so it follows any subscriber output.
                        WriteEntry($"sn:{cro.sn},state:{[Enum].GetName(GetType(EnumDatabaseOprState), cro.oprState)},msgName:{cro.msgName},cro:{ModuleMem.ConvertClassToString(Of ClassProgramModel)(cro)}")
                    Next
                    ' Only the rows read are deleted, so a row staged while the events ran stays for
                    ' the next notification.
                    For Each cro In croList
                        ' The delete is keyed on both sn and oprState. Example: sn 5 is read with
                        ' the add state, and sn 5 with the delete state is staged while events
                        ' run; this removes only the add row, so the delete row raises on the next
                        ' notification.
                        Using cmd As New SqlCommand("delete from programModelTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", cro.sn)
                            ' The enum is converted to Integer so AddWithValue infers an int
                            ' parameter that matches the stored state value.
                            cmd.Parameters.AddWithValue("@oprState", CInt(cro.oprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
                ' Logs the number of rows deleted beside the number of records read, so a
                ' mismatch shows up in the log.
                WriteEntry($"programModelTableChange_ TableChangeEvent TruncateTmp:{i},croList.Count:{croList.Count}")
            Else
                ' Reached only when the manager returned Nothing, which is a different outcome
                ' from an empty table.
                WriteEntry("programModelTableChange_ TableChangeEvent is nothing")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "programModelTableChange_ TableChangeEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as the program model handler. One event is raised per record according to
    ''' oprState, and unmatched states are logged and deleted without raising anything.
    ''' </summary>
    Private Sub programVehicleTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles programVehicleTableChange.TableChangeEvent
        ' Same flow as the program model handler: read, raise per row, log, then delete by sn and
        ' oprState over the connection the watcher supplied.
        Try
            Dim croList As List(Of ClassProgramVehicle) = programVehicleManager.GetListFromTmp(sqlCon)
            ' Rows affected, summed across the per-row deletes.
            Dim i As Integer = 0
            If Not croList Is Nothing Then
                If croList.Count > 0 Then
                    For Each cro In croList
                        ' States outside the three listed cases fall through with no event, yet
                        ' they are still logged and deleted below.
                        Select Case cro.oprState
                            Case EnumDatabaseOprState.更新
                                RaiseEvent programVehicleTableUpdateEvent(sender, e, cro)
                            Case EnumDatabaseOprState.删除
                                RaiseEvent programVehicleTableDeleteEvent(sender, e, cro)
                            Case EnumDatabaseOprState.添加
                                RaiseEvent programVehicleTableAddEvent(sender, e, cro)
                        End Select
                        ' Logs the serialized record and the state name, and does so regardless of
                        ' isWriteLog.
                        WriteEntry($"{ModuleMem.ConvertClassToString(Of ClassProgramVehicle)(cro)},state:{[Enum].GetName(GetType(EnumDatabaseOprState), cro.oprState)}")
                    Next
                    For Each cro In croList
                        ' Because the key includes oprState, a newer row for the same sn with
                        ' another state survives this pass.
                        Using cmd As New SqlCommand("delete from programVehicleTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", cro.sn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(cro.oprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
                ' A gap between the affected count and the list count means some deletes matched
                ' no row.
                WriteEntry($"programVehicleTableChange_ TableChangeEvent TruncateTmp:{i},croList.Count:{croList.Count}")
            Else
                WriteEntry("programVehicleTableChange_ TableChangeEvent is nothing")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "programVehicleTableChange_ TableChangeEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Batch handler: subscribers get the whole list in one event, then each row read is deleted by
    ''' its key.
    ''' </summary>
    Private Sub oilOmTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles oilOmTableChange.TableChangeEvent
        Try
            ' Reads every pending OilOmTmp row over the connection the watcher supplied.
            Dim oilOmTmpList As List(Of ClassOilOm) = oilOmManager.GetOilOmFromDBTmp(sqlCon)
            Dim i As Integer = 0
            If Not oilOmTmpList Is Nothing Then
                If oilOmTmpList.Count > 0 Then
                    RaiseEvent OilOmTableChanged(sender, e, oilOmTmpList)
                    ' Runs only after all subscribers have returned. An exception from a
                    ' subscriber skips it, leaving the rows in place. Only the rows read are
                    ' deleted, so a row staged meanwhile stays for the next notification.
                    For Each om In oilOmTmpList
                        ' The key includes sensorType, so one vehicle can have a pending row per
                        ' sensor type and state. Each of those rows is removed separately.
                        Using cmd As New SqlCommand("delete from OilOmTmp where vsn=@vsn and sensorType=@sensorType and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@vsn", om.Vsn)
                            cmd.Parameters.AddWithValue("@sensorType", CInt(om.sensorType))
                            ' DBOprState is converted to Integer so the parameter matches the
                            ' stored state value.
                            cmd.Parameters.AddWithValue("@oprState", CInt(om.DBOprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
            End If

            ' The list count is logged as -1 when the manager returned Nothing, which keeps it
            ' apart from an empty table at 0.
            If isWriteLog Then
                WriteEntry($"DeleteOilOmFromDBTmp:{i},oilOmTmpList.Count:{If(oilOmTmpList Is Nothing, -1, oilOmTmpList.Count)}")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "oilOmTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Batch handler for ComOilTmp rows, with one delete per row keyed on vsn and state.
    ''' </summary>
    Private Sub ComOilTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles ComOilTableChange.TableChangeEvent
        Try
            ' Subscribers get the whole batch in one event, and the rows read are deleted after
            ' they return.
            Dim comOilList As List(Of ClassComOil) = comOilManager.GetComOilTmpList(sqlCon)
            Dim i As Integer = 0
            ' Here the Nothing and non-Nothing cases log in separate branches instead of through
            ' an inline If.
            If Not comOilList Is Nothing Then
                If comOilList.Count > 0 Then
                    RaiseEvent ComOilTableChanged(sender, e, comOilList)
                    For Each co In comOilList
                        ' The key is vsn plus state, so several rows read for the same vsn and
                        ' state are all removed by one delete, and the sum counts them once.
                        Using cmd As New SqlCommand("delete from ComOilTmp where vsn=@vsn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@vsn", co.Vsn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(co.DbOprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
                If isWriteLog Then
                    WriteEntry($"DeleteComOilTmp:{i},comOilList.Count:{comOilList.Count}")
                End If
            Else
                If isWriteLog Then
                    ' Logs -1 as the count when the read returned Nothing, and i is still 0 at
                    ' that point.
                    WriteEntry($"DeleteComOilTmp:{i},comOilList.Count:{-1}")
                End If
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ComOilTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Batch handler for VehicleTmp: it raises vehicleTableChanged with every row read, then
    ''' deletes each row by VehicleSN and state.
    ''' </summary>
    Private Sub vehicleTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles vehicleTableChange.TableChangeEvent
        '更新车辆信息

        Try
            ' Subscribers get the whole batch in one event, and the rows read are deleted after
            ' they return.
            Dim vehicleList As List(Of ClassVehicleInfo) = viManager.GetVehicleInfoTmpListFromDB(sqlCon)

            Dim i As Integer = 0
            ' Nothing and empty lists both skip the event and the deletes. Only the logged count
            ' differs, -1 against 0.
            If Not vehicleList Is Nothing Then
                If vehicleList.Count > 0 Then
                    RaiseEvent vehicleTableChanged(sender, e, vehicleList)
                    For Each vi In vehicleList
                        ' Rows staged for the same vehicle with a different state after the read
                        ' are left for the next notification.
                        Using cmd As New SqlCommand("delete from VehicleTmp where VehicleSN=@VehicleSN and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@VehicleSN", vi.vehiclesn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(vi.OprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If
            End If
            If isWriteLog Then

                WriteEntry($"DeleteVehicleInfoTmp:{i},vehicleList.Count:{If(vehicleList Is Nothing, -1, vehicleList.Count)}")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "vehicleTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Batch handler for WebCommandsTmp, following the same read, raise, delete-by-key sequence as
    ''' the other batch handlers.
    ''' </summary>
    Private Sub webCommandsTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles webCommandsTableChange.TableChangeEvent
        Try
            ' Subscribers get the whole batch in one event, and the rows read are deleted after
            ' they return.
            Dim webCmdList As List(Of ClassWebCommands) = webCommandsManager.GetWebCommandsTmpList(sqlCon)
            Dim i As Integer = 0
            If Not webCmdList Is Nothing Then
                If webCmdList.Count > 0 Then
                    RaiseEvent webCommandsTableChanged(sender, e, webCmdList)
                    For Each wc In webCmdList
                        ' Keyed on sn and oprState, so only the command rows that were actually
                        ' handed to subscribers are removed.
                        Using cmd As New SqlCommand("delete from WebCommandsTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", wc.sn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(wc.oprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If

            End If
            If isWriteLog Then
                WriteEntry($"DeleteWebCommandsTmp:{i},webCmdList.Count:{If(webCmdList Is Nothing, -1, webCmdList.Count)}")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "webCommandsTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Batch handler for AccAlertSetTmp. Subscribers receive the list first, and the keyed deletes
    ''' run only after they return.
    ''' </summary>
    Private Sub accAlertSetTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles accAlertSetTableChange.TableChangeEvent
        Try
            ' Subscribers get the whole batch in one event, and the rows read are deleted after
            ' they return.
            Dim accAlertList As List(Of ClassAccAlert) = accAlertManager.GetAccAlertSetFromTmp(sqlCon)
            Dim i As Integer = 0
            If Not accAlertList Is Nothing Then
                If accAlertList.Count > 0 Then
                    RaiseEvent AccAlertSetTableChanged(sender, e, accAlertList)
                    For Each aa In accAlertList
                        ' The sn and state key matches the columns read by the registered query,
                        ' so each row raised is the row removed.
                        Using cmd As New SqlCommand("delete from AccAlertSetTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", aa.Sn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(aa.OprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If

            End If
            If isWriteLog Then
                WriteEntry($"DeleteAccAlertSetTmp:{i},accAlertList.Count:{If(accAlertList Is Nothing, -1, accAlertList.Count)}")
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "AccAlertSetTableChange_TableChanged")
        End Try
    End Sub


    ''' <summary>
    ''' Batch handler for distanceTipsLogTmp. The rows read have no sn, so the table is cleared in
    ''' one manager call instead of per row.
    ''' </summary>
    Private Sub distanceTipsLogTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles distanceTipsLogTableChange.TableChangeEvent
        Try
            Dim i As Integer = 0
            Dim dtLogList As List(Of ClassDistanceTipsLog) = distanceTipsManager.GetDistanceTipsLogFromTmp(sqlCon)
            If Not dtLogList Is Nothing Then
                If dtLogList.Count > 0 Then
                    RaiseEvent DistanceTipsLogTableChanged(sender, e, dtLogList)
                    ' i takes the return value of DeleteDistanceTipsLogTmp. The call runs only
                    ' when at least one row was read and every subscriber returned.
                    i = distanceTipsManager.DeleteDistanceTipsLogTmp(sqlCon)
                End If

            End If
            If isWriteLog Then
                ' -1 marks a Nothing list, and i stays 0 when nothing was read.
                WriteEntry($"DeleteDistanceTipsLogTmp:{i},dtLogList.Count:{If(dtLogList Is Nothing, -1, dtLogList.Count)}")
            End If


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "distanceTipsLogTableChange_TableChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Batch handler for DistanceTipsTmp, deleting the rows read by sn and state after the event.
    ''' </summary>
    Private Sub distanceTipsTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles distanceTipsTableChange.TableChangeEvent
        Try
            Dim i As Integer = 0
            ' Subscribers get the whole batch in one event, and the rows read are deleted after
            ' they return.
            Dim dtList As List(Of DistanceTips) = distanceTipsManager.GetDistanceTipsFromTmp(sqlCon)
            If Not dtList Is Nothing Then
                If dtList.Count > 0 Then
                    RaiseEvent DistanceTipsTableChanged(sender, e, dtList)
                    For Each dt In dtList
                        ' Only the sn and state pairs that were read are deleted, so rows staged
                        ' during event handling remain.
                        Using cmd As New SqlCommand("delete from DistanceTipsTmp where sn=@sn and oprState=@oprState", sqlCon)
                            cmd.Parameters.AddWithValue("@sn", dt.sn)
                            cmd.Parameters.AddWithValue("@oprState", CInt(dt.oprState))
                            i += cmd.ExecuteNonQuery()
                        End Using
                    Next
                End If

            End If
            If isWriteLog Then
                WriteEntry($"DeleteDistanceTipsTmp:{i},dtList.Count:{If(dtList Is Nothing, -1, dtList.Count)}")
            End If


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "distanceTipsTableChange_TableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Batch handler for oprLogTmp. After subscribers return, the table is cleared in one manager
    ''' call.
    ''' </summary>
    Private Sub oprLogTableChange_TableChanged(sender As Object, e As SqlNotificationEventArgs, sqlCon As SqlConnection) Handles oprLogTableChange.TableChangeEvent
        Try
            Dim oprLogList As List(Of ClassOprLog) = oprLogManager.GetOprLogTmp(sqlCon)
            Dim i As Integer = 0
            If Not oprLogList Is Nothing Then
                If oprLogList.Count > 0 Then
                    RaiseEvent oprLogTableChanged(sender, e, oprLogList)
                    ' ClearOprlogTmp returns a Boolean, so i works as a flag rather than a row
                    ' count. Example: a successful clear logs "i:-1", a failed one logs "i:0", and
                    ' 0 is also logged when no rows were read.
                    i = If(oprLogManager.ClearOprlogTmp(sqlCon), -1, 0)
                End If

            End If
            If isWriteLog Then
                ' The log count is -1 when the read returned Nothing. Otherwise it is the number
                ' of records raised, which is independent of how many rows the clear removed.
                WriteEntry($"Delete oprLog i:{i},logCount:{If(oprLogList Is Nothing, -1, oprLogList.Count)}")
            End If


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "oprLogTableChange_TableChanged")
        End Try
    End Sub
End Class
