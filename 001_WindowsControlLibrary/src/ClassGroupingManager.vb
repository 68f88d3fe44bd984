' Keeps an in-memory map from vehicle serial number to a list of center serial numbers, loaded
' from the _grouping table and rebuilt every 24 hours by a timer. It also wraps select, insert,
' update and delete statements on that table. InitGroupingCenterListByVehicleSn saves the
' connection string, starts the timer and swaps in a freshly built map, which
' GetCenterListByVehiclesn then reads. Most operations come in pairs: the overload taking a
' connection string opens a connection and passes it to the overload taking an open IDbConnection,
' which builds SQL by concatenating integers. The insert, update and delete methods never touch
' the map, so their changes reach GetCenterListByVehiclesn only after the next init call or timer
' tick.
Imports System.Timers
Imports NetLibrary

Public Class ClassGroupingManager
    ''' <summary>
    ''' Keys are the vehicle serial number converted with CStr, and values are that vehicle's center
    ''' serial numbers in row order. InitGroupingCenterListByVehicleSn replaces the whole object
    ''' rather than editing it.
    ''' </summary>
    Dim groupingHash As New CommonDll.ClassHashtableHelper(Of List(Of Integer))    'key =vehiclesn, value=List(of centersn)
    ''' <summary>
    ''' WithEvents keeps the Handles clause on syncTimer_Elapsed attached to whatever timer object
    ''' is assigned here, including the one created inside InitGroupingCenterListByVehicleSn.
    ''' </summary>
    Private WithEvents syncTimer As New System.Timers.Timer
    ''' <summary>
    ''' Saved so the timer callback can reload from the same database that the last explicit init
    ''' call used.
    ''' </summary>
    Dim _dbStr As String = ""

    ''' <summary>
    ''' Can be called repeatedly, both by callers and by the timer. Each call reloads every row and
    ''' replaces the map only when the query succeeds.
    ''' </summary>
    Public Sub InitGroupingCenterListByVehicleSn(dbStr As String)
        _dbStr = dbStr
        ' The timer is created and started only while it is not running. Later calls therefore do
        ' not restart it, and the daily schedule keeps its original start time.
        If syncTimer.Enabled = False Then
            ' 86400000 ms is 24 × 60 × 60 × 1000, one day. A System.Timers.Timer repeats by
            ' default, so Elapsed fires once a day on a thread-pool thread.
            syncTimer = New System.Timers.Timer(86400000)
            syncTimer.Start()   'start 自动刷新
        End If
        ' Nothing here means the database read failed and was already logged. In that case the
        ' previous map stays in place untouched.
        Dim glist = GetAllGrouping(dbStr)
        If glist IsNot Nothing Then
            Dim newHash As New CommonDll.ClassHashtableHelper(Of List(Of Integer))
            ' Groups rows by vehicle. For example, rows (v=5,c=1,g=10), (v=5,c=2,g=11) and
            ' (v=7,c=1,g=10) give "5"→[1,2] and "7"→[1]. A center appears twice if one vehicle has
            ' two rows with the same center and different groups.
            Dim vsnList = (From gi In glist Select gi.VehicleSN).Distinct.ToList
            For Each item In vsnList
                Dim vgList = From gi In glist Where gi.VehicleSN = item
                Dim centerSnList = (From gi In vgList Select gi.CenterSN).ToList
                If centerSnList IsNot Nothing Then
                    newHash.Add(CStr(item), centerSnList, 0)
                End If
            Next
            ' The whole map is swapped in a single reference assignment, so readers never see a
            ' half-built map.
            groupingHash = newHash
            CommonDll.ClassMyLog.WriteEntry($"初始化成功，glist共{glist.Count}个")
        Else
            CommonDll.ClassMyLog.WriteEntry($"初始化成功，glist is nothing")
        End If
    End Sub

    ''' <summary>
    ''' Runs the same reload as an explicit init call. Failures are logged here so a bad tick does
    ''' not escape from the timer thread.
    ''' </summary>
    Private Sub syncTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles syncTimer.Elapsed
        Try
            InitGroupingCenterListByVehicleSn(_dbStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGroupingManager_ syncTimer")
        End Try
    End Sub

    ''' <summary>
    ''' The key goes through CStr to match the string keys stored during init. What comes back for
    ''' an unknown vehicle depends on ClassHashtableHelper.GetValue.
    ''' </summary>
    Public Function GetCenterListByVehiclesn(vehicleSn As Integer) As List(Of Integer)
        Return groupingHash.GetValue(CStr(vehicleSn))
    End Function

    ''' <summary>
    ''' Using disposes the connection even when returning from inside the block. A failure to open
    ''' is logged and gives Nothing.
    ''' </summary>
    Public Function GetAllGrouping(dbStr As String) As List(Of ClassGrouping)
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetAllGrouping(con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllGrouping")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads every row of the table. Rows that GetGroupingFromReader cannot convert are skipped,
    ''' and an empty table gives an empty list rather than Nothing.
    ''' </summary>
    Public Function GetAllGrouping(sqlConn As IDbConnection) As List(Of ClassGrouping)
        Try

            Dim sql = "select * from _grouping"
            Dim gList As New List(Of ClassGrouping)
            Using r = ModuleSql.SqlGetReader(sqlConn, sql, "")
                Do While r.Read
                    Dim g = GetGroupingFromReader(r)
                    If g IsNot Nothing Then gList.Add(g)
                Loop
            End Using
            Return gList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllGrouping")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Linear scan that matches on GroupID and VehicleSN only, ignoring CenterSN. It has no Try, so
    ''' a Nothing list throws to the caller.
    ''' </summary>
    Public Function IsGroupingListContainsGing(gList As List(Of ClassGrouping), g As ClassGrouping) As Boolean
        For Each item In gList
            If item.GroupID = g.GroupID And item.VehicleSN = g.VehicleSN Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Unlike the other list readers, this returns Nothing both when no rows match and when the
    ''' query fails, so callers cannot tell those cases apart.
    ''' </summary>
    Public Function GetGroupingListByCsn(centersn As Integer, sqlCon As IDbConnection) As List(Of ClassGrouping)
        Try
            Dim sql = "select * from _grouping where centersn=" & centersn
            Dim gList As New List(Of ClassGrouping)
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingListByCsn")
                Do While r.Read
                    Dim g = GetGroupingFromReader(r)
                    If g IsNot Nothing Then gList.Add(g)
                Loop
            End Using
            If gList.Count > 0 Then Return gList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingListByCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A negative groupid runs no statement and returns -1. Otherwise AutoReceive is always written
    ''' as 'true', and the result is whatever SqlExecuteNonQuery returns.
    ''' </summary>
    Public Function InsertGrouping(vsn As Integer, centerSn As Integer, groupid As Integer, sqlCon As IDbConnection) As Integer
        Try
            If groupid >= 0 Then
                Dim sql As String = "INSERT INTO _Grouping   (GroupID, VehicleSN, AutoReceive, CenterSN) VALUES (" & groupid & "," & vsn & ",'true', " & centerSn & ")"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertGrouping")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the IDbConnection overload. Open failures are
    ''' logged and give -1, the same as a negative groupid.
    ''' </summary>
    Public Function InsertGrouping(vsn As Integer, centerSn As Integer, groupid As Integer, dbStr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return InsertGrouping(vsn, centerSn, groupid, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertGrouping")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes the group only on rows matching the vehicle, the center and the old group oGid. A
    ''' negative nGid runs nothing and returns -1.
    ''' </summary>
    Public Function UpdateGrouping(vsn As Integer, centerSn As Integer, oGid As Integer, nGid As Integer, sqlCon As IDbConnection) As Integer
        Try
            If nGid >= 0 Then
                Dim sql As String = "UPDATE  _Grouping SET  GroupID = " & nGid & " WHERE VehicleSN = " & vsn & " AND CenterSN = " & centerSn & " and groupid=" & oGid
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateGrouping")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper. Open failures are logged and return -1.
    ''' </summary>
    Public Function UpdateGrouping(vsn As Integer, centerSn As Integer, oGid As Integer, nGid As Integer, dbStr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return UpdateGrouping(vsn, centerSn, oGid, nGid, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateGrouping")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper that returns Nothing on failure and an empty list when the vehicle
    ''' has no rows.
    ''' </summary>
    Public Function GetGroupingListByVehicleSN(vehiclesn As Integer, dbStr As String) As List(Of ClassGrouping)
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetGroupingListByVehicleSN(vehiclesn, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingListByVehicleSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads all rows for one vehicle, across every center and group, in the order the database
    ''' returns them.
    ''' </summary>
    Public Function GetGroupingListByVehicleSN(vehiclesn As Integer, sqlCon As IDbConnection) As List(Of ClassGrouping)
        Try
            Dim sql = "select  * from _grouping WHERE VehicleSN = " & vehiclesn
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingListByVehicleSN")
                Dim gList As New List(Of ClassGrouping)
                Do While r.Read
                    Dim g = GetGroupingFromReader(r)
                    If g IsNot Nothing Then gList.Add(g)
                Loop
                Return gList
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingListByVehicleSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the other delete wrappers, a failure here returns 0, not -1.
    ''' </summary>
    Public Function GroupingDeleteByVehicleSN(vehiclesn As Integer, dbStr As String, exceptCsnList As List(Of Integer)) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GroupingDeleteByVehicleSN(vehiclesn, con, exceptCsnList)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GroupingDeleteByVehicleSN")
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Deletes all rows of the vehicle except those for the listed centers. For example, vehicle 5
    ''' with [1,3] builds "delete from _grouping WHERE VehicleSN = 5 and centersn not in(1,3)". An
    ''' empty list deletes every row of the vehicle, and a Nothing list throws on Count, which is
    ''' logged and returns 0.
    ''' </summary>
    Public Function GroupingDeleteByVehicleSN(vehiclesn As Integer, sqlCon As IDbConnection, exceptCsnList As List(Of Integer)) As Integer
        Try
            Dim sql As String = "delete from _grouping WHERE VehicleSN = " & vehiclesn
            If exceptCsnList.Count > 0 Then
                Dim strCsnList = String.Join(",", exceptCsnList)
                sql += $" and centersn not in({strCsnList})"
            End If
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GroupingDeleteByVehicleSN")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Connection-string wrapper that returns Nothing on failure or when no row matches.
    ''' </summary>
    Public Function GetGroupingByVehicleSNGroupid(vehiclesn As Integer, groupid As Integer, dbStr As String) As ClassGrouping
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetGroupingByVehicleSNGroupid(vehiclesn, groupid, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNGroupid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The Return inside the loop yields only the first matching row, and Using still closes the
    ''' reader. No rows, or a row that cannot be converted, gives Nothing.
    ''' </summary>
    Public Function GetGroupingByVehicleSNGroupid(vehiclesn As Integer, groupid As Integer, sqlCon As IDbConnection) As ClassGrouping
        Try
            Dim sql = "select  * from _grouping WHERE VehicleSN = " & vehiclesn & " AND groupid = " & groupid
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingByVehicleSNGroupid")
                Do While r.Read
                    Return GetGroupingFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNGroupid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string wrapper that returns Nothing on failure or when no row matches.
    ''' </summary>
    Public Function GetGroupingByVehicleSNCenterSN(vehiclesn As Integer, centerSn As Integer, dbStr As String) As ClassGrouping
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetGroupingByVehicleSNCenterSN(vehiclesn, centerSn, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNCenterSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row for this vehicle and center pair. Any further rows with other groups
    ''' are ignored.
    ''' </summary>
    Public Function GetGroupingByVehicleSNCenterSN(vehiclesn As Integer, centerSn As Integer, sqlCon As IDbConnection) As ClassGrouping
        Try
            Dim sql = "select  * from _grouping WHERE VehicleSN = " & vehiclesn & " AND CenterSN = " & centerSn
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingByVehicleSNCenterSN")
                Do While r.Read
                    Return GetGroupingFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNCenterSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper. Failures are logged and return -1.
    ''' </summary>
    Public Function DeleteGroupingByVsnGid(vsn As Integer, gid As Integer, dbstr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbstr)
                con.Open()
                Return DeleteGroupingByVsnGid(vsn, gid, con)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGid")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes the vehicle from the group at every center at once.
    ''' </summary>
    Public Function DeleteGroupingByVsnGid(vsn As Integer, gid As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (VehicleSN = " & vsn & ") "
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The center comes before the group in the parameter list. Failures return -1.
    ''' </summary>
    Public Function DeleteGroupingByGidCsn(csn As Integer, gid As Integer, dbstr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbstr)
                con.Open()
                Return DeleteGroupingByGidCsn(csn, gid, con)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByGidCsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes every vehicle in the group at this one center.
    ''' </summary>
    Public Function DeleteGroupingByGidCsn(csn As Integer, gid As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByGidCsn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Connection-string wrapper. Failures return -1.
    ''' </summary>
    Public Function DeleteGroupingByCsn(csn As Integer, dbstr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbstr)
                con.Open()
                Return DeleteGroupingByCsn(csn, con)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByCsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes every row for the center, whatever the vehicle or group.
    ''' </summary>
    Public Function DeleteGroupingByCsn(csn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "DELETE FROM _Grouping WHERE (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByCsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper. Failures return -1.
    ''' </summary>
    Public Function DeleteGroupingByVsnCsn(vsn As Integer, csn As Integer, dbstr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbstr)
                con.Open()
                Return DeleteGroupingByVsnCsn(vsn, csn, con)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnCsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes every group row linking this vehicle and center.
    ''' </summary>
    Public Function DeleteGroupingByVsnCsn(vsn As Integer, csn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "DELETE FROM _Grouping WHERE  (VehicleSN = " & vsn & ") AND (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnCsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Despite the name, the parameter order is vsn, csn, gid, so callers must pass the center
    ''' before the group.
    ''' </summary>
    Public Function DeleteGroupingByVsnGidCsn(vsn As Integer, csn As Integer, gid As Integer, dbstr As String) As Integer
        Try
            Using con = ModuleSql.GetIDbConntion(dbstr)
                con.Open()
                Return DeleteGroupingByVsnGidCsn(vsn, csn, gid, con)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGidCsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' All three conditions must match, so this deletes at most the rows for one exact vehicle,
    ''' center and group triple.
    ''' </summary>
    Public Function DeleteGroupingByVsnGidCsn(vsn As Integer, csn As Integer, gid As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (VehicleSN = " & vsn & ") AND (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGidCsn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Connection-string wrapper that returns Nothing on failure.
    ''' </summary>
    Public Function GetGroupingByGroupID(groupID As Integer, dbStr As String) As List(Of ClassGrouping)
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetGroupingByGroupID(groupID, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every row of the group across all centers and vehicles. The list is empty when the
    ''' group has no rows.
    ''' </summary>
    Public Function GetGroupingByGroupID(groupID As Integer, sqlCon As IDbConnection) As List(Of ClassGrouping)
        Try
            Dim sql = "select  * from _grouping WHERE groupID = " & groupID
            Dim glist As New List(Of ClassGrouping)
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingByGroupID")
                Do While r.Read
                    Dim g = GetGroupingFromReader(r)
                    If g IsNot Nothing Then glist.Add(g)
                Loop
                Return glist
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper that returns Nothing on failure.
    ''' </summary>
    Public Function GetGroupingByGroupIDCenterSN(groupID As Integer, centerSn As Integer, dbStr As String) As List(Of ClassGrouping)
        Try
            Using con = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                Return GetGroupingByGroupIDCenterSN(groupID, centerSn, con)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupIDCenterSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters on group and center together. The list is empty when nothing matches.
    ''' </summary>
    Public Function GetGroupingByGroupIDCenterSN(groupID As Integer, centerSn As Integer, sqlCon As IDbConnection) As List(Of ClassGrouping)
        Try
            Dim sql = "select  * from _grouping WHERE groupID = " & groupID & " AND CenterSN = " & centerSn
            Dim glist As New List(Of ClassGrouping)
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "GetGroupingByGroupidCenterSN")
                Do While r.Read
                    Dim g = GetGroupingFromReader(r)
                    If g IsNot Nothing Then glist.Add(g)
                Loop
                Return glist
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupIDCenterSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps one row by column name. A DBNull or non-numeric value makes CBool or CInt throw, which
    ''' is logged and gives Nothing, and every list reader in this class skips Nothing rows.
    ''' </summary>
    Public Function GetGroupingFromReader(r As IDataReader) As ClassGrouping
        Try

            Return New ClassGrouping With {
                .AutoReceive = CBool(r("AutoReceive")),
                .CenterSN = CInt(r("CenterSN")),
                .GroupID = CInt(r("GroupID")),
                .VehicleSN = CInt(r("VehicleSN"))
            }
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupingFromReader")
        End Try
        Return Nothing
    End Function
End Class
