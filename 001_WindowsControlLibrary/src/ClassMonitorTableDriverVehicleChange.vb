' Watches the DriverVehicleTmp staging table through a SQL Server query notification and drains it
' after each change. The constructor starts the notification listener for the connection string
' and registers the table query with a ClassSubMonitorTableChange. When that object raises
' TableChangeEvent, the handler reads the staged rows through ClassDriverManager and raises
' driverVehicleTableChanged with them. It then deletes those rows on the connection the event
' supplied. Dispose stops the listener for the same DbStr, so the property must keep the value it
' had at construction.
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassMonitorTableDriverVehicleChange
    Implements IDisposable
#Region "IDisposable Support"
    Private disposedValue As Boolean ' redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Stop mirrors the Start in the constructor and is keyed by DbStr. A repeated
                ' Dispose skips it because disposedValue is already True.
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
    ''' <summary>
    ''' WithEvents lets the Handles clause below subscribe to this object's TableChangeEvent.
    ''' </summary>
    Private WithEvents driverVehicleTableChange As New ClassSubMonitorTableChange("driverVehicleTableChange")
    Dim isWriteLog As Boolean
    ''' <summary>
    ''' Any exception from Start or Register is logged and swallowed, so construction succeeds even
    ''' when nothing is being monitored.
    ''' </summary>
    Public Sub New(ByVal IDbConnection As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Try
            Me.DbStr = dbStr
            Me.isWriteLog = isWriteLog

            ' Register only gets notifications while a listener runs for this connection string,
            ' so Start must come first.
            SqlDependency.Start(Me.DbStr)

            Dim tableSqlStr As String = ""

            tableSqlStr = "SELECT     DriverID, VehicleSN, oprState FROM dbo.DriverVehicleTmp"


            driverVehicleTableChange.Register(tableSqlStr, IDbConnection, dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMonitorTableChange_New")
        End Try
    End Sub

    Public Event driverVehicleTableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal driverVehicleList As List(Of ClassDriverVehicle))

    Dim driverManager As New ClassDriverManager()
    ''' <summary>
    ''' The deletes run on sqlCon as passed by the event, so that connection must be open when the
    ''' event fires.
    ''' </summary>
    Private Sub driverVehicleTableChange_TableChanged(ByVal sender As Object, ByVal e As SqlNotificationEventArgs, ByVal sqlCon As SqlConnection) Handles driverVehicleTableChange.TableChangeEvent
        Try
            Dim tmpDvList As List(Of ClassDriverVehicle) = driverManager.GetDriverVehicleListFromTmp(sqlCon)
            Dim Result As Integer = 0
            ' Listeners get the rows before the rows read are deleted. If a listener throws, the
            ' delete is skipped and the rows remain for the next notification; a row staged
            ' meanwhile is not among those deleted, so it remains too.
            If Not tmpDvList Is Nothing AndAlso tmpDvList.Count > 0 Then
                RaiseEvent driverVehicleTableChanged(sender, e, tmpDvList)
                For Each dv In tmpDvList
                    ' All three columns must match. A row whose oprState changed after the read
                    ' stays. If two identical rows were read, the first delete removes both and
                    ' the second adds 0 to Result.
                    Using cmd As New SqlCommand("delete from driverVehicleTmp where DriverID=@DriverID and VehicleSN=@VehicleSN and oprState=@oprState", sqlCon)
                        cmd.Parameters.AddWithValue("@DriverID", dv.DriverID)
                        cmd.Parameters.AddWithValue("@VehicleSN", dv.vehiclesn)
                        cmd.Parameters.AddWithValue("@oprState", CInt(dv.OprState))
                        Result += cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            ' Result is 0 whenever the list was Nothing or empty, and the logged count falls back
            ' to 0 for Nothing.
            If (isWriteLog) Then
                ClassMyLog.WriteEntry(String.Format("Delete driverVehicleTmp :{0},tmpDvList.Count:{1}", Result, If(tmpDvList Is Nothing, 0, tmpDvList.Count)))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "driverVehicleTableChange_TableChanged")
        End Try
    End Sub
End Class
