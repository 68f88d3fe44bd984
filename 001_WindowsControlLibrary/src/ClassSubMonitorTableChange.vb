' Watches the result of a SQL query through SqlDependency and raises TableChangeEvent whenever the
' server reports a change. Register stores the command text, connection and connection string,
' checks the client permission, then runs the command once with a new dependency wired to
' dep_OnChange. Each SqlDependency fires at most once, so dep_OnChange detaches from the spent
' one, raises the event and calls RegisterInterval to subscribe again with a fresh dependency. The
' connection doubles as the lock object. StopDependency and Dispose end the listener for the
' stored connection string and release the connection.
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassSubMonitorTableChange
    Implements IDisposable
    Public Property CmdTxt As String
    Public Property sqlCon As SqlConnection
    Public Event TableChangeEvent(sender As Object, e As SqlNotificationEventArgs, sqlCon As SqlConnection)

    Private _tableName As String
    ''' <summary>
    ''' Register stops when this returns False; any exception thrown by the unrestricted permission
    ''' demand counts as "no permission".
    ''' </summary>
    Private Function CanRequestNotifications() As Boolean
        Dim perm As New SqlClientPermission(System.Security.Permissions.PermissionState.Unrestricted)
        Try
            perm.Demand()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Called by SqlDependency on its own notification thread, and sender is the dependency that
    ''' fired.
    ''' </summary>
    Private Sub dep_OnChange(ByVal sender As Object, ByVal e As SqlNotificationEventArgs)
        Try

            Dim dep As SqlDependency = DirectCast(sender, SqlDependency)
            ' The spent dependency will not fire again, so its handler is removed and
            ' RegisterInterval builds a replacement.
            RemoveHandler dep.OnChange, New OnChangeEventHandler(AddressOf dep_OnChange)
            ' Register locks the same object, so subscribers and re-registration never run at the
            ' same time as an initial registration; subscribers also receive sqlCon while the lock
            ' is held.
            SyncLock sqlCon
                RaiseEvent TableChangeEvent(sender, e, sqlCon)
                ' Only real data changes resubscribe; a Subscribe notification, such as a query
                ' that cannot be watched, or an Error notification ends monitoring instead of
                ' re-registering in a loop.
                If e.Type = SqlNotificationType.Change AndAlso e.Info <> SqlNotificationInfo.Error Then RegisterInterval()
            End SyncLock
        Catch ex As Exception
            ' Exceptions from subscribers or from re-registration are logged here and do not leave
            ' the notification callback.
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "dep_OnChange")
        End Try
    End Sub

    ''' <summary>
    ''' Repeats Register's subscription without the permission check or its own lock, relying on
    ''' dep_OnChange holding the sqlCon lock; CmdTxt and sqlCon must already have been set by
    ''' Register.
    ''' </summary>
    Private Function RegisterInterval() As Boolean
        Try
            Using cmd As SqlCommand = New SqlCommand(CmdTxt, sqlCon)

                ' The dependency must be attached before the command executes, because execution
                ' is what creates the server-side subscription.
                Dim dep As SqlDependency = New SqlDependency(cmd)


                If (sqlCon.State <> ConnectionState.Open) Then
                    sqlCon.Open()
                End If
                RemoveHandler dep.OnChange, New OnChangeEventHandler(AddressOf dep_OnChange)
                AddHandler dep.OnChange, New OnChangeEventHandler(AddressOf dep_OnChange)
                ' Executing registers the notification, and the rows themselves are discarded.
                cmd.ExecuteNonQuery()

            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "RegisterInterval" & _tableName)
        End Try
        Return False
    End Function
    Public Property _DbStr() As String
        Get

            Return _dbStrValue
        End Get
        Set(value As String)

            _dbStrValue = Value
        End Set
    End Property
    Private _dbStrValue As String
    ''' <summary>
    ''' Returns False when permission is denied or any step throws, with the exception logged
    ''' against the table name.
    ''' </summary>
    Public Function Register(commandTxt As String, IDbConnection As SqlConnection, dbStr As String) As Boolean
        Try
            Me.CmdTxt = commandTxt
            sqlCon = IDbConnection
            Me._DbStr = dbStr
            If (Not CanRequestNotifications()) Then
                ClassMyLog.WriteEntry("SqlDependcy没有权限")
                Return False
            End If
            SyncLock sqlCon
                Using cmd As SqlCommand = New SqlCommand(CmdTxt, sqlCon)
                    cmd.Notification = Nothing
                    Dim dep As SqlDependency = New SqlDependency(cmd)

                    If (sqlCon.State <> ConnectionState.Open) Then
                        sqlCon.Open()
                    End If

                    RemoveHandler dep.OnChange, New OnChangeEventHandler(AddressOf dep_OnChange)
                    AddHandler dep.OnChange, New OnChangeEventHandler(AddressOf dep_OnChange)
                    cmd.ExecuteNonQuery()

                End Using
            End SyncLock
            Return True
        Catch ex As Exception

            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Register" & _tableName)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' The table name is used only to label log entries.
    ''' </summary>
    Public Sub New(tableName As String)

        Me._tableName = tableName

    End Sub
    ''' <summary>
    ''' Stop is skipped when no connection string was stored; the connection is closed but not
    ''' disposed, so a later Register can reopen it.
    ''' </summary>
    Public Sub StopDependency()
        If Not String.IsNullOrEmpty(_DbStr) Then SqlDependency.Stop(_DbStr)
        If Me.sqlCon IsNot Nothing Then
            Me.sqlCon.Close()
        End If
    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue guards against repeated calls, and is set even when disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.StopDependency()
                If Me.sqlCon IsNot Nothing Then Me.sqlCon.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中
        Me.Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
