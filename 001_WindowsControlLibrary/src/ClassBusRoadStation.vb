Imports NetLibrary
Imports CommonDll

''' <summary>
''' Link rows between a route (roadSn) and a station (stationSn). Writes return SqlExecuteNonQuery's
''' result, or -1 after logging an exception.
''' </summary>
Public Class ClassBusRoadStationManager
    Implements InterfaceSqlCommonNew(Of ClassBusRoadStation)
    ''' <summary>
    ''' Hands the query to ModuleSql's generic list reader, which yields ClassBusRoadStation
    ''' objects; tag is passed through unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassBusRoadStation)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusRoadStation)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Unlike the overload above, this one reads from an already open reader and always passes a
    ''' fixed tag, not one chosen by the caller.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusRoadStation)(r, "ClassBusRoadStationManager_ GetClassFromReader")
    End Function
    Public Function Insert(sqlCon As IDbConnection, t As ClassBusRoadStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).Insert
        Try
            With t
                ' createDate always takes Now. Nothing here stops a second row for the same road
                ' and station pair.
                Dim cmdTxt As String = String.Format("INSERT INTO busRoadStation
                ( stationSn, roadSn, createDate,stationNo)
VALUES   ({0},{1},'{2}',{3})", .stationSn, .roadSn, Now, .stationNo)
                ' The INSERT names no sn column, so t.sn is never read and the row's sn comes from
                ' the database. The date goes in quoted as Now's default string form. For example,
                ' stationSn=5, roadSn=2 and stationNo=3 give VALUES (5,2,'<Now>',3).
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ Insert")
        End Try
        ' Reached only when an exception was caught and logged, so callers can tell -1 apart from
        ' a count of affected rows.
        Return -1
    End Function
    Public Function Update(sqlCon As IDbConnection, t As ClassBusRoadStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).Update
        Try
            With t
                ' Every column is rewritten for the row whose sn matches, and createDate is reset
                ' to Now. The stored date then tracks the last update rather than the insert, and
                ' t.createDate is ignored.
                Dim cmdTxt As String = String.Format("UPDATE  busRoadStation
SET        stationSn ={0}, roadSn ={1}, createDate ='{2}',stationNo={3} where sn={4}", .stationSn, .roadSn, Now, .stationNo, .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassBusRoadStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).Delete
        Try
            With t
                ' Only t.sn is read, so a ClassBusRoadStation with just sn set is enough to delete
                ' a row.
                Dim cmdTxt As String = String.Format("delete from  busRoadStation  where sn={0}", .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The parameters come as (stationSn, roadSn) while the SQL lists roadSn first. Every link row
    ''' for the pair is removed, duplicates included.
    ''' </summary>
    Public Function DeleteBy(sqlCon As IDbConnection, stationSn As Integer, roadSn As Integer) As Integer
        Try
            ' For example, DeleteBy(con, 7, 3) builds "where roadSn=3 and stationSn=7", because
            ' the arguments swap places in the format call.
            Dim cmdTxt As String = String.Format("delete from  busRoadStation  where roadSn={0} and stationSn={1}", roadSn, stationSn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ DeleteBy")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same parameter order as DeleteBy; Nothing after a logged error.
    ''' </summary>
    Public Function GetClassBy(sqlCon As IDbConnection, stationSn As Integer, roadSn As Integer) As ClassBusRoadStation
        Try
            ' Because Insert allows duplicates, several rows may match. The one object returned is
            ' whatever GetClassFromReader produces from that result set.
            Dim cmdTxt As String = String.Format("select * from  busRoadStation  where roadSn={0} and stationSn={1}", roadSn, stationSn)
            Return GetClassFromReader(sqlCon, cmdTxt, "ClassBusRoadStationManager_ GetClassBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ GetClassBy")
        End Try
        Return Nothing
    End Function
    Public Function GetClassById(sqlCon As IDbConnection, sn As Integer) As ClassBusRoadStation
        Try
            ' The lookup is by sn, the key that Update and Delete also match on.
            Dim cmdTxt As String = String.Format("select * from  busRoadStation  where  sn={0}", sn)
            Return GetClassFromReader(sqlCon, cmdTxt, "ClassBusRoadStationManager_ GetClassById")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusRoadStationManager_ GetClassById")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The interface's GetClassByFlag is a lookup by link sn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassByFlag
        ' Private, so this lookup is reached only through the interface. Callers holding the class
        ' itself use GetClassById.
        Return GetClassById(sqlCon, sn)
    End Function
End Class
''' <summary>
''' A plain data holder whose property names match the busRoadStation columns the manager's SQL
''' uses. The manager reads these properties to build its statements.
''' </summary>
Public Class ClassBusRoadStation
    Public Sub New()

    End Sub
    Public Property stationNo As Integer
    ''' <summary>
    ''' The row key. Update, Delete and GetClassById match on it, but Insert never writes it.
    ''' </summary>
    Public Property sn As Integer
    Public Property stationSn As Integer
    Public Property roadSn As Integer
    ''' <summary>
    ''' Insert and Update never read this property; both store Now instead. So it only carries the
    ''' value read back from a row.
    ''' </summary>
    Public Property createDate As Date
End Class
