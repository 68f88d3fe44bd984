' Reads and writes road alert settings held in the roadAlertSet table and its roadAlertSetTmp
' staging table, building each statement as SQL text. Most operations come in pairs: the overload
' taking a connection string opens its own connection, delegates to the overload taking an open
' IDbConnection, and lets Using dispose the connection even after the Return. This lets callers
' run several calls on one open connection. Every read goes through GetRoadAlertSetListBasic,
' which turns each row into a ClassZoneAlertSet via GetRoadMoveAlertPropertyFromReaderOld. Errors
' are logged through ClassMyLog and become -1 for writes or Nothing for reads instead of being
' rethrown.
Imports CommonDll
Imports NetLibrary
Imports System.Data

Public Class ClassRoadAlertSetManager

    ''' <summary>
    ''' Failures in GetIDbConntion or Open are caught here, so the caller sees the same -1 as a
    ''' failed statement and cannot tell the two apart.
    ''' </summary>
    Function DeleteRoadAlertSetTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteRoadAlertSetTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function

    Function DeleteRoadAlertSetTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            ' Truncate empties the whole staging table, with no filter, before it is refilled.
            Dim cmdText As String = "truncate table roadAlertSetTmp"
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function

    Function DeleteRoadAlertSetOldByVsnPtsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteRoadAlertSetOldByVsnPtsn(sqlCon, vsn, ptsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    Function DeleteRoadAlertSetOldByVsnPtsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Try
            ' vsn and ptsn are Integers, so they concatenate as plain numeric literals. For
            ' example, vsn 5 and ptsn 12 give "WHERE vsn = 5 AND roadsn = 12". The ptsn argument
            ' is matched against the roadsn column.
            Dim cmdText As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn & " AND roadsn = " & ptsn
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    '删除Road警戒设置
    Function DeleteRoadAlertSetOldByVsn(ByVal dbStr As String, ByVal vsn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteRoadAlertSetOldByVsn(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    '删除Old Road警戒设置
    Function DeleteRoadAlertSetOldByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As Integer
        Try
            ' Unlike DeleteRoadAlertSetOldByVsnPtsn, this removes the rows for the vsn on every
            ' road.
            Dim cmdText As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function

    Function InsertRoadAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertRoadAlertSetOld(sqlCon, m)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function

    Function InsertRoadAlertSetOld(ByVal sqlCon As IDbConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' The two text fields have each single quote doubled, so a phone value a'b is written
            ' as 'a''b' and stays inside its literal. The numeric fields are appended as they are.
            ' alertSn is not in the column list, so its value comes from the table definition.
            Dim cmdText As String = "INSERT INTO roadAlertSet " & _
                    " (alertTime, alertDistance, roadsn, vsn , overspeed, TimeOutAlert ,staytime,alertToPhone)" & _
                    " VALUES " & _
                    " ('" & Replace(m.AlertTimeStr, "'", "''") & "'," & m.Distance & "," & m.PtSn & "," & m.Vsn & _
                     "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & _
                    m.ZoneStayTime & ",'" & Replace(m.AlertToPhone, "'", "''") & "')"
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the update; -1 means either the connection or the statement
    ''' failed.
    ''' </summary>
    Function UpdateRoadAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateRoadAlertSetOld(sqlCon, m)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function

    Function UpdateRoadAlertSetOld(ByVal sqlCon As IDbConnection, ByVal m As ClassZoneAlertSet) As Integer
        Try
            ' The row is matched on both alertSn and vsn, so an AlertSN with the wrong Vsn updates
            ' nothing. roadsn is not in the SET list, which means an update cannot move a setting
            ' to another road.
            Dim cmdText As String = "UPDATE roadAlertSet SET alertDistance = " & m.Distance & ", " & _
                        "alertTime = '" & Replace(m.AlertTimeStr, "'", "''") & "', " & _
                        "overspeed=" & m.OverSpeed & "," & _
                        "TimeOutAlert=" & m.ZoneTimeOutAlert & "," & _
                        "staytime=" & m.ZoneStayTime & "," & _
                        "alertToPhone='" & Replace(m.AlertToPhone, "'", "''") & "'" & _
                        " WHERE alertSn = " & m.AlertSN & " and vsn= " & m.Vsn
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Maps the current reader row without advancing it, so the caller must already have called
    ''' Read.
    ''' </summary>
    Public Function GetRoadMoveAlertPropertyFromReaderOld(ByVal r As IDataReader) As ClassZoneAlertSet
        Try
            ' Type is always set to Line whatever the row holds. RoadName is read from the row, so
            ' every query passed through here must select ROAD.RoadName or ROAD.*. Only
            ' timeoutalert and staytime go through isIntDbNull. A DBNull in any other mapped
            ' column makes the cast throw, and the method then logs and returns Nothing.
            Dim m As New ClassZoneAlertSet() With {.Vsn = r!Vsn,
                                                   .Type = Mapx.EnumMapxObjectType.Line,
                                                   .Name = Trim(r!RoadName),
                                                   .Distance = r!alertDistance,
                                                   .AlertTimeStr = Trim(r!alertTime),
                                                   .OverSpeed = r!overSpeed,
                                                   .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert"),
                                                   .ZoneStayTime = isIntDbNull(r, "staytime"),
                                                   .AlertToPhone = r!alertToPhone,
                                                   .PtSn = r!RoadSn,
                                                   .AlertSN = r!alertSn}
            Return m
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns Nothing when the reader cannot be obtained or an exception occurs. A query that
    ''' matches no rows returns an empty list instead, so callers can tell failure from no data.
    ''' </summary>
    Public Function GetRoadAlertSetListBasic(ByVal sqlCon As IDbConnection, ByVal cmdTxt As String, ByVal isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As IDataReader = SqlGetReader(sqlCon, cmdTxt, "GetRoadAlertSetListBasic")
                If r Is Nothing Then
                    Return Nothing
                Else
                    Dim ms As New List(Of ClassZoneAlertSet)
                    ' A row whose mapping returned Nothing is left out, so the list can be shorter
                    ' than the row count without any signal beyond the log entry.
                    While r.Read
                        Dim m As ClassZoneAlertSet = GetRoadMoveAlertPropertyFromReaderOld(r)
                        If Not m Is Nothing Then
                            ' Only GetRoadAlertSetTmpListOld passes True, because the oprState
                            ' column is read only from the staging table's rows.
                            If isContainsOprState Then
                                ' The raw column value is cast to EnumDatabaseOprState, so any
                                ' number the column holds is accepted, even one the enum does not
                                ' name.
                                m.OprState = CType(r!oprState, EnumDatabaseOprState)
                            End If
                            ms.Add(m)
                        End If
                    End While
                    Return ms
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the road lookup; returns Nothing when the connection fails.
    ''' </summary>
    Public Function GetListByRoadsn(ByVal dbStr As String, ByVal roadSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByRoadsn(sqlCon, roadSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListByRoadsn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByRoadsn(ByVal sqlCon As IDbConnection, ByVal roadSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' Selecting ROAD.* supplies the RoadName column that the mapper needs. With roadSn 7,
            ' the filter becomes "RoadAlertSet.RoadSn = 7". The query returns every vsn's settings
            ' on that road.
            Dim cmdTxt As String = String.Format("SELECT     RoadAlertSet.*, ROAD.* " & vbCrLf & _
                                      "FROM         RoadAlertSet INNER JOIN" & vbCrLf & _
                                      "                      ROAD ON RoadAlertSet.RoadSn = ROAD.RoadSn" & vbCrLf & _
                                      "WHERE     (RoadAlertSet.RoadSn = {0}) ", roadSn)
            Return GetRoadAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListByRoadsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the center-and-vsn lookup.
    ''' </summary>
    Public Function GetRoadAlertSetListByCentersnVsnOld(ByVal dbStr As String, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetRoadAlertSetListByCentersnVsnOld(sqlCon, csn, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetRoadAlertSetListByCentersnVsnOld(ByVal sqlCon As IDbConnection, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            ' The center filter is on ROAD.CSN. Because of the inner join, settings whose RoadSn
            ' has no ROAD row never appear.
            Dim cmdTxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
                 " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
                 " WHERE  " & _
                 " ROAD.CSN = " & csn & " and RoadAlertSet.vsn=" & vsn
            Return GetRoadAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetRoadAlertSetListByCentersnOld(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetRoadAlertSetListByCentersnOld(sqlCon, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same as the center-and-vsn query without the vsn filter, so it returns the settings of every
    ''' vsn on the center's roads.
    ''' </summary>
    Public Function GetRoadAlertSetListByCentersnOld(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
                    " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
                    " WHERE  " & _
                    " ROAD.CSN = " & csn
            Return GetRoadAlertSetListBasic(sqlCon, cmdTxt, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the staging-table read.
    ''' </summary>
    Public Function GetRoadAlertSetTmpListOld(ByVal dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetRoadAlertSetTmpListOld(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function

    Public Function GetRoadAlertSetTmpListOld(ByVal sqlCon As IDbConnection) As List(Of ClassZoneAlertSet)
        Try
            ' Reads the whole staging table with no filter. The inner join drops staged rows whose
            ' road is missing from ROAD.
            Dim cmdTxt As String = "SELECT RoadAlertSetTmp.* , ROAD.RoadName " & _
                     " FROM ROAD INNER JOIN RoadAlertSetTmp ON ROAD.RoadSn = RoadAlertSetTmp.RoadSn"
            ' True makes each item's OprState come from the staging row's oprState column.
            Return GetRoadAlertSetListBasic(sqlCon, cmdTxt, True)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form; the Try here covers only opening the connection, since the inner
    ''' call handles its own query errors.
    ''' </summary>
    Public Function CmdGetRoadAlertSetByVsnOld(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetRoadAlertSetByVsnOld(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetRoadAlertSetByVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetRoadAlertSetByVsnOld(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        ' This overload has no Try of its own. Its only failure handling is inside
        ' GetRoadAlertSetListBasic, which returns Nothing.
        Dim cmdText As String = "Select  RoadAlertSet.* , ROAD.RoadName " & _
                                " FROM   ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn " & _
                                " WHERE  RoadAlertSet.vsn = " & vsn
        Return GetRoadAlertSetListBasic(sqlCon, cmdText, False)
    End Function

    ''' <summary>
    ''' Connection-string form of the vsn-and-road lookup.
    ''' </summary>
    Public Function CmdGetRoadAlertSetByVsnPtSnOld(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetRoadAlertSetByVsnPtSnOld(sqlCon, vsn, ptSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetRoadAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetRoadAlertSetByVsnPtSnOld(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' The parameter ptSn is matched against RoadAlertSet.roadsn, the same pairing
        ' DeleteRoadAlertSetOldByVsnPtsn uses. A caller can therefore read exactly the rows that
        ' delete would remove.
        Dim cmdText As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
                                " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
                                " WHERE  RoadAlertSet.vsn = " & vsn & " AND RoadAlertSet.roadsn = " & ptSn
        Return GetRoadAlertSetListBasic(sqlCon, cmdText, False)
    End Function



End Class
