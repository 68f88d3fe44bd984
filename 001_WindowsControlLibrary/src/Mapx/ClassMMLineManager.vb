Imports System.Data.SqlClient

Namespace Mapx
''' <summary>
''' Data access for map points (points), routes (road), zones (Zone), generic map objects
''' (infoPoints), the per-vehicle alert settings on them (pointsAlertSet, roadAlertSet,
''' zoneAlertSet), and the Tmp staging tables of each. Most operations come in pairs. One overload
''' takes a connection string and opens its own connection. The other takes an open SqlConnection
''' that the caller owns and that is never closed here. Exceptions are logged through
''' My.Application.Log and turned into -1, -2 or Nothing, so none reach the caller.
''' </summary>
Public Class ClassMMLineManager
#Region "删除表xxxTmp里面的行"

    ''' <summary>
    ''' Returns the zero-based index of the first entry with this PtSn. Returns -1 when none matches
    ''' or the list is empty. A Nothing list makes For Each throw.
    ''' </summary>
    Public Function IsMaplistContainsPtsn(ByVal mapList As List(Of ClassZoneAlertSet), ByVal ptsn As Integer) As Integer
        ' For Each gives no index, so i is kept in step by hand. It is bumped only after an entry
        ' fails to match, so on a match it equals that entry's position. PtSn values 4, 7, 7 with
        ' ptsn 7 give 1.
        Dim i As Integer = 0
        For Each m As ClassZoneAlertSet In mapList
            ' The first match wins. A list that holds the same PtSn twice always reports the
            ' earlier position, and later entries are never looked at.
            If m.PtSn = ptsn Then Return i
            i += 1
        Next
        ' Reached only after every entry was compared without a match. This includes an empty
        ' list, where the loop body never runs.
        Return -1
    End Function

    ''' <summary>
    ''' 删除表pointsAlertSet警报中转表,准备替换
    ''' </summary>
    Function DeletePointAlertSetTmp(ByVal dbStr As String) As Integer
        ' Opens a connection, delegates to the SqlConnection overload, and disposes the connection
        ' when Using ends, after the return value is computed. A failure in Open lands in this
        ' catch and returns -1.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Passing the open SqlConnection picks the other overload, because the argument is
                ' typed SqlConnection rather than String. Every dbStr overload in this class
                ' delegates the same way.
                Return DeletePointAlertSetTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        ' Only the catch gets here, because the Using block either returns the inner result or
        ' throws.
        Return -1
    End Function
    ''' <summary>
    ''' 删除表pointsAlertSet警报中转表,准备替换
    ''' </summary>
    Function DeletePointAlertSetTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            ' Empties the whole staging table for every centre, not just one.
            Dim cmdtxt As String = "truncate table pointsAlertSetTmp"
            ' The statement is fixed text, so no argument reaches the SQL. The helper's result
            ' goes back unchanged, and -1 comes only from the catch below.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdtxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除表roadAlertSetTmp 警报中转表,准备替换
    ''' </summary>
    Function DeleteRoadAlertSetTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Same open, delegate and dispose shape as DeletePointAlertSetTmp. A -1 from this
                ' overload cannot be told apart from a -1 passed up by the inner one.
                Return DeleteRoadAlertSetTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除表roadAlertSetTmp 警报中转表,准备替换
    ''' </summary>
    Function DeleteRoadAlertSetTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            ' Empties the whole staging table for every centre.
            Dim cmdtxt As String = "truncate table roadAlertSetTmp"
            ' Only the road staging rows go. Point and zone staging alerts have their own truncate
            ' methods, so clearing all staged alerts takes three separate calls.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdtxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除表zoneAlertSetTmp 警报中转表,准备替换
    ''' </summary>
    Function DeleteZoneAlertSetTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' The inner overload sees the connection already open. Whatever it returns,
                ' including its own -1, is passed through before the connection is disposed.
                Return DeleteZoneAlertSetTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除表zoneAlertSetTmp 警报中转表,准备替换
    ''' </summary>
    Function DeleteZoneAlertSetTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            ' Empties the whole staging table for every centre.
            Dim cmdtxt As String = "truncate table zoneAlertSetTmp"
            ' Fixed text again. The helper's result is returned as is, and the catch below covers
            ' anything it throws.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdtxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除旧的某车中某点的警报(用于验证是否相同)
    ''' </summary>
    Function DeletePointAlertSetOldByVsnPtsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' vsn and ptsn are passed through without any check. A zero or negative serial
                ' reaches the WHERE clause and matches whatever rows carry that number.
                Return DeletePointAlertSetOldByVsnPtsn(sqlconn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某车中某点的警报(用于验证是否相同)
    ''' </summary>
    Function DeletePointAlertSetOldByVsnPtsn(ByVal myconn As SqlConnection, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            ' There is no csn filter; the alert is removed wherever this vehicle and point match.
            Dim cmdTxt As String = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn & " AND ptsn = " & ptsn
            ' Integers concatenate as plain digits. vsn 7 and ptsn 12 give a statement ending in
            ' WHERE vsn = 7 AND ptsn = 12, so only that vehicle's alert on that point is removed.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 删除旧的某车警报
    ''' </summary>
    Function DeletePointAlertSetOldByVsn(ByVal dbStr As String, ByVal vsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Opens a connection only for this one delete. A caller deleting for many vehicles
                ' can use the SqlConnection overload to reuse one open connection.
                Return DeletePointAlertSetOldByVsn(sqlconn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某车警报
    ''' </summary>
    Function DeletePointAlertSetOldByVsn(ByVal myconn As SqlConnection, ByVal vsn As Integer) As Integer
        Try
            ' Removes every point alert of this vehicle, in every centre.
            Dim cmdTxt As String = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除旧的某线路警报
    ''' </summary>
    Function DeleteRoadAlertSetOldByVsnPtsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Same pass-through of both serials. The inner overload matches ptsn against the
                ' road serial column.
                Return DeleteRoadAlertSetOldByVsnPtsn(sqlconn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某线路警报
    ''' </summary>
    Function DeleteRoadAlertSetOldByVsnPtsn(ByVal myconn As SqlConnection, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            ' ptsn is matched against roadsn.
            Dim cmdTxt As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn & " AND roadsn = " & ptsn
            ' vsn 7 and ptsn 3 give a statement ending in WHERE vsn = 7 AND roadsn = 3. Only that
            ' one road's alert for that vehicle goes, and other roads and vehicles keep theirs.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除旧的某路线警报
    ''' </summary>
    Function DeleteRoadAlertSetOldByVsn(ByVal dbStr As String, ByVal vsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' The connection exists only for this call. Its result, or -1 from the catch, is
                ' what the caller gets.
                Return DeleteRoadAlertSetOldByVsn(sqlconn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某路线警报
    ''' </summary>
    Function DeleteRoadAlertSetOldByVsn(ByVal myconn As SqlConnection, ByVal vsn As Integer) As Integer
        Try
            ' Removes every road alert of this vehicle, in every centre.
            Dim cmdTxt As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某某区域警报中的某区域
    ''' </summary>
    Function DeleteZoneAlertSetOldByVsnPtsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Both serials are passed through unchecked to the zone delete below.
                Return DeleteZoneAlertSetOldByVsnPtsn(sqlconn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某某区域警报中的某区域
    ''' </summary>
    Function DeleteZoneAlertSetOldByVsnPtsn(ByVal myconn As SqlConnection, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            ' ptsn is matched against zonesn.
            Dim cmdTxt As String = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn & " AND zonesn = " & ptsn
            ' vsn 7 and ptsn 5 give a statement ending in WHERE vsn = 7 AND zonesn = 5. The same
            ' parameter name as in the point delete here selects a zone.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某某区域警报
    ''' </summary>
    Function DeleteZoneAlertSetOldByVsn(ByVal dbStr As String, ByVal vsn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Delegates to the vehicle-wide zone delete. A -1 can come from a failed Open here
                ' or from the inner catch.
                Return DeleteZoneAlertSetOldByVsn(sqlconn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除旧的某某区域警报
    ''' </summary>
    Function DeleteZoneAlertSetOldByVsn(ByVal myconn As SqlConnection, ByVal vsn As Integer) As Integer
        Try
            ' Removes every zone alert of this vehicle, in every centre.
            Dim cmdTxt As String = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function

#End Region
#Region "zone警报设置OldByCsn"
    ''' <summary>
    ''' A single insert on a connection of its own. The SqlConnection overload lets a caller insert
    ''' many alerts on one open connection.
    ''' </summary>
    Function InsertZoneAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return InsertZoneAlertSetOld(sqlconn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Booleans concatenated into the text become 'True' or 'False', which SQL Server converts to
    ''' bit 1 or 0. PtSn is stored as zonesn.
    ''' </summary>
    Function InsertZoneAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' The column list and the VALUES list must stay in the same order. The order is
            ' alertTime, zonesn (from PtSn), vsn, overspeed, zonein, zoneout, zonetimeoutalert,
            ' zonesort, shiguqu, staytime, isBusStation, alertToPhone. Only the two free-text
            ' fields go through SqlText, and the numeric fields are concatenated bare. alertSn is
            ' not in the list, so this insert leaves it to the table.
            Dim cmdTxt As String = "INSERT INTO zoneAlertSet " & _
                " (alertTime, zonesn, vsn , overspeed,zonein,zoneout,zonetimeoutalert,zonesort,shiguqu,staytime,isBusStation,alertToPhone)" & _
                " VALUES  ('" & SqlText(m.AlertTimeStr) & "'," & m.PtSn & "," & m.Vsn & "," & m.OverSpeed & _
                ",'" & m.ZoneIn & "','" & m.ZoneOut & "'," & m.ZoneTimeOutAlert & _
                ",'" & m.IsZoneSort & "','" & m.IsShiGUQU & "'," & m.ZoneStayTime & _
                ",'" & m.IsBusStation & "','" & SqlText(m.AlertToPhone) & "')"
            ' The helper's result goes straight back. -1 comes only from the catch below, which
            ' also covers a Nothing m that fails on its first property read.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection for one update and passes back the inner overload's result.
    ''' </summary>
    Function UpdateZoneAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateZoneAlertSetOld(sqlconn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is chosen by alertSn and vsn together, so a vehicle that does not match updates
    ''' nothing. The zone serial is never changed by an update.
    ''' </summary>
    Function UpdateZoneAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' The SET list mirrors the insert's columns except zonesn and vsn. zonesn is never
            ' written, and vsn appears only in the WHERE clause. AlertSN 40 with Vsn 7 gives a
            ' tail of WHERE alertSn = 40 and vsn=7.
            Dim cmdTxt As String = "UPDATE zoneAlertSet SET " & _
                " alertTime = '" & SqlText(m.AlertTimeStr) & "', overspeed=" & m.OverSpeed & _
                ",zonein='" & m.ZoneIn & "',zoneout='" & m.ZoneOut & "',zonetimeoutalert=" & m.ZoneTimeOutAlert & _
                ", zonesort='" & m.IsZoneSort & "' ,shiguqu='" & m.IsShiGUQU & "',staytime=" & m.ZoneStayTime & _
                ",isBusStation='" & m.IsBusStation & "',alertToPhone='" & SqlText(m.AlertToPhone) & "' WHERE alertSn = " & m.AlertSN & " and vsn=" & m.Vsn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Expects zoneName and ZoneSn from a join with Zone. A DBNull in zoneName or alertTime makes
    ''' Trim throw, because DBNull does not convert to String. The catch then returns Nothing and
    ''' the list readers drop the row. Only staytime and IsBusStation go through the DbNull helpers.
    ''' </summary>
    Function GetZoneMoveAlertPropertyFromReaderOld(ByVal r As SqlDataReader) As ClassZoneAlertSet
        Try
            ' A new object is built for every row, so the entries of a returned list never share
            ' state.
            Dim m As New ClassZoneAlertSet
            With m
                ' r.Item returns Object, and each assignment converts it at run time. A DBNull in
                ' any column read directly, such as Vsn, overSpeed or zonein, throws here as well,
                ' and the row is dropped.
                .Vsn = r.Item("Vsn")
                ' Type is set by the mapper, not read from the row. Every object built here
                ' reports Region, whatever query supplied the reader.
                .Type = EnumMapxObjectType.Region
                .Name = Trim(r.Item("zoneName"))
                .AlertTimeStr = Trim(r.Item("alertTime"))
                .OverSpeed = r.Item("overSpeed")
                .ZoneIn = r.Item("zonein")
                .ZoneOut = r.Item("zoneout")
                .ZoneTimeOutAlert = r.Item("zonetimeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .IsZoneSort = r.Item("zonesort")
                .IsShiGUQU = r.Item("shiguqu")
                .IsBusStation = isBooleanDbNull(r, "IsBusStation")
                .AlertToPhone = r.Item("alertToPhone")
                ' For zone alerts PtSn holds the zone serial; the insert writes it back to zonesn.
                .PtSn = r.Item("ZoneSn")
                ' AlertSN is the value UpdateZoneAlertSetOld puts in its WHERE clause. An object
                ' read here can therefore be edited and written back by its serial.
                .AlertSN = r.Item("alertSn")
            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A Nothing result means a failure here or below. A centre with no zone alerts gets an empty
    ''' list from the inner overload instead.
    ''' </summary>
    Function GetZoneAlertSetListByCentersnOld(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetZoneAlertSetListByCentersnOld(sqlconn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")

        End Try
        Return Nothing
    End Function
    Function GetZoneAlertSetListByCentersnOld(ByVal myConn As SqlConnection, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' csn filters on the zone's centre; alert rows are tied to a centre only through the
            ' join.
            Dim cmdtxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
                " FROM  Zone INNER JOIN  " & _
                " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn WHERE  Zone.csn =" & csn
            ' The select yields ZoneSn twice, once through ZoneAlertSet.* and once as Zone.ZoneSN.
            ' The join makes both equal, so whichever one r.Item finds gives the same PtSn.
            Return GetZoneAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection wrapper. A Nothing from here may mean Open failed or the inner query failed.
    ''' </summary>
    Function GetZoneAlertSetListByVsnOld(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetZoneAlertSetListByVsnOld(sqlconn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")

        End Try
        Return Nothing
    End Function
    Function GetZoneAlertSetListByVsnOld(ByVal myConn As SqlConnection, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Returns the vehicle's zone alerts in every centre.
            Dim cmdtxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
                " FROM  Zone INNER JOIN  " & _
                " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn WHERE  " & _
                " ZoneAlertSet.vsn=" & vsn
            ' The list can mix zones of several centres. The objects do not record the centre,
            ' because the zone mapper never reads Zone.csn.
            Return GetZoneAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the two-filter query and passes back its list or Nothing.
    ''' </summary>
    Function GetZoneAlertSetListByCentersnVsnOld(ByVal dbStr As String, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetZoneAlertSetListByCentersnVsnOld(sqlconn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")

        End Try
        Return Nothing
    End Function
    Function GetZoneAlertSetListByCentersnVsnOld(ByVal myConn As SqlConnection, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdtxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
                " FROM  Zone INNER JOIN  " & _
                " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn WHERE  Zone.csn =" & csn & _
                " and ZoneAlertSet.vsn=" & vsn
            ' Both filters apply together. csn 3 and vsn 7 return vehicle 7's alerts on zones of
            ' centre 3 only, the overlap of the two single-filter queries above.
            Return GetZoneAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Shared reader loop for zone alert lists. Returns Nothing when the reader could not be opened
    ''' or on an exception, and an empty list when no row matched. A row the mapper fails on is
    ''' dropped without notice.
    ''' </summary>
    Function GetZoneAlertSetListBasic(ByVal myConn As SqlConnection, ByVal cmdTxt As String, ByVal isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            ' The reader is disposed when Using ends, including on an early Return. Without MARS a
            ' connection holds only one open reader, so the caller's connection must be free of it
            ' before it runs another command.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, cmdTxt, "GetZoneAlertSetListBasic")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of ClassZoneAlertSet)
                ' Read moves one row forward per pass and returns False after the last row, which
                ' ends the loop.
                While r.Read
                    Dim m As ClassZoneAlertSet = GetZoneMoveAlertPropertyFromReaderOld(r)
                    ' A failed mapping is skipped rather than stopping the loop, so every row
                    ' after a bad one still reaches the list.
                    If Not m Is Nothing Then
                        ' Pass True only for queries on a Tmp table. The base alert tables have no
                        ' oprState column, so r.Item throws here and the catch turns the whole
                        ' call into Nothing.
                        If isContainsOprState Then m.OprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                ' An empty list, not Nothing, when no row matched. That is how callers tell "no
                ' alerts" from "the read failed".
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListBasic")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection wrapper for reading staged zone alerts.
    ''' </summary>
    Function GetZoneAlertSetListTmpOld(ByVal dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetZoneAlertSetListTmpOld(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function
    Function GetZoneAlertSetListTmpOld(ByVal myConn As SqlConnection) As List(Of ClassZoneAlertSet)
        Try
            ' Staged rows from every centre are read. The inner join leaves out staged rows whose
            ' zone is no longer in Zone.
            Dim cmdtxt As String = "SELECT ZoneAlertSetTmp.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
                " FROM  Zone INNER JOIN  " & _
                " ZoneAlertSetTmp ON Zone.ZoneSN = ZoneAlertSetTmp.ZoneSn "
            ' True because this query reads ZoneAlertSetTmp, whose rows carry oprState. With False
            ' the objects would come back with OprState never set.
            Return GetZoneAlertSetListBasic(myConn, cmdtxt, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the vehicle-and-zone lookup and returns its list or Nothing.
    ''' </summary>
    Function CmdGetZoneAlertSetByVsnPtSnOld(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetZoneAlertSetByVsnPtSnOld(sqlconn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetZoneAlertSetByVsnPtSnOld(ByVal sqlConn As SqlConnection, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' No Try in this overload. The query runs inside GetZoneAlertSetListBasic, whose own catch
        ' turns a failure into Nothing.
        Dim cmdtxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN FROM  Zone INNER JOIN  ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn WHERE  ZoneAlertSet.vsn = " & vsn & " AND ZoneAlertSet.zonesn = " & ptSn
        ' Both filters narrow the result to one vehicle and one zone, yet a list comes back. Any
        ' rows sharing that pair are all returned.
        Return GetZoneAlertSetListBasic(sqlConn, cmdtxt, False)
    End Function

#End Region
#Region "路线警报设置OldByCsn"
    ''' <summary>
    ''' One insert on a connection of its own. The inner overload's result or -1 reaches the caller.
    ''' </summary>
    Function InsertRoadAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return InsertRoadAlertSetOld(sqlconn, m)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Road alerts reuse the zone-named fields. PtSn becomes roadsn, ZoneTimeOutAlert becomes
    ''' TimeOutAlert, and ZoneStayTime becomes staytime. GetRoadMoveAlertPropertyFromReaderOld maps
    ''' them back the same way.
    ''' </summary>
    Function InsertRoadAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' Eight columns are matched to eight values in order. Distance 200, PtSn 3 and Vsn 7
            ' give values that begin ('<time>',200,3,7,... . The zone flag fields of m (ZoneIn,
            ' ZoneOut, IsZoneSort, IsShiGUQU, IsBusStation) have no column here and are not
            ' written.
            Dim cmdTxt As String = "INSERT INTO roadAlertSet " & _
                " (alertTime, alertDistance, roadsn, vsn , overspeed, TimeOutAlert ,staytime,alertToPhone)" & _
                " VALUES  ('" & SqlText(m.AlertTimeStr) & "'," & m.Distance & "," & m.PtSn & _
                "," & m.Vsn & "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & m.ZoneStayTime & ",'" & SqlText(m.AlertToPhone) & "')"
            ' Passes back the helper's result. Anything thrown while the text is built, such as a
            ' Nothing m, is caught below.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection wrapper for the road alert update.
    ''' </summary>
    Function UpdateRoadAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateRoadAlertSetOld(sqlconn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Keyed by alertSn and vsn together; roadsn is not changed.
    ''' </summary>
    Function UpdateRoadAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' Only the columns the road alert table holds are set. The zone flag fields of m play
            ' no part in a road update.
            Dim cmdTxt As String = "UPDATE roadAlertSet SET" & _
                " alertDistance = " & m.Distance & ", alertTime = '" & SqlText(m.AlertTimeStr) & "', overspeed=" & m.OverSpeed & ",TimeOutAlert=" & m.ZoneTimeOutAlert & _
                ",staytime=" & m.ZoneStayTime & ",alertToPhone='" & SqlText(m.AlertToPhone) & "' WHERE alertSn = " & m.AlertSN & " and vsn= " & m.Vsn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function


#End Region
#Region "点警报"

    Function InsertPointAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try

            ' The Using opens a connection just for this insert. Dispose closes it even when the
            ' inner overload returns -1.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return InsertPointAlertSetOld(sqlconn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertPointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Point alerts store PtSn as ptsn, ZoneTimeOutAlert as TimeOutAlert and ZoneStayTime as
    ''' staytime. Boolean flags go in as 'True' or 'False'.
    ''' </summary>
    Function InsertPointAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' Point alerts take both the road-style distance and the zone-style flags, so this is
            ' the widest insert: thirteen columns against thirteen values in the same order. The
            ' zone insert has twelve and the road insert eight.
            Dim cmdTxt As String = "INSERT INTO pointsAlertSet " & _
                " (alertTime, alertDistance, ptsn, vsn , overspeed , TimeOutAlert ,  staytime, alertToPhone ,zoneIn , zoneOut ,ZoneSort ,ShiGuQu ,isBusStation)" & _
                " VALUES  ('" & SqlText(m.AlertTimeStr) & "'," & m.Distance & "," & m.PtSn & _
                "," & m.Vsn & "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & m.ZoneStayTime & _
                ",'" & SqlText(m.AlertToPhone) & "' , '" & m.ZoneIn & "','" & m.ZoneOut & "','" & m.IsZoneSort & "','" & m.IsShiGUQU & "','" & m.IsBusStation & "')"
            ' The helper's result is returned as is. Errors building or running the text fall to
            ' the catch below.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertPointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection wrapper for the point alert update.
    ''' </summary>
    Function UpdatePointAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdatePointAlertSetOld(sqlconn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Keyed by alertSn and vsn together; ptsn is not changed.
    ''' </summary>
    Function UpdatePointAlertSetOld(ByVal sqlConn As SqlConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' Sets every column the insert wrote except ptsn and vsn. Both stay fixed, and vsn
            ' only narrows the WHERE clause.
            Dim cmdTxt As String = "UPDATE pointsAlertSet SET" & _
              " alertDistance = " & m.Distance & ", alertTime = '" & SqlText(m.AlertTimeStr) & "', overspeed =" & m.OverSpeed & ",TimeOutAlert=" & m.ZoneTimeOutAlert & _
              ",staytime=" & m.ZoneStayTime & ",alertToPhone='" & SqlText(m.AlertToPhone) & "' ,zoneIn='" & m.ZoneIn & "' ,zoneOut='" & m.ZoneOut & _
              "', ZoneSort='" & m.IsZoneSort & "' ,ShiGuQu='" & m.IsShiGUQU & "' ,isBusStation='" & m.IsBusStation & _
              "' WHERE alertSn = " & m.AlertSN & " and vsn=" & m.Vsn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Expects RoadName from a join with ROAD. A DBNull in RoadName or alertTime makes Trim throw,
    ''' and the row is dropped. timeoutalert and staytime go through isIntDbNull.
    ''' </summary>
    Function GetRoadMoveAlertPropertyFromReaderOld(ByVal r As SqlDataReader) As ClassZoneAlertSet
        Try
            ' New object per row, as in the zone mapper.
            Dim m As New ClassZoneAlertSet
            With m
                .Vsn = r.Item("Vsn")
                ' Fixed to Line here, whatever the row holds, so these objects always read as road
                ' alerts.
                .Type = EnumMapxObjectType.Line
                .Name = Trim(r.Item("RoadName"))
                ' alertDistance is read directly, so a DBNull there throws and the row is dropped
                ' by the list reader.
                .Distance = r.Item("alertDistance")
                .AlertTimeStr = Trim(r.Item("alertTime"))
                .OverSpeed = r.Item("overSpeed")
                .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .AlertToPhone = r.Item("alertToPhone")
                ' The road serial goes into PtSn, which InsertRoadAlertSetOld writes back as
                ' roadsn. One ClassZoneAlertSet shape serves all three alert kinds.
                .PtSn = r.Item("RoadSn")
                .AlertSN = r.Item("alertSn")
            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function
    Function GetRoadAlertSetListBasic(ByVal myConn As SqlConnection, ByVal cmdTxt As String, ByVal isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, cmdTxt, "GetRoadAlertSetListBasic")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of ClassZoneAlertSet)
                While r.Read
                    Dim m As ClassZoneAlertSet = GetRoadMoveAlertPropertyFromReaderOld(r)
                    If Not m Is Nothing Then
                        ' GetRoadAlertSetTmpListOld is the only caller in this class that passes
                        ' True. Every other road query reads RoadAlertSet, which the mapper here
                        ' reads without oprState.
                        If isContainsOprState Then m.OprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                ' Empty when nothing matched, Nothing only on failure. This is the same contract
                ' as the zone and point readers.
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection wrapper for road alerts of one centre and one vehicle.
    ''' </summary>
    Function GetRoadAlertSetListByCentersnVsnOld(ByVal dbStr As String, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetRoadAlertSetListByCentersnVsnOld(sqlconn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    Function GetRoadAlertSetListByCentersnVsnOld(ByVal myConn As SqlConnection, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' csn filters on the road's centre through the join.
            Dim cmdtxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
                " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn WHERE " & _
                "  ROAD.CSN = " & csn & " and RoadAlertSet.vsn=" & vsn
            ' RoadName is the only column taken from ROAD. RoadSn, alertSn and the alert settings
            ' the road mapper reads all come through RoadAlertSet.*.
            Return GetRoadAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection wrapper for all road alerts of a centre.
    ''' </summary>
    Function GetRoadAlertSetListByCentersnOld(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetRoadAlertSetListByCentersnOld(sqlconn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    Function GetRoadAlertSetListByCentersnOld(ByVal myConn As SqlConnection, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdtxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
                " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn WHERE " & _
                "  ROAD.CSN = " & csn
            ' Same join as the centre-and-vehicle query without the vsn condition. csn 3 returns
            ' every vehicle's alerts on roads of centre 3.
            Return GetRoadAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection wrapper for the staged road alerts.
    ''' </summary>
    Function GetRoadAlertSetTmpListOld(ByVal dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetRoadAlertSetTmpListOld(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function

    Function GetRoadAlertSetTmpListOld(ByVal myConn As SqlConnection) As List(Of ClassZoneAlertSet)
        Try
            ' Staged rows from every centre are read. The inner join leaves out staged rows whose
            ' road is no longer in ROAD.
            Dim cmdtxt As String = "SELECT RoadAlertSetTmp.* , ROAD.RoadName " & _
                " FROM ROAD INNER JOIN RoadAlertSetTmp ON ROAD.RoadSn = RoadAlertSetTmp.RoadSn"
            ' True because RoadAlertSetTmp rows carry oprState, which is copied onto each object.
            Return GetRoadAlertSetListBasic(myConn, cmdtxt, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the vehicle-and-road lookup.
    ''' </summary>
    Function CmdGetRoadAlertSetByVsnPtSnOld(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetRoadAlertSetByVsnPtSnOld(sqlconn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetRoadAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetRoadAlertSetByVsnPtSnOld(ByVal sqlConn As SqlConnection, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' No Try here. The query runs inside GetRoadAlertSetListBasic, which catches its own
        ' failures and returns Nothing.
        Dim cmdtxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn WHERE  RoadAlertSet.vsn = " & vsn & " AND RoadAlertSet.roadsn = " & ptSn
        ' vsn 7 and ptSn 3 yield vehicle 7's alerts on road 3. Several rows for that pair all come
        ' back in the list.
        Return GetRoadAlertSetListBasic(sqlConn, cmdtxt, False)
    End Function

#End Region
#Region "GetPointAlertSetListOldByPtsn"

    ''' <summary>
    ''' Expects ptName from a join with points. A DBNull in ptName or alertTime makes Trim throw,
    ''' and the row is dropped.
    ''' </summary>
    Function GetPointMoveAlertPropertyFromReaderOld(ByVal r As SqlDataReader) As ClassZoneAlertSet
        Try
            ' A new object per row, so list entries never share state.
            Dim m As New ClassZoneAlertSet
            With m
                ' The column name is lower-case here but capitalised in the other mappers.
                ' SqlDataReader falls back to a case-insensitive lookup when the exact case is not
                ' found.
                .Vsn = r.Item("vsn")
                ' Fixed to Point, whatever the query.
                .Type = EnumMapxObjectType.Point
                .Name = Trim(r.Item("ptName"))
                .Distance = r.Item("alertDistance")
                .AlertTimeStr = Trim(r.Item("alertTime"))
                .OverSpeed = r.Item("overSpeed")
                .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .AlertToPhone = r.Item("alertToPhone")
                .ZoneIn = r.Item("zonein")
                .ZoneOut = r.Item("zoneout")
                .IsZoneSort = r.Item("zonesort")
                .IsShiGUQU = r.Item("shiguqu")
                .IsBusStation = isBooleanDbNull(r, "IsBusStation")
                ' The point serial fills PtSn, and InsertPointAlertSetOld writes it back as ptsn.
                .PtSn = r.Item("ptsn")
                .AlertSN = r.Item("alertSn")
            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection wrapper for point alerts of one centre and one vehicle.
    ''' </summary>
    Function GetPointAlertSetListByCentersnVsnOld(ByVal dbStr As String, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetPointAlertSetListByCentersnVsnOld(sqlconn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    Function GetPointAlertSetListByCentersnVsnOld(ByVal myConn As SqlConnection, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' csn filters on the point's centre through the join.
            Dim cmdtxt As String = "SELECT pointsAlertSet.*, points.ptName " & _
                " FROM  pointsAlertSet INNER JOIN " & _
                " points ON pointsAlertSet.ptsn = points.ptsn WHERE   " & _
                "  points.csn = " & csn & " and pointsAlertSet.vsn=" & vsn
            ' From points only ptName is selected, for the mapper. points.csn serves just to keep
            ' the centre's points.
            Return GetPointAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection wrapper for every point alert of a centre.
    ''' </summary>
    Function GetPointAlertSetListByCentersnOld(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetPointAlertSetListByCentersnOld(sqlconn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    Function GetPointAlertSetListByCentersnOld(ByVal myConn As SqlConnection, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdtxt As String = "SELECT pointsAlertSet.*, points.ptName " & _
                " FROM  pointsAlertSet INNER JOIN " & _
                " points ON pointsAlertSet.ptsn = points.ptsn WHERE   " & _
                "  points.csn = " & csn
            ' Without the vsn condition every vehicle's alerts on centre csn's points come back.
            Return GetPointAlertSetListBasic(myConn, cmdtxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function
    Function GetPointAlertSetListBasic(ByVal myConn As SqlConnection, ByVal cmdTxt As String, ByVal isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, cmdTxt, "GetPointAlertSetListBasic")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of ClassZoneAlertSet)
                While r.Read
                    Dim m As ClassZoneAlertSet = GetPointMoveAlertPropertyFromReaderOld(r)
                    If Not m Is Nothing Then
                        ' Only CmdGetPointAlertSetTmpOld passes True, because pointsAlertSetTmp
                        ' rows carry oprState.
                        If isContainsOprState Then m.OprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                ' An empty list means no matching alerts. Nothing means the reader or the loop
                ' failed.
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the vehicle-and-point lookup.
    ''' </summary>
    Function CmdGetPointAlertSetByVsnPtSnOld(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetPointAlertSetByVsnPtSnOld(sqlconn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPointAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetPointAlertSetByVsnPtSnOld(ByVal sqlConn As SqlConnection, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' No Try in this overload. GetPointAlertSetListBasic does the query and catches its own
        ' failures.
        Dim cmdtxt As String = "SELECT pointsAlertSet.*, points.ptName FROM  pointsAlertSet INNER JOIN points ON pointsAlertSet.ptsn = points.ptsn WHERE  pointsAlertSet.vsn = " & vsn & " AND pointsAlertSet.ptsn = " & ptSn
        ' vsn 7 and ptSn 12 return vehicle 7's alerts on point 12 as a list, with every matching
        ' row included.
        Return GetPointAlertSetListBasic(sqlConn, cmdtxt, False)
    End Function
    ''' <summary>
    ''' Connection wrapper for the staged point alerts.
    ''' </summary>
    Function CmdGetPointAlertSetTmpOld(ByVal dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetPointAlertSetTmpOld(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPointAlertSetTmpOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetPointAlertSetTmpOld(ByVal sqlConn As SqlConnection) As List(Of ClassZoneAlertSet)
        ' Staged rows from every centre are read. The inner join leaves out staged rows whose
        ' point is no longer in points.
        Dim cmdtxt As String = "SELECT pointsAlertSetTmp.*, points.ptName " & _
                " FROM  pointsAlertSetTmp INNER JOIN " & _
                " points ON pointsAlertSetTmp.ptsn = points.ptsn"

        ' True because every staged row carries oprState, which the reader copies onto OprState.
        Return GetPointAlertSetListBasic(sqlConn, cmdtxt, True)
    End Function

#End Region
#Region "删除PointListByPointNameCsnOld"
    ''' <summary>
    ''' Unlike the alert methods, csn comes first and the connection string second. The order must
    ''' match when calling.
    ''' </summary>
    Function CmdDeletePointByPointNameOld(ByVal csn As Integer, ByVal dbStr As String, ByVal ptName As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdDeletePointByPointNameOld(csn, sqlconn, ptName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Alert rows go first because they are found through a join on points, so the point row must
    ''' still exist. The two statements run separately, not in one transaction. If the second one
    ''' fails, the alerts already deleted stay deleted. The result of the first delete is discarded,
    ''' and the caller gets the result of the points delete.
    ''' </summary>
    Function CmdDeletePointByPointNameOld(ByVal csn As Integer, ByVal myconn As SqlConnection, ByVal ptName As String) As Integer
        Try
            Dim cmdTxt As String = String.Empty
            ' In T-SQL, DELETE pointsAlertSet FROM ... INNER JOIN removes rows only from the table
            ' named after DELETE. points serves only to find the alerts by name and centre. For
            ' ptName Depot and csn 3, every vehicle's alert on point Depot of centre 3 goes.
            cmdTxt = "DELETE pointsAlertSet FROM pointsAlertSet " & _
                "  INNER JOIN  points ON points.ptsn = pointsAlertSet.ptsn" & _
                " WHERE points.ptName = '" & SqlText(ptName) & "' and points.csn = " & csn
            ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)

            ' Same name and centre filter as the alert delete, so both statements target the same
            ' point. A point of the same name in another centre is kept.
            cmdTxt = "delete FROM points " & _
                " WHERE (ptName = '" & SqlText(ptName) & "') AND (csn = " & csn & ")"

            ' The points delete's result is what reaches the caller. -1 only arises from the
            ' catch.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function
#End Region
#Region "路线"
    ''' <summary>
    ''' Argument order is csn, dbStr, roadName, matching the point delete.
    ''' </summary>
    Function CmdDeleteLineByLineNameOld(ByVal csn As Integer, ByVal dbStr As String, ByVal roadName As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdDeleteLineByLineNameOld(csn, sqlconn, roadName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLineByLineNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Alert rows go first because they are found through a join on road, so the road row must
    ''' still exist. The two statements run separately. The caller gets only the result of the road
    ''' delete.
    ''' </summary>
    Function CmdDeleteLineByLineNameOld(ByVal csn As Integer, ByVal myconn As SqlConnection, ByVal roadName As String) As Integer
        Try
            Dim cmdTxt As String = String.Empty
            ' The T-SQL join delete removes rows only from RoadAlertSet. road supplies the name
            ' and centre match. Alerts of every vehicle on that road go.
            cmdTxt = "DELETE RoadAlertSet FROM RoadAlertSet" & _
                " INNER JOIN  road ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
             " WHERE     ROAD.RoadName =  '" & SqlText(roadName) & "' and road.csn=" & csn
            ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)

            ' The same name-and-centre condition as above. A road of that name in another centre
            ' keeps its row.
            cmdTxt = "delete FROM road " & _
                " WHERE (roadname = '" & SqlText(roadName) & "') AND (csn = " & csn & ")"
            ' The caller gets the road delete's result. The alert delete's count is not reported.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            ' Failures here are logged under the tag CmdLnDel, not under the method name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdLnDel")
        End Try
        Return -1
    End Function
#End Region

#Region "DeleteZoneByZoneNameCsnOld"
    ''' <summary>
    ''' Connection wrapper. Its -1 mixes a failed Open with each -1 case of the inner overload.
    ''' </summary>
    Function CmdDeleteZoneByZoneNameCsnOld(ByVal csn As Integer, ByVal dbStr As String, ByVal zoneName As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdDeleteZoneByZoneNameCsnOld(csn, sqlconn, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneByZoneNameCsnOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the first mappable alert of a zone with this name, in any centre, or Nothing. It is
    ''' used as an existence check before the zone alert delete.
    ''' </summary>
    Function CmdGetZoneAlertSetByZoneName(ByVal myConn As SqlConnection, ByVal zoneName As String) As ClassZoneAlertSet
        Try
            ' select * over the join returns every column of both tables. zoneName comes from
            ' zone, and ZoneSn appears in both with equal values, so the zone mapper can read it.
            Dim cmdTxt As String = "select * from zoneAlertSet " & _
                " INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn WHERE     zone.zoneName =  '" & SqlText(zoneName) & "'"
            ' The reader is not checked for Nothing here. If the helper hands back Nothing, r.Read
            ' throws and the catch below returns Nothing.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myConn, cmdTxt, "")
                While r.Read
                    Dim m As ClassZoneAlertSet = GetZoneMoveAlertPropertyFromReaderOld(r)
                    ' Returning from inside the loop still disposes the reader through Using. Only
                    ' the first row that maps is returned, however many zones share the name.
                    If Not m Is Nothing Then Return m
                End While
            End Using
            ' Reached when no row mapped: either no alert on any zone of that name, or every row
            ' failed in the mapper.
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneAlertSetByZoneName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Alert rows are deleted before the zone row because the alert delete finds them only through
    ''' a join on zone. If the zone went first, its alerts could no longer be reached by name.
    ''' Returns the zone delete's result. Returns -1 when this centre has no zone of that name, when
    ''' the zone lookup returns Nothing, or on an exception.
    ''' </summary>
    Function CmdDeleteZoneByZoneNameCsnOld(ByVal csn As Integer, ByVal myconn As SqlConnection, ByVal zoneName As String) As Integer
        Try
            Dim cmdTxt As String = String.Empty
            ' This lookup matches the name in every centre, while the delete below also filters by
            ' csn. When the lookup finds nothing, the alert delete is skipped.
            Dim m As ClassZoneAlertSet = CmdGetZoneAlertSetByZoneName(myconn, zoneName)
            If Not m Is Nothing Then
                ' Unlike the lookup, this delete also requires zone.csn to match. Alerts on a
                ' same-named zone of another centre stay.
                cmdTxt = "DELETE zoneAlertSet FROM zoneAlertSet" & _
                               " INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn" & _
                            " WHERE     zone.zoneName =  '" & SqlText(zoneName) & "' and zone.csn=" & csn
                ' The alert delete's result is not used. Only the zone delete below decides the
                ' return value.
                ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
            End If

            ' A Nothing list makes Count throw, and the catch turns that into -1.
            Dim mList As List(Of MMLine) = CmdGetZoneListOld(csn, myconn, zoneName)
            ' The name is checked in this centre only. With no zone of that name in csn, nothing
            ' is deleted from zone.
            If mList.Count > 0 Then
                cmdTxt = "delete FROM zone " & _
                                " WHERE (zonename = '" & SqlText(zoneName) & "') AND (csn = " & csn & ")"
                ' Returns the helper's result for the zone delete. Removal happens in centre csn
                ' only.
                Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneByZoneNameCsnOld")
        End Try
        Return -1
    End Function

#End Region

#Region "ByInfoNameCsnOld"

    ''' <summary>
    ''' Argument order is csn, dbStr, mml. The inner overload decides -1, -2 or the update result.
    ''' </summary>
    Function CmdUpdateZoneOld(ByVal csn As Integer, ByVal dbStr As String, ByVal mml As MMLine) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdUpdateZoneOld(csn, sqlconn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns -2 when no zone with this serial belongs to csn. Unlike CmdSaveZoneOld, no name
    ''' check runs, so a rename can give two zones of one centre the same name.
    ''' </summary>
    Function CmdUpdateZoneOld(ByVal csn As Integer, ByVal myconn As SqlConnection, ByVal mml As MMLine) As Integer
        Try
            ' The lookup uses both serial and centre. A zone with this serial in another centre
            ' counts as missing and yields -2.
            Dim cmdTxt As String = "SELECT ZoneName FROM Zone " & _
                " WHERE (ZoneSN = " & mml.sn & ") AND (csn = " & csn & ")"
            Dim result As String = ModuleSql.SqlGetExecuteScalar(myconn, cmdTxt)
            ' The zone counts as found only when the lookup returns something other than Nothing.
            If Not result Is Nothing Then
                ' Every editable column is overwritten from mml, including the name and the points
                ' text. The WHERE clause repeats both conditions, so the update hits the row the
                ' lookup found.
                cmdTxt = "update Zone set zonePts='" & SqlText(mml.points) & _
                    "' ,  ZoneName='" & SqlText(mml.infoName) & _
                    "' , isVisible='" & mml.isVisible & "' ,lineColor=" & mml.LineColorInt & " ,lineType=" & mml.lineType & " ,lineWidth=" & mml.lineWidth & _
                    " , isShowAll='" & mml.IsShowAll & "' , displayContent='" & SqlText(mml.DisplayContent) & _
                    "' WHERE (ZoneSN = " & mml.sn & ") AND (csn = " & csn & ")"
                ' Returns the helper's result for the update. A zone found by the lookup but not
                ' changed here is not turned into -1.
                Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
            Else
                Return -2
            End If
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Connection wrapper. Its -1 comes from Open or the inner catch, and its -2 from the inner
    ''' name checks.
    ''' </summary>
    Function CmdSaveZoneOld(ByVal csn As Integer, ByVal dbStr As String, ByVal mml As MMLine) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdSaveZoneOld(csn, sqlconn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveZoneOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns -2 both for a blank name and for a name already used in this centre. Trim of Nothing
    ''' gives "", so a Nothing name also returns -2. The same name may exist in another centre.
    ''' </summary>
    Function CmdSaveZoneOld(ByVal csn As Integer, ByVal myconn As SqlConnection, ByVal mml As MMLine) As Integer
        Try
            ' Runs before any SQL, so a blank or all-space name never reaches the database. "   "
            ' trims to "" and returns -2.
            If Trim(mml.infoName).Length = 0 Then Return -2
            ' The duplicate check is by name within csn only, matching the centre the insert
            ' writes.
            Dim cmdTxt As String = "SELECT ZoneName FROM Zone " & _
                " WHERE (ZoneName = '" & SqlText(mml.infoName) & "') AND (csn = " & csn & ")"
            Dim result As String = ModuleSql.SqlGetExecuteScalar(myconn, cmdTxt)
            If Not result Is Nothing Then Return -2

            ' The colour is stored as the signed integer from ToArgb. Opaque red (A 255, R 255, G
            ' 0, B 0) is stored as -65536. The readers rebuild it with Color.FromArgb.
            cmdTxt = "INSERT INTO Zone " & _
                "( zonePts ,  ZoneName , csn ,isVisible ,lineColor ,lineType ,lineWidth ,isShowAll ,displayContent)" & _
                "   VALUES  " & _
                String.Format("('{0}','{1}',{2},'{3}',{4},{5},{6},'{7}','{8}')", _
                    SqlText(mml.points), SqlText(mml.infoName), csn, mml.isVisible, mml.lineColor.ToArgb, _
                     mml.lineType, mml.lineWidth, mml.IsShowAll, SqlText(mml.DisplayContent))
            ' The helper's result goes back. A lookup that found no clash always leads to this
            ' insert.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)

        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveZoneOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Here the MMLine comes before the connection string. Mixing up the order of the zone and road
    ''' overloads will not compile, since the types differ.
    ''' </summary>
    Function CmdUpdateLineOld(ByVal csn As Integer, ByVal mline As MMLine, ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdUpdateLineOld(csn, mline, sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns the row count when the update changes rows. Returns -1 when it changes none or
    ''' fails, and -2 when no road with this serial belongs to csn.
    ''' </summary>
    Function CmdUpdateLineOld(ByVal csn As Integer, ByVal mline As MMLine, ByVal sqlCon As SqlConnection) As Integer
        Try
            Dim result As Integer = 0
            ' Looks up the road by serial and centre. Finding nothing gives -2 before any update
            ' is tried.
            Dim cmdTxt As String = "SELECT RoadName FROM ROAD " & _
                " WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"
            Dim rst As String = ModuleSql.SqlGetExecuteScalar(sqlCon, cmdTxt)
            If Not rst Is Nothing Then
                ' The new name is not checked against the other roads of the centre, unlike in
                ' CmdSaveLineOld. Points, name, style and sharing flags are all replaced from
                ' mline.
                cmdTxt = "update ROAD set RoadPoints='" & SqlText(mline.points) & _
                    "' , RoadName='" & SqlText(mline.infoName) & _
                    "' ,  isVisible='" & mline.isVisible & "', lineColor=" & mline.LineColorInt & ", lineType=" & mline.lineType & _
                    ", lineWidth=" & mline.lineWidth & " , isShowAll='" & mline.IsShowAll & "' , displayContent='" & SqlText(mline.DisplayContent) & "' WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"
                result = ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
                ' A zero count becomes -1, so "nothing changed" looks the same to the caller as a
                ' caught exception.
                If result > 0 Then
                    Return result
                Else
                    Return -1
                End If
            Else
                Return -2
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection wrapper for saving a road.
    ''' </summary>
    Function CmdSaveLineOld(ByVal csn As Integer, ByVal mline As MMLine, ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdSaveLineOld(csn, mline, sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns -2 for a blank name or a name already used in this centre, and -1 when the insert
    ''' reports no row.
    ''' </summary>
    Function CmdSaveLineOld(ByVal csn As Integer, ByVal mline As MMLine, ByVal sqlCon As SqlConnection) As Integer
        Try
            Dim result As Integer = 0
            ' Checked before any SQL. A Nothing name trims to "" and returns -2 like a blank one.
            If Trim(mline.infoName).Length = 0 Then Return -2
            ' The duplicate check covers this centre only. Another centre may already hold a road
            ' of the same name.
            Dim cmdTxt As String = "SELECT RoadName FROM ROAD " & _
                " WHERE (RoadName = '" & SqlText(mline.infoName) & "') AND (csn = " & csn & ")"
            Dim rst As String = ModuleSql.SqlGetExecuteScalar(sqlCon, cmdTxt)
            If Not rst Is Nothing Then Return -2

            ' Placeholders {2}, {4}, {5} and {6} are unquoted numbers, and the rest sit in quotes.
            ' With csn 3, a visible road and opaque black (ToArgb -16777216) the values read
            ' ...,3,'True',-16777216,... .
            cmdTxt = "INSERT INTO ROAD " & _
                "( RoadPoints ,  RoadName , csn , isVisible, lineColor, lineType, lineWidth , isShowAll , displayContent)" & _
                "   VALUES  ( " & _
                String.Format("'{0}','{1}',{2},'{3}',{4},{5},{6},'{7}','{8}')", _
                    SqlText(mline.points), SqlText(mline.infoName), csn, mline.isVisible, mline.lineColor.ToArgb, _
                     mline.lineType, mline.lineWidth, mline.IsShowAll, SqlText(mline.DisplayContent))
            result = ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            ' A zero or negative result from the insert is reported as -1.
            If result > 0 Then
                Return result
            Else
                Return -1
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The MMLine is converted with FromMML, so this overload follows the same rules as the
    ''' MMapPoint path.
    ''' </summary>
    Function CmdUpdatePtOld(ByVal csn As Integer, ByVal mml As MMLine, ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Dim pt As New MMapPoint
                pt = FromMML(mml)
                ' From here on the MMapPoint overload decides the result. An exception inside
                ' FromMML lands in this catch and gives -1.
                Return CmdUpdatePtOld(csn, pt, sqlconn)
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Same delegation as the MMLine overload, with no conversion step.
    ''' </summary>
    Function CmdUpdatePtOld(ByVal csn As Integer, ByVal pt As MMapPoint, ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdUpdatePtOld(csn, pt, sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1

    End Function


    ''' <summary>
    ''' For points a blank name returns -1, not -2 as for zones and roads. Here -2 means no point
    ''' with this serial belongs to csn.
    ''' </summary>
    Function CmdUpdatePtOld(ByVal csn As Integer, ByVal pt As MMapPoint, ByVal myconn As SqlConnection) As Integer
        Try
            ' Checked before any SQL. A Nothing name trims to "" and takes this branch too.
            If Trim(pt.PtName).Length = 0 Then
                Return -1
            End If
            Dim result As Integer = 0

            ' The point's serial is held in LineSn. The lookup needs both serial and centre to
            ' count the point as found.
            Dim cmdTxt As String = "SELECT ptName FROM points " & _
                " WHERE (ptsn = " & pt.LineSn & ") AND (csn = " & csn & ")"

            Dim rst As String = ModuleSql.SqlGetExecuteScalar(myconn, cmdTxt)
            If Not rst Is Nothing Then
                ' The lineType column holds PointType. where follows the closing quote directly;
                ' the quote ends the literal, so no space is needed.
                cmdTxt = "update points set lng=" & pt.X & _
                    " , lat=" & pt.Y & _
                    " , ptName='" & SqlText(pt.PtName) & _
                    "' , isVisible='" & pt.IsVisible & _
                    "' ,lineWidth=" & pt.LineWidth & _
                    " ,lineColor=" & pt.LineColorInt & _
                    " ,lineType=" & pt.PointType & _
                    " ,isShowAll='" & pt.IsShowAll & "' , displayContent='" & SqlText(pt.DisplayContent) & "'" & _
                    "where (ptsn = " & pt.LineSn & ") AND (csn = " & csn & ")"

                ' X goes to lng and Y to lat, the same pairing GetMMapPointFromReader uses when
                ' reading. A point saved and read back keeps its axes.
                result = ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
                Return result
            End If
            ' Reached only when the lookup returned Nothing, so no update was tried.
            Return -2
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1

    End Function


    ''' <summary>
    ''' Connection wrapper for saving a point.
    ''' </summary>
    Function CmdSavePtOld(ByVal csn As Integer, ByVal pt As MMapPoint, ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdSavePtOld(csn, pt, sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' A blank name returns -1, and a name already used in this centre returns -2.
    ''' </summary>
    Function CmdSavePtOld(ByVal csn As Integer, ByVal pt As MMapPoint, ByVal myconn As SqlConnection) As Integer
        Try
            ' Runs before the duplicate check, so a blank name costs no query.
            If Trim(pt.PtName).Length = 0 Then Return -1
            Dim result As Integer = 0
            ' Name and centre together. The same point name may exist in another centre.
            Dim cmdTxt As String = "SELECT ptName FROM points " & _
                " WHERE (ptName = '" & SqlText(pt.PtName) & "') AND (csn = " & csn & ")"
            Dim rst As String = ModuleSql.SqlGetExecuteScalar(myconn, cmdTxt)
            If Not rst Is Nothing Then Return -2

            ' Ten columns against ten values. PointType goes into the lineType column, where
            ' GetMMapPointFromReader reads it back.
            cmdTxt = "INSERT INTO points " & _
                "( lng , lat , ptName , csn ,isVisible ,lineWidth ,lineColor ,lineType , isShowAll ,displayContent )" & _
                "   VALUES  ( " & pt.X & "," & pt.Y & ",'" & SqlText(pt.PtName) & "'," & csn & _
                ",'" & pt.IsVisible & "'," & pt.LineWidth & "," & pt.LineColor.ToArgb & "," & _
                pt.PointType & ",'" & pt.IsShowAll & "','" & SqlText(pt.DisplayContent) & "' )"
            ' Returns the helper's result directly. Unlike CmdSaveLineOld, no check for a zero
            ' count is made.
            result = ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
            Return result
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")
        End Try
        Return -1

    End Function
#End Region
#Region "删除表pointsTmp里面的行"
    ''' <summary>
    ''' Connection wrapper for clearing the points staging table.
    ''' </summary>
    Function CmdDeletePtListOldFromPointTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdDeletePtListOldFromPointTmp(sqlconn)
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")
        End Try
        Return -1
    End Function

    Function CmdDeletePtListOldFromPointTmp(ByVal myconn As SqlConnection) As Integer
        Try
            ' Empties the whole points staging table for every centre.
            Dim cmdTxt As String = "truncate table pointsTmp"
            ' The statement is fixed text, and its result goes back unchanged.
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")
        End Try
        Return -1
    End Function

#End Region

#Region "获取表pointsTmp里面的行"
    ''' <summary>
    ''' Connection wrapper for reading staged points.
    ''' </summary>
    Function CmdGetPtListOldFromPointTmp(ByVal dbStr As String) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetPtListOldFromPointTmp(sqlconn)
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Every staged row carries oprState; it is copied onto DbOprState after mapping.
    ''' </summary>
    Function CmdGetPtListOldFromPointTmp(ByVal myconn As SqlConnection) As List(Of MMLine)
        Try
            ' select * brings every pointsTmp column. The mapper takes what it needs, and oprState
            ' is read separately below.
            Dim cmdTxt As String = "select * FROM pointsTmp"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetPtListOldFromPointTmp")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of MMLine)
                While r.Read
                    ' Uses the same MMLine mapper as CmdGetPtListOldAsMMLine, so staged and live
                    ' points come back in one shape.
                    Dim m As MMLine = GetMMapPointFromReaderAsMMLine(r)
                    If Not m Is Nothing Then
                        ' This read sits outside the mapper's own catch. A DBNull oprState throws
                        ' to the outer catch, and the whole list becomes Nothing, not just that
                        ' row.
                        m.DbOprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                ' Empty when nothing is staged, Nothing only on failure.
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function



#End Region

#Region "本线同步时刷新线用到的函数"

    ''' <summary>
    ''' The optional name is passed through, so omitting it here also returns the shared points of
    ''' other centres.
    ''' </summary>
    Function CmdGetPtListOldAsMMLine(ByVal csn As Integer, ByVal dbStr As String, Optional ByVal ptName As String = Nothing) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetPtListOldAsMMLine(csn, sqlconn, ptName)
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function

    Function CmdGetPtListOldAsMMLine(ByVal csn As Integer, ByVal myconn As SqlConnection, Optional ByVal ptName As String = Nothing) As List(Of MMLine)
        Try
            Dim cmdTxt As String = ""
            ' Without a name, this returns every point of this centre plus every point flagged
            ' isshowall, from any centre. With a name, it returns only this centre's points;
            ' shared points are left out.
            If ptName Is Nothing Then
                ' isshowall=1 here and isShowAll='true' in the other list readers both match a bit
                ' set to 1 in SQL Server.
                cmdTxt = "select * FROM points " & _
                    " WHERE  (csn = " & csn & " or isshowall=1)"
            Else
                ' csn 3 and ptName Depot give: select * FROM points WHERE (csn = 3) and
                ' ptName='Depot'.
                cmdTxt = "select * FROM points " & _
                    " WHERE  (csn = " & csn & ") and ptName='" & SqlText(ptName) & "'"
            End If
            ' The reader is disposed at End Using, also on the early Return below.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetPtListOldAsMMLine")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of MMLine)
                While r.Read
                    Dim m As MMLine = GetMMapPointFromReaderAsMMLine(r)
                    ' Rows the mapper fails on are skipped, and the rest are kept.
                    If Not m Is Nothing Then mList.Add(m)
                End While
                ' An empty list means no matching point, and Nothing means failure.
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function
#End Region


#Region "通过csn获取PointList"
    ''' <summary>
    ''' Both optional arguments pass through to the SqlConnection overload unchanged.
    ''' </summary>
    Function CmdGetPtListOld(ByVal csn As Integer, ByVal dbStr As String, Optional ByVal ptName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of MMapPoint)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetPtListOld(csn, sqlconn, ptName, isShowAll)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetPtListOld(ByVal csn As Integer, ByVal myconn As SqlConnection, Optional ByVal ptName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of MMapPoint)
        Try
            Dim cmdTxt As String = ""
            ' isShowAll counts only when ptName is Nothing. An empty string is not Nothing, so it
            ' filters for ptName = ''.
            If ptName Is Nothing Then
                cmdTxt = "select * FROM points " & _
                    " WHERE  (csn = " & csn & ")"
                If isShowAll Then
                    ' csn 3 with isShowAll True gives: select * FROM points WHERE (csn = 3) or
                    ' isShowAll='true'. Shared points of any centre are added.
                    cmdTxt = "select * FROM points " & _
                        " WHERE  (csn = " & csn & ") or isShowAll='true'"
                End If
            Else
                ' A non-Nothing name replaces both branches above, so the isShowAll argument has
                ' no effect here.
                cmdTxt = "select * FROM points " & _
                    " WHERE  (csn = " & csn & ") and ptName='" & SqlText(ptName) & "'"
            End If
            ' The reader must close before the caller's connection runs another command. Using
            ' does that on every exit.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetPtListOld")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of MMapPoint)
                While r.Read
                    Dim m As MMapPoint = GetMMapPointFromReader(r)
                    If Not m Is Nothing Then mList.Add(m)
                End While
                Return mList
            End Using
        Catch ex As Exception
             ' Failures are logged under the tag CmdPtSqlOld, not the method name.
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdPtSqlOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A DBNull in ptName makes Trim throw, and the caller drops that row.
    ''' </summary>
    Function GetMMapPointFromReaderAsMMLine(ByVal r As SqlDataReader) As MMLine
        Try
            ' A new MMLine per row, so returned entries never share state.
            Dim m As New MMLine
            With m
                ' csn comes from the row, so shared points from other centres keep their own
                ' centre.
                .csn = r.Item("csn")
                .isVisible = isBooleanDbNull(r, "isVisible")
                ' The stored integer is turned back into a Color. -16777216 gives A 255, R 0, G 0,
                ' B 0, which is opaque black.
                .lineColor = System.Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                ' The point serial goes into sn, the same field that carries the serial of zones
                ' and roads in MMLine.
                .sn = r.Item("ptsn")
                .lineWidth = isIntDbNull(r, "lineWidth")
                ' For points the lineType column holds the point type, so it lands in
                ' MMLine.lineType.
                .lineType = isIntDbNull(r, "lineType")
                .infoName = Trim(r.Item("ptName"))
                ' Packs a point's coordinates into MMLine.points as lng, then "//", then lat. lng
                ' 113.25 and lat 23.1 give "113.25//23.1".
                .points = r.Item("lng") & "//" & r.Item("lat")
                .infoType = EnumMapxObjectType.Point
                ' DisplayContent and IsShowAll are read directly. A DBNull in either throws, and
                ' the list reader drops the row.
                .DisplayContent = r.Item("DisplayContent")
                .IsShowAll = r.Item("IsShowAll")
            End With
            Return m
        Catch ex As Exception
             ' The log tag is shared with GetMMapPointFromReader, so an entry does not tell which
             ' of the two mappers failed.
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReader")
        End Try
        Return Nothing
    End Function

    Function GetMMapPointFromReader(ByVal r As SqlDataReader) As MMapPoint
        Try
            ' A new MMapPoint per row.
            Dim m As New MMapPoint
            With m
                .csn = r.Item("csn")
                .IsVisible = isBooleanDbNull(r, "isVisible")
                .LineColor = System.Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .LineSn = r.Item("ptsn")
                .LineWidth = isIntDbNull(r, "lineWidth")
                .PointType = isIntDbNull(r, "lineType")
                .PtName = Trim(r.Item("ptName"))
                ' lng is read into X and lat into Y. CmdSavePtOld and CmdUpdatePtOld write them
                ' back the same way.
                .X = r.Item("lng")
                .Y = r.Item("lat")
                ' Read directly, so a DBNull in IsShowAll or DisplayContent drops the row.
                .IsShowAll = r.Item("IsShowAll")
                .DisplayContent = r.Item("DisplayContent")
            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReader")
        End Try
        Return Nothing
    End Function
#End Region
#Region "删除表roadTmp里面的行"
    ''' <summary>
    ''' Connection wrapper for clearing the road staging table.
    ''' </summary>
    Function CmdDeleteLnListOldFromRoadTmp(ByVal dbstr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbstr)
                sqlconn.Open()
                Return CmdDeleteLnListOldFromRoadTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")
        End Try
        Return -1
    End Function
    Function CmdDeleteLnListOldFromRoadTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim cmdTxt As String = String.Empty
            ' Fixed text with no argument. The helper's result goes back as is.
            cmdTxt = "truncate table roadTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")
        End Try
        Return -1
    End Function
#End Region
#Region "通过表roadTmp里离线的路线"

    ''' <summary>
    ''' Connection wrapper for reading staged roads.
    ''' </summary>
    Function CmdGetLnListOldFromRoadTmp(ByVal dbstr As String) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbstr)
                sqlconn.Open()
                Return CmdGetLnListOldFromRoadTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Staged roads are read without a join, so rows are returned even if the road no longer exists
    ''' in ROAD.
    ''' </summary>
    Function CmdGetLnListOldFromRoadTmp(ByVal sqlConn As SqlConnection) As List(Of MMLine)
        Try
            Dim cmdTxt As String = String.Empty
            cmdTxt = "select * FROM roadTmp"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "CmdGetLnListOldFromRoadTmp")
                If r Is Nothing Then Return Nothing

                Dim mList As New List(Of MMLine)
                While r.Read
                    ' Staged roads use the live road mapper, so they come back like
                    ' CmdGetLnListOld rows plus DbOprState.
                    Dim m As MMLine = GetRoadFromReader(r)
                    If Not m Is Nothing Then
                        ' Read outside the mapper's catch. A DBNull oprState makes the outer catch
                        ' return Nothing for the whole list.
                        m.DbOprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")
        End Try
        Return Nothing
    End Function

#End Region


#Region "通过csn连接数据库"
    ''' <summary>
    ''' Both optional arguments reach the SqlConnection overload unchanged.
    ''' </summary>
    Function CmdGetLnListOld(ByVal csn As Integer, ByVal dbstr As String, Optional ByVal roadName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbstr)
                sqlconn.Open()
                Return CmdGetLnListOld(csn, sqlconn, roadName, isShowAll)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOld")
        End Try
        Return Nothing
    End Function


    Function CmdGetLnListOld(ByVal csn As Integer, ByVal myconn As SqlConnection, Optional ByVal roadName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of MMLine)
        Try
            Dim cmdTxt As String = String.Empty
            ' isShowAll counts only when roadName is Nothing. With a name, shared roads of other
            ' centres are left out.
            If roadName Is Nothing Then
                cmdTxt = "select * FROM road " & _
                    " WHERE  (csn = " & csn & ")"
                If isShowAll Then
                    ' csn 3 with isShowAll True gives: select * FROM road WHERE (csn = 3) or
                    ' isShowAll='true'.
                    cmdTxt = "select * FROM road " & _
                        " WHERE  (csn = " & csn & ") or isShowAll='true'"
                End If
            Else
                ' csn 3 and roadName Ring give: select * FROM road WHERE (csn = 3) and
                ' roadname='Ring'.
                cmdTxt = "select * FROM road " & _
                    " WHERE  (csn = " & csn & ") and roadname='" & SqlText(roadName) & "'"
            End If
            ' Using disposes the reader on every exit, including the early Return.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetLnListOld")
                If r Is Nothing Then Return Nothing

                Dim mList As New List(Of MMLine)
                While r.Read
                    Dim m As MMLine = GetRoadFromReader(r)
                    If Not m Is Nothing Then mList.Add(m)
                End While
                Return mList
            End Using
        Catch ex As Exception
            ' Logged under CmdLnSqlOld rather than the method name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdLnSqlOld")
        End Try
        Return Nothing
    End Function
#End Region

#Region "删除表ZoneTmp里面的行"
    ''' <summary>
    ''' Connection wrapper for clearing the zone staging table.
    ''' </summary>
    Function CmdDeleteZoneListOldFromZoneTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdDeleteZoneListOldFromZoneTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneListOldFromZoneTmp")
        End Try
        Return -1
    End Function
    Function CmdDeleteZoneListOldFromZoneTmp(ByVal myconn As SqlConnection) As Integer
        Try
            ' Fixed text. Its result goes back unchanged, and -1 comes only from the catch.
            Dim cmdTxt As String = "truncate table ZoneTmp"
            Return ModuleSql.SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneListOldFromZoneTmp")
        End Try
        Return -1

    End Function


#End Region
#Region "通过表ZoneTmp获取离线的区域"
    ''' <summary>
    ''' Connection wrapper for reading staged zones.
    ''' </summary>
    Function CmdGetZoneListOldFromZoneTmp(ByVal dbStr As String) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetZoneListOldFromZoneTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldFromZoneTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Staged zones are read without a join, so rows are returned even if the zone no longer exists
    ''' in Zone.
    ''' </summary>
    Function CmdGetZoneListOldFromZoneTmp(ByVal myconn As SqlConnection) As List(Of MMLine)
        Try
            Dim cmdTxt As String = "select * FROM ZoneTmp"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOldFromZoneTmp")
                If r Is Nothing Then Return Nothing

                Dim mList As New List(Of MMLine)
                While r.Read
                    ' Staged zones go through the live zone mapper, so they match
                    ' CmdGetZoneListOld rows plus DbOprState.
                    Dim m As MMLine = GetZoneFromReader(r)
                    If Not m Is Nothing Then
                        ' Outside the mapper's catch. A DBNull here turns the whole result into
                        ' Nothing.
                        m.DbOprState = r.Item("oprState")
                        mList.Add(m)
                    End If
                End While
                Return mList
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldFromZoneTmp")
        End Try
        Return Nothing

    End Function

#End Region
#Region "通过ZoneName连接数据库"

    ''' <summary>
    ''' Connection wrapper for the all-centres name lookup.
    ''' </summary>
    Function CmdGetZoneListOldByZoneName(ByVal dbStr As String, ByVal zoneName As String) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetZoneListOldByZoneName(sqlconn, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneName")
        End Try
        Return Nothing
    End Function
    Function CmdGetZoneListOldByZoneName(ByVal myconn As SqlConnection, ByVal zoneName As String) As List(Of MMLine)
        Try
            Dim cmdTxt As String = String.Empty
            ' Matches the name in every centre.
            cmdTxt = "select * from Zone " & _
                " WHERE ZoneName='" & SqlText(zoneName) & "'"
            ' The reader closes at End Using before the connection is used again.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOldByZoneName")
                If r Is Nothing Then Return Nothing
                Dim mList As New List(Of MMLine)
                While r.Read
                    Dim m As MMLine = GetZoneFromReader(r)
                    ' Failed rows are skipped. The same name in several centres gives several
                    ' entries.
                    If Not m Is Nothing Then mList.Add(m)
                End While
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneName")
        End Try
        Return Nothing
    End Function

#End Region
#Region "通过Csn连接数据库"
    ''' <summary>
    ''' isShare is passed on as isShowAll.
    ''' </summary>
    Function CmdGetZoneListOld(ByVal csn As Integer, ByVal dbStr As String, Optional ByVal zoneName As String = Nothing, Optional ByVal isShare As Boolean = False) As List(Of MMLine)
        ' Connection wrapper. Its Nothing means a failure, and an empty list means no match.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return CmdGetZoneListOld(csn, sqlconn, zoneName, isShare)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")
        End Try
        Return Nothing
    End Function
    Function CmdGetZoneListOld(ByVal csn As Integer, ByVal myconn As SqlConnection, Optional ByVal zoneName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of MMLine)
        Try
            Dim cmdTxt As String = String.Empty
            ' isShowAll counts only when zoneName is Nothing. With a name, shared zones of other
            ' centres are left out.
            If zoneName Is Nothing Then
                cmdTxt = "select * FROM Zone " & _
                    " WHERE  (csn = " & csn & ")"
                ' Without parentheses the condition still means "this centre or shared". csn 3
                ' gives csn = 3 or isShowAll='true'.
                If isShowAll Then cmdTxt = "select * FROM Zone " & _
                    " WHERE  csn = " & csn & "  or isShowAll='true'"
            Else
                ' CmdDeleteZoneByZoneNameCsnOld relies on this branch. It checks that the named
                ' zone exists in its own centre before deleting it.
                cmdTxt = "select * FROM Zone " & _
                    " WHERE  (csn = " & csn & ") and ZoneName='" & SqlText(zoneName) & "'"
            End If
            ' Using disposes the reader on every exit.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOld")
                If r Is Nothing Then Return Nothing


                Dim mList As New List(Of MMLine)
                While r.Read
                    Dim m As MMLine = GetZoneFromReader(r)
                    If Not m Is Nothing Then
                        mList.Add(m)
                    End If
                End While
                Return mList
            End Using
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' A DBNull in ZoneName or zonePts makes Trim throw, and the list readers drop the row.
    ''' </summary>
    Function GetZoneFromReader(ByVal r As SqlDataReader) As MMLine
        Try
            ' A new MMLine per row.
            Dim z As New MMLine
            With z
                ' The column is named in upper case here. SqlDataReader falls back to a
                ' case-insensitive match when the exact case is not found.
                .csn = r.Item("CSN")
                .isVisible = isBooleanDbNull(r, "isVisible")
                .lineColor = System.Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .infoName = Trim(r.Item("ZoneName"))
                ' ZoneSN fills sn, the value CmdUpdateZoneOld later uses in its WHERE clause.
                .sn = r.Item("ZoneSN")
                .lineType = isIntDbNull(r, "lineType")
                .lineWidth = isIntDbNull(r, "lineWidth")
                ' The zone outline text is trimmed and kept as stored, with no parsing here.
                .points = Trim(r.Item("zonePts"))
                .infoType = EnumMapxObjectType.Region
                .IsShowAll = r.Item("IsShowAll")
                .DisplayContent = r.Item("DisplayContent")
            End With
            Return z
        Catch ex As Exception
             My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneFromReader")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' A DBNull in RoadName or RoadPoints makes Trim throw, and the list readers drop the row.
    ''' </summary>
    Function GetRoadFromReader(ByVal r As SqlDataReader) As MMLine
        Try
            ' A new MMLine per row.
            Dim z As New MMLine
            With z
                .csn = r.Item("CSN")
                .isVisible = isBooleanDbNull(r, "isVisible")
                .lineColor = System.Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .infoName = Trim(r.Item("RoadName"))
                ' RoadSn fills sn, which CmdUpdateLineOld uses to find the road again.
                .sn = r.Item("RoadSn")
                .lineType = isIntDbNull(r, "lineType")
                .lineWidth = isIntDbNull(r, "lineWidth")
                .points = Trim(r.Item("RoadPoints"))
                ' Fixed to Line, whatever the row holds.
                .infoType = EnumMapxObjectType.Line
                .IsShowAll = r.Item("IsShowAll")
                .DisplayContent = r.Item("DisplayContent")
            End With
            Return z
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadFromReader")
        End Try
        Return Nothing

    End Function

#End Region

#Region "删除修改插入"
    ''' <summary>
    ''' 通过Sn删除ML
    ''' </summary>
    Function DeleteMMLineBySn(ByVal csn As Integer, ByVal dbStr As String, ByVal mml As MMLine) As Integer
        ' On a caught exception this overload returns 0, the Integer default, not -1 as the others
        ' do.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Assigning to the function name sets the return value. If Open or the inner call
                ' throws, this assignment never runs.
                DeleteMMLineBySn = DeleteMMLineBySn(csn, sqlconn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMMLineBySn")
        End Try

    End Function
    Function DeleteMMLineBySn(ByVal csn As Integer, ByVal sqlConn As SqlConnection, ByVal mml As MMLine) As Integer
        Try
            ' The row is matched by sn alone, whatever centre it belongs to.
            Dim cmdTxt As String = "DELETE FROM infoPoints WHERE sn = " & mml.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMMLineBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 通过Sn修改ML
    ''' </summary>
    Function UpdateMMLineBySn(ByVal csn As Integer, ByVal dbStr As String, ByVal mml As MMLine) As Integer
        ' On a caught exception this overload returns 0, the Integer default.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' The inner result becomes the return value only when no exception stops this
                ' line.
                UpdateMMLineBySn = UpdateMMLineBySn(csn, sqlconn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMMLineBySn")
        End Try

    End Function

    ''' <summary>
    ''' result stays 0 when an exception is caught, so 0 means either that no row had this sn or
    ''' that the update failed.
    ''' </summary>
    Function UpdateMMLineBySn(ByVal csn As Integer, ByVal sqlConn As SqlConnection, ByVal mml As MMLine) As Integer
        ' An Integer starts at 0, which is what comes back if the With block throws before the
        ' assignment below.
        Dim result As Integer
        Try
            With mml

                Dim v As Integer
                Dim cmdTxt As String
                ' infoType is stored as the enum's integer value; GetMMLinesByCentersn filters on
                ' the same number.
                v = .infoType
                ' The centre written is mml.csn. where follows the closing quote directly, which
                ' still parses.
                cmdTxt = "UPDATE infoPoints SET infoName ='" & SqlText(.infoName) & "', points ='" & SqlText(.points) & "', csn =" & .csn & _
                    ", isVisible ='" & .isVisible & "', lineColor =" & .LineColorInt & ", lineType =" & .lineType & _
                    ", lineWidth =" & .lineWidth & ", infoType =" & v & _
                    " , isShowAll='" & .IsShowAll & "' , displayContent='" & SqlText(.DisplayContent) & "'where sn=" & .sn
                ' The helper's result is stored in result and returned after the block.
                result = ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMMLineBySn")
        End Try
        ' Either the helper's result or 0 after a caught exception.
        Return result

    End Function

    ''' <summary>
    ''' 插入一条
    ''' </summary>
    Function InsertMMLine(ByVal csn As Integer, ByVal dbStr As String, ByVal mml As MMLine) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Connection wrapper. Its -1 covers a failed Open and the inner catch.
                Return InsertMMLine(csn, sqlconn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMMLine")
        End Try
        Return -1
    End Function

    Function InsertMMLine(ByVal csn As Integer, ByVal sqlConn As SqlConnection, ByVal mml As MMLine) As Integer
        Try
            With mml

                Dim v As Integer
                Dim cmdTxt As String
                ' The enum is stored as its integer value, the same number GetMMLinesByCentersn
                ' filters on.
                v = .infoType
                ' The row's centre comes from mml.csn.
                cmdTxt = "INSERT INTO infoPoints (infoName, points, csn, isVisible, lineColor, lineType, lineWidth, infoType , isShowAll ,displayContent) VALUES ('" & _
                    SqlText(.infoName) & "','" & SqlText(.points) & "'," & .csn & ",'" & .isVisible & "'," & .LineColorInt & "," & .lineType & "," & _
                    .lineWidth & "," & v & ",'" & .IsShowAll & "','" & SqlText(.DisplayContent) & "' )"

                ' Returns the helper's result. sn is not written, so the insert leaves it to the
                ' table.
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)


            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMMLine")
        End Try
        Return -1
    End Function
#End Region
    Function GetMMLinesByCentersn(ByVal csn As Integer, ByVal infoType As EnumMapxObjectType, ByVal dbStr As String) As List(Of MMLine)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Connection wrapper. Its Nothing means failure, and an empty list means no
                ' objects.
                Return GetMMLinesByCentersn(csn, infoType, sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLinesByCentersn")
        End Try
        Return Nothing
    End Function
    Function GetMMLinesByCentersn(ByVal csn As Integer, ByVal infoType As EnumMapxObjectType, ByVal sqlConn As SqlConnection) As List(Of MMLine)
        Try
            Dim cmdTxt As String
            ' The enum value converts to Integer for the SQL text.
            Dim v As Integer = infoType
            Dim addWhere As String = " and infoType=" & v
            ' EnumMapxObjectType.all drops the type filter and returns every kind of object for
            ' the centre.
            If infoType = EnumMapxObjectType.all Then addWhere = ""
            ' csn 3 with a type whose value is v gives: select * from infoPoints where csn=3 and
            ' infoType=v. With all, the text ends after csn=3.
            cmdTxt = "select * from infoPoints where csn=" & csn & addWhere
            ' The reader is not checked for Nothing here. r.Read then throws and the catch returns
            ' Nothing, the same outcome as the other list readers.
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetMMLinesByCentersn")
                ' The list is created after the reader opens, so only a successful query yields a
                ' list.
                Dim mList As New List(Of MMLine)
                While r.Read
                    Dim m As MMLine = GetMMLineFromReader(r)
                    If Not m Is Nothing Then
                        mList.Add(m)
                    End If
                End While
                ' Empty when the centre has no objects of that type.
                Return mList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLinesByCentersn")
        End Try
        Return Nothing
    End Function
    Function GetMMLineFromReader(ByVal r As SqlDataReader) As MMLine
        Try
            ' A new MMLine per row.
            Dim mml As New MMLine
            With mml
                ' Only createDate goes through a DbNull helper. isVisible is read directly here,
                ' unlike in the point, road and zone mappers.
                .createDate = isDateDbNull(r, "createDate")
                .csn = r.Item("csn")
                ' infoName and points are taken as stored, without the Trim the point, road and
                ' zone mappers apply.
                .infoName = r.Item("infoName")
                ' The stored integer is converted back to the enum, the reverse of what
                ' InsertMMLine and UpdateMMLineBySn write.
                .infoType = r.Item("infoType")
                .isVisible = r.Item("isVisible")
                ' The colour integer goes into LineColorInt directly rather than through
                ' Color.FromArgb, unlike the other mappers.
                .LineColorInt = r.Item("lineColor")
                .lineType = r.Item("lineType")
                .lineWidth = r.Item("lineWidth")
                .points = r.Item("points")
                .sn = r.Item("sn")
                .IsShowAll = r.Item("IsShowAll")
                .DisplayContent = r.Item("DisplayContent")

            End With
            Return mml
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLineFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value fits inside a '...' literal: "Bob's stop" becomes "Bob''s
    ''' stop". Nothing stays Nothing. Concatenating Nothing gives "", so a Nothing text is written
    ''' as an empty string, not as NULL.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        ' Checking first avoids calling Replace on Nothing, which would throw.
        If value Is Nothing Then Return Nothing
        ' Every single quote is doubled, wherever it sits. A value that is a single quote becomes
        ' two quotes, which inside the surrounding quotes reads back as one.
        Return value.Replace("'", "''")
    End Function
End Class
End Namespace
