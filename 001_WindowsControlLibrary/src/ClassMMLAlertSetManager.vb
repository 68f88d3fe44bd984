' Reads and writes zone alert settings kept in the zoneAlertSet table and in the zoneAlertSetTmp
' staging table, keyed by vsn, zone number and alertSn. Most operations come in pairs. The
' overload taking a connection string opens its own connection, calls the overload taking an open
' IDbConnection, and disposes the connection, so callers can also run several steps on one shared
' connection. Every SELECT joins Zone because row mapping in GetClassFromReader reads
' Zone.ZoneName. Exceptions are caught and logged through ClassMyLog and turned into -1 for writes
' and Nothing for reads.
Imports System.Data
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary.ModuleSql
Imports WindowsControlLibrary.Mapx
''' <summary>
''' Several interface members take a vsn or a zone number where the interface names a flag. Private
''' InterfaceSqlCommon_ forwarders map those members onto DeleteByVsn, GetListByVsn,
''' GetClassByZoneName and GetClassByZoneSn through their Implements clauses.
''' </summary>
Public Class ClassMMLAlertSetManager
    Implements InterfaceSqlCommon(Of ClassZoneAlertSet)

#Region "线路报警参数设置"

    ''' <summary>
    ''' Opens a connection from the connection string, runs the truncate through the connection
    ''' overload and disposes the connection when the Using block ends. Failing to open or run gives
    ''' -1.
    ''' </summary>
    Public Function DeleteZoneAlertSetTmp(dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteZoneAlertSetTmp(sqlCon)
            End Using
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The connection must already be open. The caller keeps ownership of it and closes it.
    ''' </summary>
    Public Function DeleteZoneAlertSetTmp(sqlCon As IDbConnection) As Integer
        Try
            ' Truncate removes every row of the staging table with no vsn or zone condition.
            ' zoneAlertSet itself is not touched.
            Dim cmdTxt = "truncate table zoneAlertSetTmp"
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <param name="ptsn"></param>
    ''' <returns></returns>
    Public Function DeleteZoneAlertSetOldByVsnPtsn(dbStr As String, vsn As Integer, ptsn As Integer) As Integer
        Try
            ' Same open, delegate and dispose pattern as the other connection-string overloads,
            ' with -1 for any failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteZoneAlertSetOldByVsnPtsn(sqlCon, vsn, ptsn)
            End Using
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <param name="ptsn"></param>
    ''' <returns></returns>
    Public Function DeleteZoneAlertSetOldByVsnPtsn(sqlCon As IDbConnection, vsn As Integer, ptsn As Integer) As Integer
        Try
            ' ptsn is compared with the zonesn column. For example, vsn 12 and ptsn 7 delete only
            ' rows where vsn = 12 and zonesn = 7.
            Dim cmdTxt = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn & " AND zonesn = " & ptsn
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    Public Function DeleteByPtsn(dbStr As String, ptsn As Integer) As Integer
        Try
            ' Opens its own connection and delegates, returning -1 on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByPtsn(sqlCon, ptsn)
            End Using
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteByPtsn")
        End Try
        Return -1
    End Function

    Public Function DeleteByPtsn(sqlCon As IDbConnection, ptsn As Integer) As Integer
        Try
            ' There is no vsn condition, so the settings of every vsn for that zone are removed.
            Dim cmdTxt = "delete FROM  zoneAlertSet WHERE   zonesn = " & ptsn
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteByPtsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 根据中心号取得中心下的所有线路参数设置
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="csn"></param>
    ''' <returns></returns>
    Public Function GetZoneAlertSetListByCentersnOld(dbStr As String, csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetZoneAlertSetListByCentersnOld(sqlCon, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function


    Public Function GetZoneAlertSetListByCentersnOld(sqlCon As IDbConnection, csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' The inner join drops alert rows whose zone has no Zone record, and it supplies
            ' ZoneName for mapping. csn filters on the zone's centre, not on a column of the alert
            ' row.
            Dim cmdTxt = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn " &
                "WHERE  Zone.csn =" & csn
            ' False leaves OprState unset. Only the staging-table query passes True.
            Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据中心号取得中心下的所有线路参数设置
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="csn"></param>
    ''' <returns></returns>
    Public Function GetZoneAlertSetListByCentersnVsnOld(dbStr As String, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetZoneAlertSetListByCentersnVsnOld(sqlCon, csn, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function


    Public Function GetZoneAlertSetListByCentersnVsnOld(sqlCon As IDbConnection, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Zones with isshowall = 1 are included for any centre. The parentheses keep the vsn
            ' condition applying to both branches of the or, so the result is this vsn's settings
            ' on the centre's zones plus the shared zones.
            Dim cmdTxt = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn " &
                "WHERE  (Zone.csn =" & csn & " or zone.isshowall=1) and ZoneAlertSet.vsn=" & vsn
            Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetZoneAlertSetListByZoneSnVsnOld(dbStr As String, zoneSn As Integer, vsn As Integer) As ClassZoneAlertSet
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetZoneAlertSetListByZoneSnVsnOld(sqlCon, zoneSn, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function


    Public Function GetZoneAlertSetListByZoneSnVsnOld(sqlCon As IDbConnection, zoneSn As Integer, vsn As Integer) As ClassZoneAlertSet
        Try
            ' Any number of rows may match. Only the first row the reader returns is kept, and
            ' with no ORDER BY the database decides which row that is.
            Dim cmdTxt = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn " &
                "WHERE  Zone.ZoneSN =" & zoneSn & " and ZoneAlertSet.vsn=" & vsn
            Dim aList = GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
            ' A Nothing list from a failed query and an empty list both end as Nothing, so a
            ' caller cannot tell a missing setting from an error.
            If aList IsNot Nothing AndAlso aList.Count > 0 Then
                Return aList.Item(0)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByZoneSnVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetZoneAlertSetListBasic(sqlCon As IDbConnection,
                                             cmdTxt As String,
                                             isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        ' Shared row loop for the list queries. The caller supplies the whole SELECT, which must
        ' return every column GetClassFromReader reads, including zoneName, and also an oprState
        ' column when isContainsOprState is True.
        Try
            Using r As IDataReader = SqlGetReader(sqlCon, cmdTxt, "GetZoneAlertSetListBasic")
                ' When SqlGetReader gives Nothing, the result is Nothing. A query that runs but
                ' matches no rows instead returns an empty list.
                If r Is Nothing Then Return Nothing
                Dim aList = New List(Of ClassZoneAlertSet)
                While r.Read
                    Dim m = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not map come back as Nothing and are
                    ' skipped, so the list can be shorter than the number of rows read.
                    If m IsNot Nothing Then
                        If isContainsOprState Then
                            ' oprState is read here because GetClassFromReader does not map it. A
                            ' failure on this read is not handled per row; it ends the whole call
                            ' with Nothing.
                            m.OprState = r("oprState")
                        End If
                        aList.Add(m)
                    End If
                End While
                Return aList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListBasic")
        End Try
        Return Nothing
    End Function

    Public Function GetZoneAlertSetListTmpOld(dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetZoneAlertSetListTmpOld(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function

    Public Function GetZoneAlertSetListTmpOld(sqlCon As IDbConnection) As List(Of ClassZoneAlertSet)
        Try
            ' Reads the whole staging table with no filter, joined to Zone for ZoneName.
            Dim cmdTxt = "SELECT ZoneAlertSetTmp.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSetTmp ON Zone.ZoneSN = ZoneAlertSetTmp.ZoneSn "
            ' This is the only query that passes True, so the staging rows' oprState values reach
            ' OprState.
            Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, True)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetZoneAlertSetByVsnPtSnOld(dbStr As String, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetZoneAlertSetByVsnPtSnOld(sqlCon, vsn, ptSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CmdGetZoneAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetZoneAlertSetByVsnPtSnOld(sqlCon As IDbConnection, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' Builds the SELECT by string interpolation and has no Try block of its own. Errors while
        ' reading are caught and logged inside GetZoneAlertSetListBasic, which then returns
        ' Nothing.
        Dim cmdTxt = $"SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  
FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn 
 WHERE  ZoneAlertSet.vsn ={vsn} AND ZoneAlertSet.zonesn = {ptSn}"
        Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
    End Function


#Region "General Function AlertProp"
    Public Function GetClassFromReader(r As IDataReader) As ClassZoneAlertSet Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetClassFromReader
        Try
            ' Type is always set to Region, whatever the row holds, while infoType is converted
            ' from the row's own number. Only staytime and IsBusStation go through the DBNull
            ' helpers. A failure on any other column, such as a missing column, is logged and
            ' makes the whole row Nothing.
            Dim result = New ClassZoneAlertSet With {
                .Vsn = r("Vsn"),
                .Type = EnumMapxObjectType.Region,
                .Name = Trim(r("zoneName")),
                .AlertTimeStr = Trim(r("alertTime")),
                .OverSpeed = r("overSpeed"),
                .ZoneIn = r("zonein"),
                .ZoneOut = r("zoneout"),
                .ZoneTimeOutAlert = r("zonetimeoutalert"),
                .ZoneStayTime = isIntDbNull(r, "staytime"),
                .IsZoneSort = r("zonesort"),
                .IsShiGUQU = r("shiguqu"),
                .IsBusStation = isBooleanDbNull(r, "IsBusStation"),
                .AlertToPhone = r("alertToPhone"),
                .PtSn = r("ZoneSn"),
                .AlertSN = r("alertSn"),
                .zoneAlertSetName = r("zoneAlertSetName"),
                .infoType = CType(r("infoType"), Mapx.EnumMapxObjectType),
                .Distance = CDbl(r("Distance"))}
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function

    Public Function Insert(sqlCon As IDbConnection, m As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Insert
        Try
            ' The enum is written as its Integer value, so the column holds the same number that
            ' CType turns back into EnumMapxObjectType in GetClassFromReader.
            Dim infoType = CInt(m.infoType)
            ' Single quotes in AlertTimeStr and zoneAlertSetName are doubled, so text such as a'b
            ' becomes a''b and stays one SQL literal. Other quoted fields are inserted as their
            ' string form, and alertSn is not supplied in the column list.
            Dim cmdTxt = $"INSERT INTO zoneAlertSet  
(alertTime, zonesn, vsn , overspeed,zonein,
zoneout,zonetimeoutalert,zonesort,shiguqu,staytime,
isBusStation,alertToPhone, zoneAlertSetName,infoType,Distance)
VALUES  ('{Replace(m.AlertTimeStr, "'", "''")}',{m.PtSn},{m.Vsn},{m.OverSpeed},'{m.ZoneIn}',
'{m.ZoneOut}',{m.ZoneTimeOutAlert},'{m.IsZoneSort}','{m.IsShiGUQU}',{m.ZoneStayTime},
'{m.IsBusStation}','{m.AlertToPhone}', '{Replace(m.zoneAlertSetName, "'", "''")}',{infoType},{m.Distance})"
            ' Runs the built INSERT on the caller's open connection. Any exception while building
            ' or running it is logged and gives -1.
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function

    Public Function Insert(dbStr As String, t As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Insert
        Try
            ' Opens its own connection for a single insert and delegates, returning -1 on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, m As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Update
        Try
            Dim infoType = CInt(m.infoType)
            ' The row is found by alertSn together with vsn, so a setting changes only under its
            ' own vsn. zonesn and vsn are never rewritten. zoneAlertSetName is trimmed before
            ' quoting, whereas Insert stores it as given.
            Dim cmdTxt = $"
UPDATE zoneAlertSet SET  alertTime = '{Replace(m.AlertTimeStr, "'", "''")}', overspeed={m.OverSpeed},zonein='{m.ZoneIn}',zoneout='{m.ZoneOut}',zonetimeoutalert={m.ZoneTimeOutAlert},
zonesort ='{m.IsZoneSort}' ,shiguqu='{m.IsShiGUQU}',staytime={m.ZoneStayTime},isBusStation='{m.IsBusStation}',alertToPhone='{m.AlertToPhone}' ,
zoneAlertSetName='{Replace(Trim(m.zoneAlertSetName), "'", "''")}',infoType={infoType},Distance={m.Distance}  
WHERE alertSn = {m.AlertSN} and vsn={m.Vsn}"
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, m As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Update
        Try
            ' Opens its own connection and delegates, returning -1 on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, m)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Delete
        Try
            ' Deletes one setting by alertSn alone. The other fields of t play no part.
            Dim cmdTxt = "delete FROM  zoneAlertSet WHERE  alertSn = " & t.AlertSN
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassZoneAlertSet) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).Delete
        Try
            ' Opens its own connection and delegates, returning -1 on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's DeleteByFlag with a vsn is carried out as DeleteByVsn on a newly opened
    ''' connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vsn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVsn(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function

    Public Function DeleteByVsn(sqlCon As IDbConnection, vsn As Integer) As Integer
        Try
            ' Removes the setting of every zone for this vsn.
            Dim cmdTxt = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function

    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, vsn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZoneAlertSet).DeleteByFlag
        ' Exposes DeleteByVsn as the interface's connection-based DeleteByFlag.
        Return DeleteByVsn(sqlCon, vsn)
    End Function

    Public Function GetListBy(dbStr As String, vsn As Integer, csn As Integer, infoType As EnumMapxObjectType) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, vsn, csn, infoType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListBy")
        End Try
        Return Nothing
    End Function


    Public Function GetListBy(sqlCon As IDbConnection, vsn As Integer, csn As Integer, infoType As EnumMapxObjectType) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn "

            ' A value of -1 for vsn or csn, and EnumMapxObjectType.all for infoType, each mean no
            ' filter on that field. Each active filter adds one condition.
            Dim filters As New List(Of String)
            If vsn <> -1 Then
                filters.Add($" ZoneAlertSet.vsn={vsn} ")
            End If
            If csn <> -1 Then
                filters.Add($" Zone.csn={csn} ")
            End If
            If infoType <> EnumMapxObjectType.all Then
                Dim e1 = CInt(infoType)
                filters.Add($" ZoneAlertSet.infoType={e1} ")
            End If
            ' Conditions are joined with and, and each condition carries its own surrounding
            ' spaces so the keyword stays separated. vsn 5, csn -1 and infoType all give where
            ' ZoneAlertSet.vsn=5. Adding csn 2 gives where  ZoneAlertSet.vsn=5 and  Zone.csn=2.
            ' With all three at their no-filter values, no where is written and every joined
            ' setting is returned.
            cmdTxt = $" {cmdTxt} {IIf(filters.Count > 0, "where", "")} {String.Join("and", filters)} "
            Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListByVsn(dbStr As String, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVsn(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(dbStr As String, vsn As Integer) As List(Of ClassZoneAlertSet) Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetListByFlag
        ' Exposes GetListByVsn as the interface's connection-string GetListByFlag taking an
        ' Integer.
        Return GetListByVsn(dbStr, vsn)
    End Function

    Public Function GetListByVsn(sqlCon As IDbConnection, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Returns the settings of every zone for one vsn, with each zone's name from the join.
            Dim cmdTxt = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN  " &
                "FROM  Zone INNER JOIN   ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn " &
                "WHERE   ZoneAlertSet.vsn=" & vsn
            Return GetZoneAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, vsn As Integer) As List(Of ClassZoneAlertSet) Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetListByFlag
        ' Exposes GetListByVsn as the interface's connection-based GetListByFlag taking an
        ' Integer.
        Return GetListByVsn(sqlCon, vsn)
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassZoneAlertSet) Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassZoneAlertSet) Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The interface's GetClassByFlag with a String is treated as a zone name and answered by
    ''' GetClassByZoneName on a newly opened connection.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, zoneName As String) As ClassZoneAlertSet Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByZoneName(sqlCon, zoneName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CmdGetZoneAlertSetByZoneName")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByZoneName(sqlCon As IDbConnection, zoneName As String) As ClassZoneAlertSet
        Try
            ' The zone name is matched exactly after its quotes are doubled. select * returns the
            ' columns of both joined tables, including zoneName, which mapping needs.
            Dim cmdTxt = "select * from zoneAlertSet  INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn " + "WHERE     zone.zoneName =  '" + Replace(zoneName, "'", "''") + "'"
            Using r As IDataReader = SqlGetReader(sqlCon, cmdTxt, "")
                ' Rows that map to Nothing are passed over until one maps, and that first mapped
                ' row is returned. If none maps, the result is Nothing.
                While r.Read()
                    Dim t As ClassZoneAlertSet = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        Return t
                    End If
                End While
                Return Nothing
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CmdGetZoneAlertSetByZoneName")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, zoneName As String) As ClassZoneAlertSet Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetClassByFlag
        ' Exposes GetClassByZoneName as the interface's connection-based GetClassByFlag taking a
        ' String.
        Return GetClassByZoneName(sqlCon, zoneName)
    End Function

    Public Function GetClassByZoneSn(dbStr As String, zoneSn As Integer) As ClassZoneAlertSet
        Try
            ' Opens its own connection and delegates, returning Nothing on failure.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByZoneSn(sqlCon, zoneSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CmdGetZoneAlertSetByZoneSn")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(dbStr As String, zoneSn As Integer) As ClassZoneAlertSet Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetClassByFlag
        ' Exposes GetClassByZoneSn as the interface's connection-string GetClassByFlag taking an
        ' Integer.
        Return GetClassByZoneSn(dbStr, zoneSn)
    End Function

    Public Function GetClassByZoneSn(sqlCon As IDbConnection, zoneSn As Integer) As ClassZoneAlertSet
        Try
            ' Unlike GetZoneAlertSetListByZoneSnVsnOld, this query has no vsn condition. The first
            ' mappable row for the zone is returned, whichever vsn it belongs to.
            Dim cmdTxt = "select * from zoneAlertSet  INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn " _
                & "WHERE    zoneAlertSet.zoneSn =  " & zoneSn
            Using r As IDataReader = SqlGetReader(sqlCon, cmdTxt, "")
                While r.Read()
                    Dim t As ClassZoneAlertSet = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        Return t
                    End If
                End While
                Return Nothing
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CmdGetZoneAlertSetByZoneSn")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, zoneSn As Integer) As ClassZoneAlertSet Implements InterfaceSqlCommon(Of ClassZoneAlertSet).GetClassByFlag
        ' Exposes GetClassByZoneSn as the interface's connection-based GetClassByFlag taking an
        ' Integer.
        Return GetClassByZoneSn(sqlCon, zoneSn)
    End Function
#End Region
#End Region

End Class
