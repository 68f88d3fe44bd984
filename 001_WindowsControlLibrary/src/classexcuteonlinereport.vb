' Runs two database stored procedures on a timer. The constructor saves the connection string and
' creates a ClassExcuteOnTime with the interval and tag. Each TimeArrial event then opens one
' connection and runs GetOnlineReport and then GetOfflineReport.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports NetLibrary
Imports CommonDll
Public Class ClassExcuteOnlineReport
    WithEvents excuteOnTime As ClassExcuteOnTime
    Dim dbaseStr As String

    Public Sub New(ByVal excuteTime As Integer, ByVal tag As Object, ByVal dbStr As String)
        dbaseStr = dbStr
        excuteOnTime = New ClassExcuteOnTime(excuteTime, tag)
    End Sub

    ''' <summary>
    ''' Each tick opens a new connection, which is disposed when the block ends. GetOfflineReport
    ''' runs only if GetOnlineReport did not throw.
    ''' </summary>
    Private Sub excuteOnTime_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles excuteOnTime.TimeArrial
        Try
            Using conn As IDbConnection = GetIDbConntion(dbaseStr)
                conn.Open()
                Using comm As IDbCommand = conn.CreateCommand()
                    comm.Connection = conn
                    comm.CommandType = CommandType.StoredProcedure
                    comm.CommandText = "GetOnlineReport"
                    comm.ExecuteNonQuery()
                End Using
                Using comm As IDbCommand = conn.CreateCommand()
                    comm.Connection = conn
                    comm.CommandType = CommandType.StoredProcedure
                    comm.CommandText = "GetOfflineReport"
                    comm.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, whether it comes from connecting or from either procedure, is logged as
            ' critical and swallowed. The timer keeps firing after a failure.
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ExcuteOnlineReport")

        End Try

    End Sub

End Class
