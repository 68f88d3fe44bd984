' Watches the MailSetting table through a SQL Server query notification and republishes the
' settings on each change. The constructor starts the listener for the connection string and
' registers the column query with a ClassSubMonitorTableChange. On its TableChangeEvent, the
' handler reloads the settings through ClassMailSettingManager, using the connection from the
' event, and raises mailSettingsTableChanged with them. Nothing is deleted or altered here.
' Dispose stops the listener for the same DbStr.
Imports System.Data.SqlClient
Imports CommonDll
Public Class ClassMonitorTableMailChange
    Implements IDisposable
#Region "IDisposable Support"
    Private disposedValue As Boolean ' redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Stop is keyed by DbStr, so the property must still hold the connection string
                ' used at Start.
                System.Data.SqlClient.SqlDependency.Stop(DbStr)
            End If
        End If
        Me.disposedValue = True
    End Sub
#Region "IDisposable"
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    Private dbStrValue As String
    Public Property DbStr() As String
        Get
            Return dbStrValue
        End Get
        Set(ByVal value As String)
            dbStrValue = value
        End Set
    End Property
    Private WithEvents mailSettingsTableChange As New ClassSubMonitorTableChange("mailSettingsTableChange")
    Dim isWriteLog As Boolean
    ''' <summary>
    ''' Exceptions from Start or Register are logged and swallowed, so the object may exist without
    ''' any active monitoring.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog

            ' Register only gets notifications while a listener runs for this connection string,
            ' so Start must come first.
            SqlDependency.Start(Me.DbStr)

            Dim tableSqlStr As String = ""

            ' A change to any of these columns in any row triggers a notification.
            tableSqlStr = "SELECT sn, sendTimer1, sendTimer2, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, createDate " & _
                                "FROM  dbo.MailSetting"

            mailSettingsTableChange.Register(tableSqlStr, IDbConnection, dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub

    Public Event mailSettingsTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal mailSettingsList As List(Of ClassMailSetting))

    Dim mailSettingsManager As New ClassMailSettingManager()
    Private Sub mailSettingsTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles mailSettingsTableChange.TableChangeEvent
        Try
            ' Subscribers get the whole list as reloaded, not only changed rows, and it is passed
            ' on unchecked even if empty or Nothing. A subscriber's exception is caught and logged
            ' below.
            RaiseEvent mailSettingsTableChanged(sender, e, mailSettingsManager.GetMailSettings(sqlCon))

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "mailSettingsTableChange_TableChanged")
        End Try
    End Sub
End Class
