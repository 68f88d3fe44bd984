' Reads and writes BusRoadVehicle rows, each pairing a vehicle serial with a road serial, by
' building SQL text with String.Format and passing it to shared helpers. Write methods return the
' helper's result, or -1 after logging a caught exception, so callers see failure as a value
' rather than an exception. Read methods fill ClassBusRoadVehicle objects through the generic
' reader helpers, except GetVehicleListByRoadSn, which joins to Vehicle and builds
' ClassVehicleInfo objects instead.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary
Public Class ClassBusRoadVehicleManager
    Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle)

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassBusRoadVehicle) Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetListFromReader
        Return GetListFromDataReader(Of ClassBusRoadVehicle)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassFromReader
        Return GetClassFromDataReader(Of ClassBusRoadVehicle)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' This overload reads from a reader the caller already holds and always passes the same fixed
    ''' tag.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassFromReader
        Return GetClassFromDataReader(Of ClassBusRoadVehicle)(r, "ClassBusRoadVehicleManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' The values of t.createDate and t.sn are not used: sn is not in the column list, and the row
    ''' is stamped with the current local time, so vehicleSn 12 and roadSn 3 give VALUES
    ''' (12,3,'&lt;now&gt;').
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassBusRoadVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).Insert
        Try
            With t
                Const SqlText = "INSERT INTO BusRoadVehicle
                ( vehicleSn, roadSn, createDate)
VALUES   ({0},{1},'{2}')"
                ' Now is turned into text with the current culture's default date-time pattern
                ' before it is quoted into the SQL.
                Dim cmdText = String.Format(SqlText, .vehicleSn, .roadSn, Now)
                Return SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ Insert")
        End Try
        ' Reached only after an exception was caught and logged above.
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites both link columns of the row whose sn equals t.sn and resets createDate to the
    ''' current time, so the stored date reflects the last update rather than the insert.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassBusRoadVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).Update
        Try
            With t
                Const SqlText = "UPDATE  BusRoadVehicle
SET        vehicleSn ={0}, roadSn ={1}, createDate ='{2}' where sn={3}"

                Dim cmdText = String.Format(SqlText, .vehicleSn, .roadSn, Now, .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassBusRoadVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).Delete
        Try
            With t
                Const SqlText = "delete from  BusRoadVehicle  where sn={0}"

                Dim cmdText = String.Format(SqlText, .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Does the same as Delete but takes the key directly, so sn 5 builds "where sn=5"; it logs
    ''' under the Delete tag.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).DeleteByFlag
        Try
            Const SqlText = "delete from  BusRoadVehicle  where sn={0}"
            Dim cmdText = String.Format(SqlText, sn)
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The arguments go to String.Format in swapped order to match the placeholders, so
    ''' DeleteBy(con, 7, 2) builds "where roadSn=2 and vehicleSn=7" and removes every link between
    ''' that vehicle and that road.
    ''' </summary>
    Public Function DeleteBy(sqlCon As IDbConnection, vehicleSn As Integer, roadSn As Integer) As Integer
        Try
            Const SqlText = "delete from  BusRoadVehicle  where roadSn={0} and vehicleSn={1}"
            Dim cmdText = String.Format(SqlText, roadSn, vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ DeleteBy")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the full Vehicle rows linked to one road; an empty list means no links were found,
    ''' while Nothing means an exception was logged.
    ''' </summary>
    Public Function GetVehicleListByRoadSn(sqlCon As IDbConnection, roadSn As Integer) As List(Of ClassVehicleInfo)
        Try
            Dim list As New List(Of ClassVehicleInfo)
            Const SqlText = "SELECT   vehicle.* 
FROM      busRoadVehicle INNER JOIN
                Vehicle ON busRoadVehicle.vehicleSn = Vehicle.VehicleSN
 where busRoadVehicle.roadSn={0}"
            Dim cmdText = String.Format(SqlText, roadSn)
            ' Using closes the reader even when reading a row throws, before control reaches the
            ' Catch.
            Using r = SqlGetReader(sqlCon, cmdText, "ClassBusRoadVehicleManager_ GetVehicleListByRoadSn")
                While r.Read
                    Dim v = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, False, False)
                    ' A row that comes back as Nothing from the vehicle reader is skipped, so the
                    ' list never holds Nothing entries.
                    If v IsNot Nothing Then list.Add(v)
                End While
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadVehicleManager_ GetVehicleListByRoadSn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' The flag argument is not used, and every row of the table is returned.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusRoadVehicle) Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetListByFlag
        Const SqlText = "select * from busRoadVehicle"
        Return GetListFromReader(sqlCon, SqlText, "ClassBusRoadVehicleManager_ GetListBy")
    End Function

    ''' <summary>
    ''' Serves as the interface's GetClassByFlag by treating the flag as a vehicle serial.
    ''' </summary>
    Public Function GetClassByVehiclesn(sqlCon As IDbConnection, vehiclesn As Integer) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassByFlag
        Const SqlText = "select * from busRoadVehicle WHERE vehicleSn={0}"
        Dim cmdText = String.Format(SqlText, vehiclesn)
        Return GetClassFromReader(sqlCon, cmdText, "ClassBusRoadVehicleManager_ GetClassByVehiclesn")
    End Function
End Class
