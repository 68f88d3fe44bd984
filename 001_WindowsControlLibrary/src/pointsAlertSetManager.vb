' Reads and writes per-point alert settings held in the pointsAlertSet table and its staging table
' pointsAlertSetTmp, returning them as ClassZoneAlertSet objects. Nearly every operation comes as
' a pair: the overload taking a connection string opens a connection, delegates to the overload
' taking an open IDbConnection, and disposes the connection when done. The connection overloads
' build SQL text and run it through SqlExecuteNonQuery or SqlGetReader. Every read funnels through
' GetPointAlertSetListBasic, which maps each row with GetPointMoveAlertPropertyFromReaderOld.
' Errors are logged as Critical and surface as -1 from writes and Nothing from reads, so callers
' must check for both.
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql

Public Class pointsAlertSetManager

    ''' <summary>
    ''' Returns whatever the connection overload returns. If the connection cannot be created or
    ''' opened, the error is logged and -1 is returned, so a -1 may come from either level.
    ''' </summary>
    Public Function DeletePointAlertSetTmp(ByVal dbStr As String) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                ' The connection is already open here. The connection overloads never open it
                ' themselves, so callers passing their own IDbConnection must open it first.
                result = DeletePointAlertSetTmp(sqlCn)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Empties the staging table completely; no filter is applied. Any exception from the command
    ''' is logged and turned into -1.
    ''' </summary>
    Public Function DeletePointAlertSetTmp(ByVal sqlCon As IDbConnection) As Integer
        Dim result As Integer
        Try
            Dim cmdText As String = "truncate table pointsAlertSetTmp"
            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for the staging-table read and returns Nothing if opening fails or the
    ''' inner read fails.
    ''' </summary>
    Public Function CmdGetPointAlertSetTmpOld(ByVal dbStr As String) As List(Of ClassZoneAlertSet)
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                Dim l As List(Of ClassZoneAlertSet) = CmdGetPointAlertSetTmpOld(sqlCn)
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "CmdGetPointAlertSetTmpOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins on points so every row carries the ptName the mapper needs. Staging rows without a
    ''' matching point are dropped by the inner join. This is the only call site that passes True,
    ''' so only these results get OprState filled from the oprState column. There is no Try here
    ''' because GetPointAlertSetListBasic catches and logs its own errors.
    ''' </summary>
    Public Function CmdGetPointAlertSetTmpOld(ByVal sqlCon As IDbConnection) As List(Of ClassZoneAlertSet)
        Dim cmdText As String = "SELECT pointsAlertSetTmp.*, points.ptName  FROM  pointsAlertSetTmp INNER JOIN  points ON pointsAlertSetTmp.ptsn = points.ptsn"
        Return GetPointAlertSetListBasic(sqlCon, cmdText, True)

    End Function
    ''' <summary>
    ''' Connection-string wrapper for deleting one vehicle/point pair; returns -1 on any failure.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsnPtsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                result = DeletePointAlertSetOldByVsnPtsn(sqlCn, vsn, ptsn)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the settings for one vsn and ptsn pair from the main table only; the staging table
    ''' is untouched. Both values are Integers and are concatenated straight into the SQL. If no row
    ''' matches, the statement simply affects nothing.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsnPtsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal ptsn As Integer) As Integer
        Dim result As Integer
        Try


            Dim cmdText As String
            cmdText = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn & " AND ptsn = " & ptsn

            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for deleting every setting of a vsn.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsn(ByVal dbStr As String, ByVal vsn As Integer) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                result = DeletePointAlertSetOldByVsn(sqlCn, vsn)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes every point alert setting of the given vsn, whatever the point. This is a wider
    ''' delete than DeletePointAlertSetOldByVsnPtsn.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As Integer
        Dim result As Integer
        Try

            Dim cmdText As String
            cmdText = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn


            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the insert; -1 means the connection or the insert failed.
    ''' </summary>
    Public Function InsertPointAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                result = InsertPointAlertSetOld(sqlCn, m)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "InsertPointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds one row to pointsAlertSet from m. alertSn is not in the column list, so the row's
    ''' alertSn is not taken from m; use a read afterwards if it is needed.
    ''' </summary>
    Public Function InsertPointAlertSetOld(ByVal sqlCon As IDbConnection, ByVal m As ClassZoneAlertSet) As Integer
        Dim result As Integer
        Try
            Dim cmdText As String
            ' Only AlertTimeStr has its apostrophes doubled. Boolean properties are concatenated
            ' inside quotes as their VB string form, for example 'True' or 'False'. Numeric
            ' properties go in unquoted.
            cmdText = "INSERT INTO pointsAlertSet  (alertTime, alertDistance, ptsn, vsn , overspeed , TimeOutAlert ,  staytime, alertToPhone ,zoneIn , zoneOut ,ZoneSort ,ShiGuQu ,isBusStation) " & _
                "VALUES  ('" & Replace(m.AlertTimeStr, "'", "''") & "'," & m.Distance & "," & m.PtSn & "," & m.Vsn & "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & m.ZoneStayTime & ",'" & m.AlertToPhone & "' , '" & m.ZoneIn & "','" & m.ZoneOut & "','" & m.IsZoneSort & "','" & m.IsShiGUQU & "','" & m.IsBusStation & "')"


            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result

        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "InsertPointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the update.
    ''' </summary>
    Public Function UpdatePointAlertSetOld(ByVal dbStr As String, ByVal m As ClassZoneAlertSet) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                result = UpdatePointAlertSetOld(sqlCn, m)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every setting column of an existing row but leaves ptsn unchanged. The row is
    ''' located by both AlertSN and Vsn. If m.Vsn differs from the stored row's vsn, nothing is
    ''' updated.
    ''' </summary>
    Public Function UpdatePointAlertSetOld(ByVal sqlCon As IDbConnection, ByVal m As ClassZoneAlertSet) As Integer
        Dim result As Integer
        Try
            Dim cmdText As String
            ' The column values follow the same quoting as the insert: only alertTime is escaped,
            ' and booleans are written as quoted True/False text.
            cmdText = "UPDATE pointsAlertSet SET alertDistance = " & m.Distance & ", " & _
            "alertTime = '" & Replace(m.AlertTimeStr, "'", "''") & "', overspeed =" & m.OverSpeed & ",TimeOutAlert=" & m.ZoneTimeOutAlert & ",staytime=" & m.ZoneStayTime & ",alertToPhone='" & m.AlertToPhone & "' ,zoneIn='" & m.ZoneIn & "' ,zoneOut='" & m.ZoneOut & "', ZoneSort='" & m.IsZoneSort & "' ,ShiGuQu='" & m.IsShiGUQU & "' ,isBusStation='" & m.IsBusStation & "' WHERE alertSn = " & m.AlertSN & " and vsn=" & m.Vsn
            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper; returns Nothing on failure.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnVsnOld(ByVal dbStr As String, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                Dim l As List(Of ClassZoneAlertSet) = GetPointAlertSetListByCentersnVsnOld(sqlCn, csn, vsn)
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects the settings of one vehicle, limited to points belonging to center csn. The center
    ''' filter is on points.csn, so the join is needed for filtering as well as for ptName.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnVsnOld(ByVal sqlCon As IDbConnection, ByVal csn As Integer, ByVal vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdText As String
            cmdText = "SELECT pointsAlertSet.*, points.ptName  FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn WHERE     points.csn = " & csn & " and pointsAlertSet.vsn=" & vsn
            Return GetPointAlertSetListBasic(sqlCon, cmdText, False)
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for reading all settings of one point.
    ''' </summary>
    Public Function GetListByPointSn(ByVal dbStr As String, ByVal ptsn As Integer) As List(Of ClassZoneAlertSet)
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                Dim l As List(Of ClassZoneAlertSet) = GetListByPointSn(sqlCn, ptsn)
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetListByPointSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the settings of every vehicle for a single point.
    ''' </summary>
    Public Function GetListByPointSn(ByVal sqlCon As IDbConnection, ByVal ptsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdText As String
            ' points.* is selected alongside pointsAlertSet.*, so ptsn appears twice. The join
            ' condition makes both copies equal, so whichever one the reader resolves by name
            ' gives the same number.
            cmdText = String.Format("SELECT     pointsAlertSet.* ,points.* " & vbCrLf & _
                                "FROM         pointsAlertSet INNER JOIN " & vbCrLf & _
                      "                      points ON pointsAlertSet.ptsn = points.ptsn  WHERE     pointsAlertSet.ptsn ={0} ", ptsn)
            Return GetPointAlertSetListBasic(sqlCon, cmdText, False)
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetListByPointSn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string wrapper for the per-center read.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnOld(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                Dim l As List(Of ClassZoneAlertSet) = GetPointAlertSetListByCentersnOld(sqlCn, csn)
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every vehicle's settings for all points of center csn.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnOld(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdText As String
            cmdText = "SELECT pointsAlertSet.*, points.ptName  FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn WHERE     points.csn = " & csn
            Return GetPointAlertSetListBasic(sqlCon, cmdText, False)
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string wrapper for the vehicle/point read.
    ''' </summary>
    Public Function CmdGetPointAlertSetByVsnPtSnOld(ByVal dbStr As String, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                Dim l As List(Of ClassZoneAlertSet) = CmdGetPointAlertSetByVsnPtSnOld(sqlCn, vsn, ptSn)
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "CmdGetPointAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Usually returns zero or one element, but the code returns a list, so it does not rely on the
    ''' pair being unique. There is no Try here; the shared reader method catches its own errors.
    ''' </summary>
    Public Function CmdGetPointAlertSetByVsnPtSnOld(ByVal sqlCon As IDbConnection, ByVal vsn As Integer, ByVal ptSn As Integer) As List(Of ClassZoneAlertSet)
        Dim cmdText As String
        cmdText = "SELECT pointsAlertSet.*, points.ptName  FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn WHERE  pointsAlertSet.vsn = " & vsn & " AND pointsAlertSet.ptsn = " & ptSn
        Return GetPointAlertSetListBasic(sqlCon, cmdText, False)
    End Function

    ''' <summary>
    ''' Note the parameter order: csn comes before the connection string, unlike the other wrappers.
    ''' </summary>
    Public Function CmdDeletePointByPointNameOld(ByVal csn As Integer, ByVal dbStr As String, ByVal ptName As String) As Integer
        Dim result As Integer
        Try

            Using sqlCn As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCn.Open()
                result = CmdDeletePointByPointNameOld(csn, sqlCn, ptName)
                Return result
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes a point by name within center csn together with its alert settings. If several
    ''' points in that center share the name, all of them and all of their settings are removed.
    ''' </summary>
    Public Function CmdDeletePointByPointNameOld(ByVal csn As Integer, ByVal sqlCon As IDbConnection, ByVal ptName As String) As Integer
        Dim result As Integer
        Try


            Dim cmdText As String = String.Empty
            ' The alert settings are deleted first, through a join on the name and center, so no
            ' pointsAlertSet row is left pointing at a point that has been removed.
            cmdText = "DELETE FROM pointsAlertSet   FROM pointsAlertSet  INNER JOIN  points ON points.ptsn = pointsAlertSet.ptsn WHERE points.ptName = '" & Replace(ptName, "'", "''") & "' and points.csn = " & csn

            ' The row count from this first delete is discarded. The two statements run without a
            ' transaction: if the second one fails, the settings are already gone and -1 is still
            ' returned.
            SqlExecuteNonQuery(sqlCon, cmdText)
            cmdText = "delete FROM points  WHERE (ptName = '" & Replace(ptName, "'", "''") & "') AND (csn = " & csn & ")"


            ' The returned count covers only the rows removed from points.
            result = SqlExecuteNonQuery(sqlCon, cmdText)
            Return result


        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Runs a SELECT and maps each row. The query must supply every column the mapper reads,
    ''' including ptName. When isContainsOprState is True, it must also supply oprState. A query
    ''' with no rows gives an empty list, not Nothing. Nothing means the reader could not be
    ''' obtained or an exception escaped the loop.
    ''' </summary>
    Public Function GetPointAlertSetListBasic(ByVal sqlCon As IDbConnection, ByVal cmdTxt As String, ByVal isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try


            Using reader As IDataReader = SqlGetReader(sqlCon, cmdTxt, "GetPointAlertSetListBasic")
                ' SqlGetReader signals failure with Nothing instead of throwing, so this check
                ' stops the Read call below from failing.
                If reader Is Nothing Then
                    Return Nothing
                End If
                Dim l As New List(Of ClassZoneAlertSet)
                While reader.Read()
                    Dim p As ClassZoneAlertSet = GetPointMoveAlertPropertyFromReaderOld(reader)
                    ' Rows the mapper rejects are skipped without notice. For example, if 3 rows
                    ' come back and one has a NULL alertDistance, the list holds 2 items.
                    If p IsNot Nothing Then
                        If isContainsOprState Then
                            ' Reads the value as a Byte before converting it to the enum. If the
                            ' column is missing or NULL, the exception skips past the loop, and
                            ' the whole call returns Nothing rather than a partial list.
                            p.OprState = CType(CByte(reader("oprState")), EnumDatabaseOprState)
                        End If
                        l.Add(p)
                    End If
                End While
                Return l
            End Using
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointAlertSetListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one ClassZoneAlertSet from the reader's current row, with Type always set to Point.
    ''' Any cast failure is logged and turns into Nothing, which GetPointAlertSetListBasic treats as
    ''' a row to skip.
    ''' </summary>
    Public Function GetPointMoveAlertPropertyFromReaderOld(ByVal r As IDataReader) As ClassZoneAlertSet
        Try
            Dim p As New ClassZoneAlertSet
            With p
                .Vsn = CInt(r("vsn"))
                .Type = Mapx.EnumMapxObjectType.Point
                ' ptName comes from the joined points table. Every query in this class selects it,
                ' either explicitly or through points.*.
                .Name = Trim(CStr(r("ptName")))
                ' Direct casts such as CDbl, CInt, CStr and CBool throw on a DBNull column, so any
                ' NULL in these columns makes the row rejected.
                .Distance = CDbl(r("alertDistance"))
                .AlertTimeStr = Trim(CStr(r("alertTime")))
                .OverSpeed = CInt(r("overSpeed"))
                ' timeoutalert, staytime and IsBusStation go through helpers that take the column
                ' name instead of a direct cast. These helpers are the only path here meant for
                ' possibly NULL columns.
                .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .AlertToPhone = CBool(r("alertToPhone"))
                .ZoneIn = CBool(r("zonein"))
                .ZoneOut = CBool(r("zoneout"))
                .IsZoneSort = CBool(r("zonesort"))
                .IsShiGUQU = CBool(r("shiguqu"))
                .IsBusStation = isBooleanDbNull(r, "IsBusStation")
                .PtSn = CInt(r("ptsn"))
                ' alertSn is read last. It is the key that UpdatePointAlertSetOld needs, together
                ' with Vsn.
                .AlertSN = CInt(r("alertSn"))
            End With
            Return p
        Catch oException As Exception
            CommonDll.ClassMyLog.WriteException(oException, System.Diagnostics.TraceEventType.Critical, "GetPointMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function

End Class
