' Reads, inserts, updates and deletes map line records in the road table, and reads or truncates
' the roadTmp table. Most operations come in pairs. One overload takes a connection string, opens
' a connection inside a Using block and hands it to a twin overload that takes an already open
' IDbConnection, so several calls can share one connection. Every row is turned into an MMLine by
' GetRoadFromReader. Failures are logged through WriteException rather than thrown: readers return
' Nothing, and writers return -1 (or -2 for the rejections explained below).
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog

Public Class ClassRoadManager

    ''' <summary>
    ''' 从数据库中读取线路
    ''' </summary>
    Function CmdGetAll(dbStr As String) As List(Of Mapx.MMLine)
        Try
            ' The Using block disposes the connection even when the inner overload returns from
            ' inside it; a failure to open is logged here and turned into Nothing.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetAll(sqlCon)

            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetAll")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works on a connection the caller has already opened and leaves it open. Rows that
    ''' GetRoadFromReader cannot map come back as Nothing and are skipped, so the list may be
    ''' shorter than the row count.
    ''' </summary>
    Function CmdGetAll(sqlCon As IDbConnection) As List(Of Mapx.MMLine)

        Try
            Dim sql As String = "select * FROM road"

            Using sqlre As IDataReader = SqlGetReader(sqlCon, sql, "CmdGetAll")
                ' A Nothing reader is reported as Nothing, not as an empty list, so callers can
                ' tell a failed query from a table with no rows.
                If sqlre Is Nothing Then
                    Return Nothing
                End If

                Dim mmLnList As New List(Of Mapx.MMLine)
                Dim mmln As Mapx.MMLine
                While sqlre.Read
                    mmln = GetRoadFromReader(sqlre)
                    If mmln IsNot Nothing Then
                        mmLnList.Add(mmln)
                    End If

                End While

                Return mmLnList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetAll")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 删除线路
    ''' </summary>
    Function CmdDeleteLineByLineNameOld(csn As Integer, dbStr As String, roadName As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdDeleteLineByLineNameOld(csn, sqlCon, roadName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdDeleteLineByLineNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every road row with this name within the configuration csn. Single quotes in the
    ''' name are doubled so the name stays one SQL string literal; for example O'Hare becomes
    ''' 'O''Hare'. Returns what SqlExecuteNonQuery returns, and -1 if an exception is logged. The
    ''' log tag is CmdLnDel.
    ''' </summary>
    Function CmdDeleteLineByLineNameOld(csn As Integer, sqlCon As IDbConnection, roadName As String) As Integer
        Try
            Dim strSQL As String = String.Empty
            strSQL = "delete FROM road  WHERE (roadname = '" & Replace(roadName, "'", "''") & "') AND (csn = " & csn & ")"

            Return SqlExecuteNonQuery(sqlCon, strSQL)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdLnDel")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 更新线路
    ''' </summary>
    Function CmdUpdateLineOld(csn As Integer, mline As Mapx.MMLine, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdUpdateLineOld(csn, mline, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Looks up the stored row by roadSn and csn first, so that an incoming line without points
    ''' keeps the points already saved.
    ''' </summary>
    Function CmdUpdateLineOld(csn As Integer, mline As Mapx.MMLine, sqlCon As IDbConnection) As Integer
        Try

            Dim strSQL As String = "SELECT * FROM ROAD  WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"

            ' roadLast starts as a fresh MMLine, so when no row matches it stays that empty object
            ' and the -2 branch below is not taken; -2 comes back only when the last matching row
            ' failed to map.
            Dim roadLast As New Mapx.MMLine
            Using sqlre As IDataReader = SqlGetReader(sqlCon, strSQL, "")
                While sqlre.Read
                    roadLast = GetRoadFromReader(sqlre)
                End While
            End Using
            If roadLast Is Nothing Then
                Return -2
            End If

            ' An empty points string means the caller did not edit the geometry, so the stored
            ' RoadPoints value is written back unchanged.
            If mline.points.Length = 0 Then

                mline.points = roadLast.points
            End If

            ' Booleans are concatenated as their VB text (True or False) inside quotes. The colour
            ' is written from LineColorInt, while CmdSaveLineOld writes lineColor.ToArgb.
            strSQL = "update ROAD set RoadPoints='" & Replace(mline.points, "'", "''") & "' , RoadName='" & Replace(mline.infoName, "'", "''") & "' ,  isVisible='" & mline.isVisible & "', lineColor=" & mline.LineColorInt & ", lineType=" & mline.lineType & ", lineWidth=" & mline.lineWidth & " , isShowAll='" & mline.IsShowAll & "' , displayContent='" & Replace(mline.DisplayContent, "'", "''") & "' WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"

            Return SqlExecuteNonQuery(sqlCon, strSQL)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 添加一条线路
    ''' </summary>
    Function CmdSaveLineOld(csn As Integer, mline As Mapx.MMLine, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdSaveLineOld(csn, mline, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try

        Return -1
    End Function


    ''' <summary>
    ''' Returns -2 when the name is blank after trimming or already exists for this csn, the row
    ''' count when the insert succeeds, and -1 otherwise.
    ''' </summary>
    Function CmdSaveLineOld(csn As Integer, mline As Mapx.MMLine, sqlCon As IDbConnection) As Integer
        Try

            Dim lRes As Integer = 0

            If Trim(mline.infoName).Length = 0 Then
                Return -2
            End If

            '名字是否已存在
            Dim strSQL As String = "SELECT RoadName FROM ROAD  WHERE (RoadName = '" & Replace(mline.infoName, "'", "''") & "') AND (csn = " & csn & ")"
            ' A name query that returns no row gives Nothing from CStr, so the name is free; any
            ' returned value means a duplicate within this csn.
            If CStr(SqlGetExecuteScalar(sqlCon, strSQL)) IsNot Nothing Then
                Return -2
            End If

            ' RoadSn does not appear in the column list, so the stored row gets its key from the
            ' database rather than from mline.sn. The colour is stored as its 32-bit ARGB integer,
            ' which GetRoadFromReader turns back into a Color with Color.FromArgb.
            strSQL = "INSERT INTO ROAD ( RoadPoints ,  RoadName , csn , isVisible, lineColor, lineType, lineWidth , isShowAll , displayContent) " & _
                 "  VALUES  ( " & String.Format("'{0}','{1}',{2},'{3}',{4},{5},{6},'{7}','{8}')", Replace(mline.points, "'", "''"), Replace(mline.infoName, "'", "''"), csn, mline.isVisible, mline.lineColor.ToArgb, mline.lineType, mline.lineWidth, mline.IsShowAll, Replace(mline.DisplayContent, "'", "''"))
            lRes = SqlExecuteNonQuery(sqlCon, strSQL)

            ' An insert that reports zero rows affected is treated as a failure and returned as
            ' -1.
            If lRes > 0 Then
                Return lRes
            Else
                Return -1
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 清空线路临时表
    ''' </summary>
    Function CmdDeleteLnListOldFromRoadTmp(dbstr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return CmdDeleteLnListOldFromRoadTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Empties roadTmp as a whole, with no csn filter, so it clears temporary rows for every
    ''' configuration.
    ''' </summary>
    Function CmdDeleteLnListOldFromRoadTmp(sqlCon As IDbConnection) As Integer
        Try
            Dim strSQL As String = String.Empty
            strSQL = "truncate table roadTmp"
            Return SqlExecuteNonQuery(sqlCon, strSQL)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")
        End Try
        Return -1
    End Function

    Function CmdGetLnListOldFromRoadTmp(dbstr As String) As List(Of Mapx.MMLine)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return CmdGetLnListOldFromRoadTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Like CmdGetAll but reads roadTmp, and also copies each row's oprState column into
    ''' DbOprState.
    ''' </summary>
    Function CmdGetLnListOldFromRoadTmp(sqlCon As IDbConnection) As List(Of Mapx.MMLine)

        Try

            Dim strSQL As String = String.Empty
            strSQL = "select * FROM roadTmp"
            Using sqlre As IDataReader = SqlGetReader(sqlCon, strSQL, "CmdGetLnListOldFromRoadTmp")
                If sqlre Is Nothing Then
                    Return Nothing
                Else
                    Dim mmLnList As New List(Of Mapx.MMLine)
                    Dim mmln As Mapx.MMLine
                    While sqlre.Read
                        mmln = GetRoadFromReader(sqlre)
                        If mmln IsNot Nothing Then
                            ' oprState is converted to Byte before the enum cast, so a stored
                            ' value outside the Byte range throws; the catch below then logs it
                            ' and the whole list comes back as Nothing.
                            mmln.DbOprState = CType(CByte(sqlre.Item("oprState")), EnumDatabaseOprState)
                            mmLnList.Add(mmln)
                        End If


                    End While
                    Return mmLnList
                End If
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取单条线路
    ''' </summary>
    Function CmdGetLnOld(csn As Integer, dbstr As String, lineSn As Integer) As Mapx.MMLine
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return CmdGetLnOld(csn, sqlCon, lineSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row matching both csn and roadsn. The While loop returns on its first
    ''' pass, so when there are no rows control falls through to Return Nothing.
    ''' </summary>
    Function CmdGetLnOld(csn As Integer, sqlCon As IDbConnection, lineSn As Integer) As Mapx.MMLine
        Try

            Dim strSQL As String

            strSQL = "select * FROM road  WHERE  (csn = " & csn & ") and roadsn=" & lineSn
            Using sqlre As IDataReader = SqlGetReader(sqlCon, strSQL, "CmdGetLnOld")
                If sqlre Is Nothing Then
                    Return Nothing
                Else
                    While sqlre.Read
                        Return GetRoadFromReader(sqlre)
                    End While
                End If
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function

    Function CmdGetLnOld(dbstr As String, lineSn As Integer) As Mapx.MMLine
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return CmdGetLnOld(sqlCon, lineSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches roadsn alone with no csn filter, so a line is found whatever configuration it
    ''' belongs to.
    ''' </summary>
    Function CmdGetLnOld(sqlCon As IDbConnection, lineSn As Integer) As Mapx.MMLine
        Try

            Dim strSQL As String

            strSQL = "select * FROM road  WHERE  roadsn=" & lineSn
            Using sqlre As IDataReader = SqlGetReader(sqlCon, strSQL, "CmdGetLnOld")
                If sqlre Is Nothing Then
                    Return Nothing
                Else
                    While sqlre.Read
                        Return GetRoadFromReader(sqlre)
                    End While
                End If
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function

    Function CmdGetLnListOld(csn As Integer, dbstr As String, Optional ByVal roadName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of Mapx.MMLine)

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return CmdGetLnListOld(csn, sqlCon, roadName, isShowAll)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetLnListOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filter choice, traced: csn = -1 selects every row and ignores roadName and isShowAll. With a
    ''' csn and no name, only that csn's rows come back, unless isShowAll is True. Then rows flagged
    ''' isShowAll='true' from any csn are added too, so csn 3 also gets a flagged line owned by csn
    ''' 5. A given name narrows to that csn and name, and isShowAll is ignored.
    ''' </summary>
    Function CmdGetLnListOld(csn As Integer, sqlCon As IDbConnection, Optional ByVal roadName As String = Nothing, Optional ByVal isShowAll As Boolean = False) As List(Of Mapx.MMLine)
        Try

            Dim strSQL As String = String.Empty

            If csn = -1 Then
                strSQL = "select * FROM road "
            Else
                If roadName Is Nothing Then
                    strSQL = "select * FROM road  WHERE  (csn = " & csn & ")"
                    '如果是全部显示
                    '所有配置中心的都要显示
                    If isShowAll Then
                        strSQL = "select * FROM road  WHERE  (csn = " & csn & ") or isShowAll='true'"
                    End If
                Else
                    strSQL = "select * FROM road  WHERE  (csn = " & csn & ") and roadname='" & Replace(roadName, "'", "''") & "'"
                End If

            End If

            Using sqlre As IDataReader = SqlGetReader(sqlCon, strSQL, "CmdGetLnListOld")

                If sqlre Is Nothing Then
                    Return Nothing
                Else
                    Dim rdLst As New List(Of Mapx.MMLine)
                    Dim rd As Mapx.MMLine
                    While sqlre.Read
                        rd = GetRoadFromReader(sqlre)
                        If rd IsNot Nothing Then

                            rdLst.Add(rd)
                        End If


                    End While
                    Return rdLst
                End If
            End Using

        Catch ex As Exception
            ' Failures here are logged under the tag CmdLnSqlOld rather than the method's own
            ' name.
            WriteException(ex, TraceEventType.Critical, "CmdLnSqlOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one reader row to an MMLine whose infoType is always Line. isVisible, lineColor,
    ''' lineType and lineWidth go through the isBooleanDbNull and isIntDbNull helpers. CSN,
    ''' RoadName, RoadSn, RoadPoints, IsShowAll and DisplayContent are converted directly. If any
    ''' conversion throws, the row is logged and Nothing is returned, which the list readers skip.
    ''' </summary>
    Public Function GetRoadFromReader(r As IDataReader) As Mapx.MMLine
        Try
            Dim rd As New Mapx.MMLine
            rd.csn = CInt(r.Item("CSN"))
            rd.isVisible = isBooleanDbNull(r, "isVisible")
            rd.lineColor = Color.FromArgb(isIntDbNull(r, "lineColor"))
            ' Name and points are trimmed so that padded text from the database does not leak into
            ' comparisons. DisplayContent is taken as stored, without trimming.
            rd.infoName = Trim(CStr(r.Item("RoadName")))
            rd.sn = CInt(r.Item("RoadSn"))
            rd.lineType = isIntDbNull(r, "lineType")
            rd.lineWidth = isIntDbNull(r, "lineWidth")
            rd.points = Trim(CStr(r.Item("RoadPoints")))
            rd.infoType = Mapx.EnumMapxObjectType.Line
            rd.IsShowAll = CBool(r.Item("IsShowAll"))
            rd.DisplayContent = CStr(r.Item("DisplayContent"))

            Return rd

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetRoadFromReader")
        End Try
        Return Nothing
    End Function
End Class
