' Turns change notifications on two staging tables into typed .NET events that callers subscribe
' to. The constructor starts SqlDependency for the connection string and hands one SELECT per
' table to its own sub-monitor. Each TableChangeEvent handler receives a SqlConnection from its
' sub-monitor, loads the staged rows through a manager, and raises one event per row. It then logs
' each row and deletes exactly the rows it read. Dispose calls SqlDependency.Stop with the
' connection string kept in DbStr.
Imports System.Data.SqlClient
Imports CommonDll
Imports CommonDll.ClassMyLog
''' <summary>
''' Watches the programModelTmp and programVehicleTmp staging tables and turns each staged row into
''' an add, update or delete event, then deletes the rows it read.
''' </summary>
Public Class ClassMonitorTableProgramChange
    Implements IDisposable

    Private disposedValue As Boolean ' 要检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls no-ops, so SqlDependency.Stop runs at most once
        ' per instance.
        If Not Me.disposedValue Then
            If disposing Then
                ' Stop receives whatever DbStr holds now, so it matches the earlier Start only if
                ' DbStr has not been reassigned since the constructor.
                SqlDependency.Stop(dbStrValue)
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose( disposing As Boolean)中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private dbStrValue As String
    ''' <summary>
    ''' Holds the connection string that both the constructor's Start and Dispose's Stop use.
    ''' </summary>
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to each sub-monitor's TableChangeEvent; the
    ''' string passed in is that sub-monitor's name.
    ''' </summary>
    Private WithEvents programVehicleTableChange As New ClassSubMonitorTableChange("programVehicleTableChange")
    Private WithEvents programModelTableChange As New ClassSubMonitorTableChange("programModelTableChange")
    Private isWriteLog As Boolean
    ''' <summary>
    ''' Sets the fields, starts the dependency, then registers the model query before the vehicle
    ''' query. Any exception is logged as Critical and swallowed, so the object can be created with
    ''' one or both queries left unregistered.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As IDbConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog

            ' Start must run before any dependency is registered for this connection string.
            SqlDependency.Start(Me.DbStr)

            Dim monitorTableText As String = ""
            ' Query notifications require explicit column lists and two-part table names such as
            ' dbo.programModelTmp; a SELECT * or a one-part name would make the subscription
            ' invalid.
            monitorTableText = "SELECT centersn, sn, createDate, beginDate, endDate, beginTime, endTime, displayContent, stayTime, displayType, msgName, msgType, Priority, memo, oprState FROM dbo.programModelTmp"
            programModelTableChange.Register(monitorTableText, IDbConnection, dbStr)

            monitorTableText = "SELECT vehicleSn, programID, terminalID, sn, oprState FROM dbo.programVehicleTmp"
            programVehicleTableChange.Register(monitorTableText, IDbConnection, dbStr)


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassMonitorTableProgramChange_New")
        End Try
    End Sub

    ''' <summary>
    ''' Each event carries the notification arguments unchanged plus one staged row, so subscribers
    ''' see one call per row, not one per notification.
    ''' </summary>
    Event programVehicleTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)
    Event programVehicleTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)
    Event programVehicleTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programVehicle As ClassProgramVehicle)

    Event programModelTableAddEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)
    Event programModelTableUpdateEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)
    Event programModelTableDeleteEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal programModel As ClassProgramModel)


    Private programModelManager As New ClassProgramModelManager
    Private programVehicleManager As New ClassProgramVehicleManager

    ''' <summary>
    ''' Raises each row's event, logs it, and deletes it, all on the sqlCon supplied by the
    ''' sub-monitor; an empty or Nothing list deletes nothing.
    ''' </summary>
    Private Sub programModelTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles programModelTableChange.TableChangeEvent
        Try
            Dim croList As List(Of ClassProgramModel) = programModelManager.GetListFromTmp(sqlCon)
            Dim deleteNumber As Integer = 0

            If croList IsNot Nothing AndAlso croList.Count > 0 Then
                For Each programModel As ClassProgramModel In croList
                    ' A row with any other oprState raises no event but is still logged and
                    ' deleted below.
                    Select Case programModel.oprState
                        Case EnumDatabaseOprState.更新
                            RaiseEvent programModelTableUpdateEvent(sender, e, programModel)
                        Case EnumDatabaseOprState.删除
                            RaiseEvent programModelTableDeleteEvent(sender, e, programModel)
                        Case EnumDatabaseOprState.添加
                            RaiseEvent programModelTableAddEvent(sender, e, programModel)
                    End Select

                    ' Runs for every row whatever isWriteLog says; Enum.GetName yields Nothing for
                    ' an oprState outside the enum, so the state part of the line is then empty.
                    WriteEntry(String.Format("sn:{0},state:{1},msgName:{2},cro:{3}", programModel.sn, [Enum].GetName(GetType(EnumDatabaseOprState), programModel.oprState), programModel.msgName, ConvertClassToString(Of ClassProgramModel)(programModel)))
                Next
                ' Deletes only after every row has raised its event; if a handler throws, the
                ' catch skips this and the rows stay staged for the next notification. Only the
                ' rows read are deleted, so a row staged meanwhile stays for the next one too.
                For Each programModel As ClassProgramModel In croList
                    ' The delete matches on sn plus oprState, so a newer row with the same sn but
                    ' a different state is kept. With two identical staged rows, the first delete
                    ' removes both and the second adds 0 to deleteNumber.
                    Using cmd As New SqlCommand("delete from programModelTmp where sn=@sn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@sn", programModel.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(programModel.oprState))
                        deleteNumber += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If

            ' Only this summary depends on isWriteLog. For example, 3 rows read and 3 deleted
            ' gives TruncateTmp:3,croList.Count:3.
            If isWriteLog = True Then
                WriteEntry(String.Format("programModelTableChange_ TableChangeEvent TruncateTmp:{0},croList.Count:{1}", deleteNumber, If(croList Is Nothing, 0, croList.Count)))
            End If
        Catch ex As Exception
            ' Swallowing the exception keeps the notification thread alive; any rows left
            ' undeleted are read again on the next notification.
            WriteException(ex, TraceEventType.Critical, "programModelTableChange_ TableChangeEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Handles vehicle rows with the same event-then-delete sequence, using ClassProgramVehicle and
    ''' the vehicle events.
    ''' </summary>
    Private Sub programVehicleTableChange_TableChangeEvent(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles programVehicleTableChange.TableChangeEvent
        Try
            Dim croList As List(Of ClassProgramVehicle) = programVehicleManager.GetListFromTmp(sqlCon)
            Dim deleteNumber As Integer = 0

            ' Same rules as the model handler: events first, then delete the rows read, and other
            ' states are logged but raise nothing.
            If croList IsNot Nothing AndAlso croList.Count > 0 Then
                For Each programVehicle As ClassProgramVehicle In croList
                    Select Case programVehicle.oprState
                        Case EnumDatabaseOprState.更新
                            RaiseEvent programVehicleTableUpdateEvent(sender, e, programVehicle)
                        Case EnumDatabaseOprState.删除
                            RaiseEvent programVehicleTableDeleteEvent(sender, e, programVehicle)
                        Case EnumDatabaseOprState.添加
                            RaiseEvent programVehicleTableAddEvent(sender, e, programVehicle)
                    End Select

                    ' Unlike the model log line, this one starts with the whole serialized row,
                    ' followed by the state name.
                    WriteEntry(String.Format("{0},state:{1}", ConvertClassToString(Of ClassProgramVehicle)(programVehicle), [Enum].GetName(GetType(EnumDatabaseOprState), programVehicle.oprState)))
                Next
                For Each programVehicle As ClassProgramVehicle In croList
                    ' Uses the same sn plus oprState key as the model delete, here against
                    ' programVehicleTmp.
                    Using cmd As New SqlCommand("delete from programVehicleTmp where sn=@sn and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@sn", programVehicle.sn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(programVehicle.oprState))
                        deleteNumber += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If

            If isWriteLog = True Then
                ' Written only when isWriteLog is True; croList.Count is reported as 0 when the
                ' manager returned Nothing.
                WriteEntry(String.Format("programVehicleTableChange_ TableChangeEvent TruncateTmp:{0},croList.Count:{1}", deleteNumber, If(croList Is Nothing, 0, croList.Count)))
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "programVehicleTableChange_ TableChangeEvent")
        End Try
    End Sub

End Class
