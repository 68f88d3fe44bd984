' Reads and writes rows of the Zone table as MMLine objects, and keeps an in-memory list of point
' zones for name searches. Most database operations come in two overloads: one takes a connection
' string, opens a connection and hands it to the other, which takes an open IDbConnection and does
' the SQL work. Every read maps rows through GetClassFromReader, and several reads rebuild circle
' zones (EnumZoneShape.圆) into outline points from their centre and the radius stored in zonePts.
' CopyOldConfigToNew moves records from the point and road managers into Zone and re-targets their
' alert settings at the zone serials. Failures are mostly logged and returned as -1 or Nothing
' rather than thrown.
Imports NetLibrary.GaoDe
Imports System.Text
Imports NetLibrary
Imports CommonDll
Imports WindowsControlLibrary.Mapx

''' <summary>
''' Implements InterfaceSqlCommon(Of MMLine). Several of the interface's Flag-named members are
''' private forwards that read the flag as a zone serial or a zone name.
''' </summary>
Public Class ClassMMLManager
    Implements InterfaceSqlCommon(Of MMLine)

    ''' <summary>
    ''' Cache of point-type zones. It is empty until InitPointsList succeeds, and a later successful
    ''' load replaces it as a whole rather than changing it in place. GetPointsListLike and
    ''' GetPointsGdListLike search only this list and never the database.
    ''' </summary>
    Dim pointHashList As New List(Of MMLine)

    ''' <summary>
    ''' Runs two passes, points first and then roads. Each item is looked up in Zone by csn, type
    ''' and name. A missing item is inserted and the newest Zone row is taken as its new record. The
    ''' item's alert settings are then copied into the zone alert-set table, pointing at that zone's
    ''' serial. Returns a progress log, one line per inserted item.
    ''' </summary>
    Function CopyOldConfigToNew(dbStr As String) As String
        Dim sb As New StringBuilder
        sb.AppendLine("开始处理")
        Try
            Dim classPointManager As New ClasspointsManager
            Dim classptAlertsetManager As New pointsAlertSetManager
            Dim classRoadManager As New ClassRoadManager
            Dim roadAlertSetManager As New ClassRoadAlertSetManager
            Dim zonealertsetManager As New ClassMMLAlertSetManager
            Dim slist = classPointManager.CmdGetAll(dbStr)
            For Each classPoint In slist
                ' GetClassBy returns Nothing both when no row matches and when the query fails, so
                ' either case leads to an insert.
                Dim dlist = GetClassBy(classPoint.csn, dbStr, EnumMapxObjectType.Point, classPoint.infoName)
                If dlist Is Nothing Then
                    ' Insert returns a row count, and only a positive count counts as success. A
                    ' blank name gives -2, which falls through to the failure line.
                    If Insert(dbStr, classPoint) > 0 Then
                        ' The new serial is taken as the highest ZoneSN in the table. This holds
                        ' only if no other Zone insert lands between the Insert call and this
                        ' read.
                        Dim point = GetLastest(dbStr)
                        If point IsNot Nothing Then
                            ' Alert settings are looked up by the old point serial and then
                            ' re-pointed. PtSn is overwritten with the new zone serial and
                            ' infoType is set to Point before each is inserted.
                            Dim alertSetList = classptAlertsetManager.GetListByPointSn(dbStr, classPoint.sn)
                            If alertSetList IsNot Nothing Then
                                For Each alertSet As ClassZoneAlertSet In alertSetList
                                    alertSet.PtSn = point.sn
                                    alertSet.infoType = EnumMapxObjectType.Point
                                    zonealertsetManager.Insert(dbStr, alertSet)
                                Next
                                ' Written only when the alert lookup returns a list, so a point
                                ' inserted without one leaves no success line.
                                sb.AppendLine(String.Format("点{0}添加成功", classPoint.sn))
                            End If
                        End If
                    Else
                        sb.AppendLine(String.Format("点{0}添加失败", classPoint.sn))
                    End If
                Else
                    ' The zone already exists, so its settings are re-pointed at the existing
                    ' zone's serial. Each run of this method inserts those settings again.
                    Dim alertSetList = classptAlertsetManager.GetListByPointSn(dbStr, classPoint.sn)
                    If alertSetList IsNot Nothing Then
                        For Each alertSet As ClassZoneAlertSet In alertSetList
                            alertSet.PtSn = dlist.sn
                            alertSet.infoType = EnumMapxObjectType.Point
                            zonealertsetManager.Insert(dbStr, alertSet)
                        Next
                    End If
                End If
            Next
            ' The road pass mirrors the point pass, using Line as the type and looking alert
            ' settings up by road serial.
            Dim dList2 = classRoadManager.CmdGetAll(dbStr)
            For Each classPoint In dList2
                Dim dlist = GetClassBy(classPoint.csn, dbStr, EnumMapxObjectType.Line, classPoint.infoName)
                If dlist Is Nothing Then
                    If Insert(dbStr, classPoint) > 0 Then
                        Dim point = GetLastest(dbStr)
                        If point IsNot Nothing Then
                            Dim alertSetList = roadAlertSetManager.GetListByRoadsn(dbStr, classPoint.sn)
                            If alertSetList IsNot Nothing Then
                                For Each alertSet As ClassZoneAlertSet In alertSetList
                                    alertSet.PtSn = point.sn
                                    alertSet.infoType = EnumMapxObjectType.Line
                                    zonealertsetManager.Insert(dbStr, alertSet)
                                Next
                                sb.AppendLine(String.Format("线{0}添加成功", classPoint.sn))
                            End If
                        End If
                    Else
                        sb.AppendLine(String.Format("线{0}添加失败", classPoint.sn))
                    End If
                Else
                    Dim alertSetList = roadAlertSetManager.GetListByRoadsn(dbStr, classPoint.sn)
                    If alertSetList IsNot Nothing Then
                        For Each alertSet As ClassZoneAlertSet In alertSetList
                            alertSet.PtSn = dlist.sn
                            alertSet.infoType = EnumMapxObjectType.Line
                            zonealertsetManager.Insert(dbStr, alertSet)
                        Next
                    End If
                End If
            Next

            sb.AppendLine("处理完成")
        Catch ex As Exception
            ' The exception message is placed before the log gathered so far. Inserts made before
            ' the failure stay in the database.
            Return ex.Message & sb.ToString
        End Try
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Case-sensitive substring match on infoName over the cache. An empty likeStr matches every
    ''' cached zone, and a Nothing likeStr makes Contains throw.
    ''' </summary>
    Function GetPointsListLike(likeStr As String) As List(Of MMLine)
        Return pointHashList.Select(Function(mp) mp).Where(
                                        Function(mp) (mp.infoName.Contains(likeStr))).ToList
    End Function

    ''' <summary>
    ''' Same match as GetPointsListLike, with each hit converted to a ClassGaoDeTip in cache order.
    ''' </summary>
    Function GetPointsGdListLike(likeStr As String) As List(Of ClassGaoDeTip)
        Dim ms = pointHashList.Select(Function(mp) mp).Where(
                                        Function(mp) (mp.infoName.Contains(likeStr))).ToList

        ' ToList always yields a list, so callers get an empty list, not Nothing, when nothing
        ' matches.
        If ms IsNot Nothing Then
            Dim retList As New List(Of ClassGaoDeTip)
            For Each p In ms
                retList.Add(p.ConvertToGaoDeTip)
            Next
            Return retList
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' If opening the connection fails, the error is logged and the cache keeps what it had.
    ''' </summary>
    Sub InitPointsList(dbStr As String)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                InitPointsList(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "InitPointsList")
        End Try
    End Sub

    Sub InitPointsList(sqlCon As IDbConnection)
        Try
            ' A csn of -1 loads point zones for all centres. GetListBy returns Nothing on failure,
            ' and then the cache keeps its current contents.
            Dim loaded = GetListBy(-1, sqlCon, EnumMapxObjectType.Point, EnumZoneType.所有)
            If loaded IsNot Nothing Then pointHashList = loaded
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "InitPointsList")
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan that returns the zero-based index of the first alert set whose PtSn equals ptsn,
    ''' or -1. For example, PtSn values [5, 9, 9] with ptsn 9 give 1. A Nothing mapList throws.
    ''' </summary>
    Public Function IsMaplistContainsPtsn(mapList As List(Of ClassZoneAlertSet), ptsn As Integer) As Integer
        Dim k As Integer = 0
        For Each alertSet In mapList
            If alertSet.PtSn = ptsn Then Return k
            k += 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection for the truncate. It returns -1 only when the connection step
    ''' throws.
    ''' </summary>
    Function CmdDeleteZoneListOldFromZoneTmp(dbStr As String) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdDeleteZoneListOldFromZoneTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneListOldFromZoneTmp")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Empties ZoneTmp completely and returns whatever ModuleSql.SqlExecuteNonQuery reports. A
    ''' logged exception gives -1.
    ''' </summary>
    Function CmdDeleteZoneListOldFromZoneTmp(sqlCon As IDbConnection) As Integer
        Try
            Dim sql = "truncate table ZoneTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneListOldFromZoneTmp")
        End Try
        Return -1
    End Function

    Function CmdGetZoneListOldFromZoneTmp(dbStr As String) As List(Of MMLine)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetZoneListOldFromZoneTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldFromZoneTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads every ZoneTmp row with the same column mapping as Zone, plus the oprState column each
    ''' row carries.
    ''' </summary>
    Function CmdGetZoneListOldFromZoneTmp(sqlCon As IDbConnection) As List(Of MMLine)
        Try
            Dim sql = "select * FROM ZoneTmp"
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetZoneListOldFromZoneTmp")
                ' A Nothing reader means the query could not be run, and callers get Nothing
                ' rather than an empty list.
                If dr Is Nothing Then Return Nothing
                Dim rlist As New List(Of MMLine)
                While dr.Read
                    Dim c = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        ' oprState must fit in a byte. Any other value throws inside the loop, so
                        ' the outer catch drops the whole list and returns Nothing.
                        c.DbOprState = CType(CByte(dr("oprState")), EnumDatabaseOprState)
                        rlist.Add(c)
                    Else
                        ' Rows that GetClassFromReader cannot map come back as Nothing. They are
                        ' skipped and the query text is logged.
                        ClassMyLog.WriteEntry("CmdGetZoneListOldFromZoneTmp:" & sql)
                    End If
                End While
                Return rlist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldFromZoneTmp")
        End Try
        Return Nothing
    End Function

    Function GetListBy(csn As Integer, dbStr As String, infoType As EnumMapxObjectType, zoneType As EnumZoneType, Optional zoneSn As Integer = -1, Optional isShare As Boolean = False, Optional zoneName As String = Nothing) As List(Of MMLine)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(csn, sqlCon, infoType, zoneType, zoneSn, isShare, zoneName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetListBy")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds a Zone query from optional filters, joined with "and". With type all, only csn
    ''' filters, and csn -1 means no filter at all. Line, Point and Region always filter by infoType
    ''' and add csn unless it is -1. Only Region adds zoneType, and only when that is not 所有. zoneSn
    ''' other than -1 and a non-Nothing zoneName apply to every type.
    ''' </summary>
    Function GetListBy(csn As Integer, sqlCon As IDbConnection, infoType As EnumMapxObjectType, zoneType As EnumZoneType, Optional zoneSn As Integer = -1, Optional isShare As Boolean = False, Optional zoneName As String = Nothing) As List(Of MMLine)
        Try
            Dim sql As String = String.Empty
            Dim infoTypeInt = CInt(infoType)
            ' Base statement with no filter. The WHERE part is added only if at least one clause
            ' was collected.
            sql = String.Format("select * FROM Zone ", infoTypeInt, csn)
            Dim whereArr As New List(Of String)
            Select Case infoType
                Case EnumMapxObjectType.all
                    If csn <> -1 Then
                        ' The placeholder is {1}, so the clause takes csn, the second argument.
                        whereArr.Add(String.Format(" csn={1} ", infoTypeInt, csn))
                    End If
                Case EnumMapxObjectType.Line
                    If csn = -1 Then
                        whereArr.Add(String.Format("  infoType={0} ", infoTypeInt, csn))
                    Else
                        whereArr.Add(String.Format(" infoType={0} and csn={1} ", infoTypeInt, csn))
                    End If
                Case EnumMapxObjectType.Point
                    If csn = -1 Then
                        whereArr.Add(String.Format("  infoType={0} ", infoTypeInt, csn))
                    Else
                        whereArr.Add(String.Format(" infoType={0} and csn={1} ", infoTypeInt, csn))
                    End If
                Case EnumMapxObjectType.Region
                    If csn = -1 Then
                        whereArr.Add(String.Format("  infoType={0} ", infoTypeInt, csn))
                    Else
                        whereArr.Add(String.Format(" infoType={0} and csn={1} ", infoTypeInt, csn))
                    End If
                    ' Zone-type filtering applies to Region queries only. Point and Line queries
                    ' ignore zoneType.
                    If zoneType <> EnumZoneType.所有 Then
                        Dim zoneTypeInt As Integer = CByte(zoneType)
                        whereArr.Add(String.Format(" zoneType={0} ", zoneTypeInt))
                    End If
            End Select
            If zoneSn <> -1 Then
                ' {1} picks zoneSn, the second argument.
                whereArr.Add(String.Format(" zoneSn={1} ", sql, zoneSn))
            End If
            If zoneName IsNot Nothing Then
                ' Doubling single quotes keeps a name such as A'B inside the literal as 'A''B'.
                ' The match is exact, unlike the LIKE search in GetListByZoneName.
                whereArr.Add(String.Format(" ZoneName='{1}' ", sql, Replace(zoneName, "'", "''")))
            End If
            If whereArr.Count > 0 Then
                ' Example: type Point, csn 5, zoneName "East" yields "select * FROM Zone  where
                ' infoType=<Point value> and csn=5  and  ZoneName='East' ".
                sql = String.Format("{0} where {1}", sql, String.Join(" and ", whereArr))
            End If
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "GetListBy")
                If dr Is Nothing Then Return Nothing
                Dim rlist As New List(Of MMLine)
                While dr.Read
                    Dim c = GetClassFromReader(dr)

                    If c IsNot Nothing Then
                        ' Circle rows keep their radius as text in zonePts. Dividing that text by
                        ' 1000 converts it to a number, so "500" becomes 0.5 before the centre and
                        ' radius go to GetDegreeCoordinates. Each returned point is appended to
                        ' the zone.
                        If c.zoneShape = EnumZoneShape.圆 Then
                            Try
                                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(0, c.centerX, c.centerY)
                                Dim mps = NetLibrary.Mapx.ModuleMapx.GetDegreeCoordinates(c.centerX, c.centerY, c.points / 1000, 32)
                                For Each cp In mps
                                    c.AddPt(cp)
                                Next
                                rlist.Add(c)
                                ClassMyLog.WriteEntry(String.Format("初始化圆:{0}", c.infoName))
                                ' Continue While skips the Add below, so a circle is added only
                                ' once.
                                Continue While
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, , "InitZone circle" & ex.StackTrace)
                                ' If the radius text is not numeric or the coordinate step throws,
                                ' the circle row is left out of the result entirely.
                                Continue While
                            End Try
                        End If
                        rlist.Add(c)
                    Else
                        ClassMyLog.WriteEntry("GetListBy:" & sql)
                    End If
                End While
                ' The result may be empty when no row matches. Nothing means the connection, query
                ' or mapping loop failed.
                Return rlist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetListBy")
        End Try
        Return Nothing
    End Function

    Function GetClassBy(csn As Integer, dbStr As String, infoType As EnumMapxObjectType, zoneName As String) As MMLine
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBy(csn, sqlCon, infoType, zoneName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first matching row rather than a list. Every type except all is filtered by
    ''' infoType, and csn -1 drops the csn filter. There is no ORDER BY, so with several matches the
    ''' row returned depends on the database.
    ''' </summary>
    Function GetClassBy(csn As Integer, sqlCon As IDbConnection, infoType As EnumMapxObjectType, zoneName As String) As MMLine
        Try
            Dim sql As String = String.Empty
            Dim infoTypeInt = CInt(infoType)
            sql = String.Format("select * FROM Zone ", infoTypeInt, csn)
            Dim whereArr As New List(Of String)
            Select Case infoType
                Case EnumMapxObjectType.all
                    If csn <> -1 Then
                        whereArr.Add(String.Format(" csn={1} ", infoTypeInt, csn))
                    End If
                Case Else
                    If csn = -1 Then
                        whereArr.Add(String.Format("  infoType={0} ", infoTypeInt, csn))
                    Else
                        whereArr.Add(String.Format(" infoType={0} and csn={1} ", infoTypeInt, csn))
                    End If
            End Select
            If zoneName IsNot Nothing Then
                whereArr.Add(String.Format(" ZoneName='{1}' ", sql, Replace(zoneName, "'", "''")))
            End If
            If whereArr.Count > 0 Then
                sql = String.Format("{0} where {1}", sql, String.Join(" and ", whereArr))
            End If
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "GetClassBy")
                If dr Is Nothing Then Return Nothing
                Dim rlist As New List(Of MMLine)
                While dr.Read
                    Dim c = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        ' Circle rows are expanded exactly as in GetListBy. If expansion fails,
                        ' the loop moves on to the next matching row instead of returning a zone
                        ' without points.
                        If c.zoneShape = EnumZoneShape.圆 Then
                            Try
                                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(0, c.centerX, c.centerY)
                                Dim mps = NetLibrary.Mapx.ModuleMapx.GetDegreeCoordinates(c.centerX, c.centerY, c.points / 1000, 32)
                                For Each cp In mps
                                    c.AddPt(cp)
                                Next
                                Return c
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, , "InitZone circle" & ex.StackTrace)
                            End Try
                            Continue While
                        Else
                            ' A non-circle row that maps is returned immediately, so later rows
                            ' are never read.
                            Return c
                        End If
                    Else
                        ' Unmappable rows are logged and skipped, and the search continues with
                        ' the next row.
                        ClassMyLog.WriteEntry("GetListBy1:" & sql)
                    End If
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassBy")
        End Try
        Return Nothing
    End Function

    Function CmdUpdateZoneOld(dbStr As String, centerX As Decimal, centerY As Decimal, sn As Integer) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdUpdateZoneOld(sqlCon, centerX, centerY, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Changes only centerX and centerY of one zone, selected by ZoneSN. The result is the
    ''' affected-row count, 0 when no zone has that serial.
    ''' </summary>
    Function CmdUpdateZoneOld(sqlCon As IDbConnection, centerX As Decimal, centerY As Decimal, sn As Integer) As Integer
        Try
            Dim sql = "update Zone set centerX=" & centerX & " , centerY=" & centerY & " WHERE (ZoneSN = " & sn & ") "
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' isVisible, lineColor, lineType and lineWidth go through the ModuleIsDBNull helpers. Every
    ''' other column is converted directly, so a DBNull in any of them throws, gets logged, and
    ''' returns Nothing, which callers skip. Names, zonePts and centre columns are required for a
    ''' row to load.
    ''' </summary>
    Function GetClassFromReader(r As IDataReader) As MMLine Implements InterfaceSqlCommon(Of MMLine).GetClassFromReader
        Try
            Dim classMMap As New MMLine With {
                        .csn = CInt(r("CSN")),
                        .isVisible = ModuleIsDBNull.isBooleanDbNull(r, "isVisible"),
                        .lineColor = Color.FromArgb(ModuleIsDBNull.isIntDbNull(r, "lineColor")),
                        .infoName = Trim(CStr(r("ZoneName"))),
                        .sn = CInt(r("ZoneSN")),
                        .lineType = ModuleIsDBNull.isIntDbNull(r, "lineType"),
                        .lineWidth = ModuleIsDBNull.isIntDbNull(r, "lineWidth"),
                        .zoneShape = CType(CByte(r("zoneShape")), EnumZoneShape),
                        .zoneType = CType(CByte(r("zoneType")), EnumZoneType),
                        .points = Trim(CStr(r("zonePts"))),
                        .infoType = CType(CInt(r("infoType")), EnumMapxObjectType),
                        .IsShowAll = CBool(r("IsShowAll")),
                        .DisplayContent = CStr(r("DisplayContent")),
                        .createDate = CDate(r("createDate")),
                        .centerX = CDec(r("centerX")),
                        .centerY = CDec(r("centerY")),
                        .timeArr = CStr(r("timeArr"))
                    }
            Return classMMap
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetZoneFromReader" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Function Insert(sqlCon As IDbConnection, mml As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Insert
        Try
            ' Trim turns Nothing into an empty string, so both a Nothing name and an all-blank
            ' name return -2 before any SQL runs.
            If Trim(mml.infoName).Length = 0 Then
                Return -2
            End If

            With mml
                Dim zoneType As Integer = CByte(.zoneType)
                Dim zoneShape As Integer = CByte(.zoneShape)
                Dim infoType = CInt(.infoType)
                ' createDate is not in the column list, so the new row takes whatever the table
                ' supplies. Booleans are written as quoted True/False text and the centre values
                ' as quoted numbers. Text fields have single quotes doubled, and the name is
                ' stored untrimmed.
                Dim sql = "INSERT INTO Zone ( zonePts ,  ZoneName , csn ,isVisible ,lineColor ,
                    lineType ,lineWidth ,isShowAll ,displayContent , centerx, 
                    centery,zoneType,zoneShape,infoType,timeArr)   VALUES  " & String.Format("('{0}','{1}',{2},'{3}',{4},
              {5},{6},'{7}','{8}','{9}',
              '{10}',{11},{12},{13},'{14}')", Replace(mml.points, "'", "''"), Replace(mml.infoName, "'", "''"), mml.csn, mml.isVisible, mml.lineColor.ToArgb, mml.lineType, mml.lineWidth, mml.IsShowAll, Replace(mml.DisplayContent, "'", "''"), mml.centerX, mml.centerY, zoneType, zoneShape, infoType, Replace(Trim(.timeArr), "'", "''"))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdSaveZoneOld")
        End Try
        Return -1
    End Function

    Function Insert(dbStr As String, mml As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Insert
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, mml)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdSaveZoneOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column of the zone whose ZoneSN equals mml.sn and stamps createDate with the
    ''' current time. Returns 0 when no row has that serial.
    ''' </summary>
    Function Update(sqlCon As IDbConnection, mml As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Update
        Try
            With mml
                Dim zoneType As Integer = CByte(.zoneType)
                Dim zoneShape As Integer = CByte(.zoneShape)
                Dim infoType = CInt(.infoType)
                ' The placeholders run out of argument order: {14} is .sn, {15} is infoType and
                ' {16} is timeArr. Keep the argument list and the indexes in step when editing.
                ' Unlike Insert, the name, points and display text are trimmed before saving.
                Dim sql = String.Format("UPDATE  Zone 
 SET ZoneName ='{0}', zonePts ='{1}', csn ={2}, isVisible ='{3}', lineColor ={4}, 
lineType ={5}, lineWidth ={6}, createDate ='{7}', isShowAll ='{8}', displayContent ='{9}', 
centerx ={10}, centery ={11}, zoneType ={12}, zoneShape ={13},infoType={15},timeArr='{16}' where ZoneSN={14}", Replace(Trim(.infoName), "'", "''"), Replace(Trim(.points), "'", "''"), .csn, .isVisible, .LineColorInt, .lineType, .lineWidth, Now, .IsShowAll, Replace(Trim(.DisplayContent), "'", "''"), .centerX, .centerY, zoneType, zoneShape, .sn, infoType, Replace(Trim(.timeArr), "'", "''"))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function

    Function Update(dbStr As String, t As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Update
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.sn, the zone serial, only; all other fields of t are ignored.
    ''' </summary>
    Function Delete(sqlCon As IDbConnection, t As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Delete
        Try
            Dim sql As String = String.Empty
            sql = "delete FROM zone  WHERE zonesn = " & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function

    Function Delete(dbStr As String, t As MMLine) As Integer Implements InterfaceSqlCommon(Of MMLine).Delete
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Here the interface flag is the zone serial, and the call goes to DeleteByZoneSn.
    ''' </summary>
    Function DeleteByFlag(dbStr As String, zoneSn As Integer) As Integer Implements InterfaceSqlCommon(Of MMLine).DeleteByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByZoneSn(sqlCon, zoneSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the number of rows removed, 0 when the serial is absent.
    ''' </summary>
    Function DeleteByZoneSn(sqlCon As IDbConnection, zoneSn As Integer) As Integer
        Try
            Dim sql As String = String.Empty
            sql = "delete FROM zone  WHERE (zonesn = " & zoneSn & ") "
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function

    Private Function DeleteByFlag(sqlCon As IDbConnection, zoneSn As Integer) As Integer Implements InterfaceSqlCommon(Of MMLine).DeleteByFlag
        Return DeleteByZoneSn(sqlCon, zoneSn)
    End Function

    Function DeleteByZoneName(dbStr As String, ZoneName As String, csn As Integer) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByZoneName(sqlCon, ZoneName, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "DeleteByZoneName")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Exact name match within one centre. Every row with that name and csn is removed, so the
    ''' count can exceed 1.
    ''' </summary>
    Function DeleteByZoneName(sqlCon As IDbConnection, ZoneName As String, csn As Integer) As Integer
        Try
            Dim sql As String = String.Empty
            sql = String.Format("delete FROM zone  WHERE ZoneName = '{0}' and csn={1} ", Replace(ZoneName, "'", "''"), csn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "DeleteByZoneName")
        End Try
        Return -1
    End Function

    Function GetListByFlag(dbStr As String, flag As Integer) As List(Of MMLine) Implements InterfaceSqlCommon(Of MMLine).GetListByFlag
        Return Nothing
    End Function

    Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of MMLine) Implements InterfaceSqlCommon(Of MMLine).GetListByFlag
        Return Nothing
    End Function

    Function CmdGetZoneListOldByCompanyid(dbStr As String, companyID As String) As List(Of MMLine)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetZoneListOldByCompanyid(sqlCon, companyID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldByCompanyid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the centres whose UserInfo.ContactUser equals companyId and returns their zones. A
    ''' zone appears once for each matching UserInfo row. Circle zones are not expanded into points
    ''' here.
    ''' </summary>
    Function CmdGetZoneListOldByCompanyid(sqlCon As IDbConnection, companyId As String) As List(Of MMLine)
        Try
            Dim sql = "SELECT     Zone.*  FROM       Zone INNER JOIN  UserInfo ON Zone.csn = UserInfo.Centersn  WHERE     (UserInfo.ContactUser = '" & Replace(companyId, "'", "''") & "')"
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetZoneListOldByCompanyid")
                If dr Is Nothing Then Return Nothing
                Dim rlist As New List(Of MMLine)
                While dr.Read
                    Dim c = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        rlist.Add(c)
                    Else
                        ClassMyLog.WriteEntry("CmdGetZoneListOldByCompanyid:" & sql)
                    End If
                End While
                Return rlist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldByCompanyid" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Function GetListByZoneName(dbStr As String, zoneName As String) As List(Of MMLine)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByZoneName(sqlCon, zoneName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldByZoneNameLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface form where the flag is a zone name; forwards to the LIKE search.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, zoneName As String) As List(Of MMLine) Implements InterfaceSqlCommon(Of MMLine).GetListByFlag
        Return GetListByZoneName(dbStr, zoneName)
    End Function

    ''' <summary>
    ''' Substring search on the trimmed name. % and _ in the input still act as LIKE wildcards, and
    ''' an empty name matches every zone. Circles are not expanded.
    ''' </summary>
    Function GetListByZoneName(sqlCon As IDbConnection, zoneName As String) As List(Of MMLine)
        Try
            Dim sql As String = String.Empty
            sql = "select * from Zone  WHERE ZoneName like '%" & Replace(Trim(zoneName), "'", "''") & "%'"
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetZoneListOldByZoneNameLike")
                If dr Is Nothing Then Return Nothing
                Dim rlist As New List(Of MMLine)
                While dr.Read
                    Dim c = GetClassFromReader(dr)

                    If c IsNot Nothing Then
                        rlist.Add(c)
                    Else
                        ClassMyLog.WriteEntry("CmdGetZoneListOldByZoneNameLike:" & sql)
                    End If
                End While
                Return rlist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "CmdGetZoneListOldByZoneNameLike")
        End Try
        Return Nothing
    End Function

    Private Function GetListByFlag(sqlCon As IDbConnection, zoneName As String) As List(Of MMLine) Implements InterfaceSqlCommon(Of MMLine).GetListByFlag
        Return GetListByZoneName(sqlCon, zoneName)
    End Function

    Function GetClassByFlag(dbStr As String, flag As String) As MMLine Implements InterfaceSqlCommon(Of MMLine).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As MMLine Implements InterfaceSqlCommon(Of MMLine).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByZoneSn(dbStr As String, zoneSn As Integer) As MMLine
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByZoneSn(sqlCon, zoneSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByZoneSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface form where the flag is the zone serial.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, zoneSn As Integer) As MMLine Implements InterfaceSqlCommon(Of MMLine).GetClassByFlag
        Return GetClassByZoneSn(dbStr, zoneSn)
    End Function

    ''' <summary>
    ''' Reads the zone with the given serial. Only the first row is examined, since the loop returns
    ''' on its first pass.
    ''' </summary>
    Function GetClassByZoneSn(sqlCon As IDbConnection, zoneSn As Integer) As MMLine
        Try
            Dim sql As String = String.Empty
            sql = String.Format("select * FROM Zone where zonesn={0} ", zoneSn)
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "GetClassByZoneSn")
                If dr Is Nothing Then Return Nothing
                While dr.Read
                    Dim c = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        ' If circle expansion fails here, the zone is still returned, but without
                        ' outline points.
                        If c.zoneShape = EnumZoneShape.圆 Then
                            Try
                                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(0, c.centerX, c.centerY)
                                Dim mps = NetLibrary.Mapx.ModuleMapx.GetDegreeCoordinates(c.centerX, c.centerY, c.points / 1000, 32)
                                For Each cp In mps
                                    c.AddPt(cp)
                                Next
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, , "InitZone circle" & ex.StackTrace)
                            End Try
                        End If

                    Else
                        ClassMyLog.WriteEntry("GetClassByZoneSn:" & sql)
                    End If
                    ' Returns c even when mapping failed, in which case the result is Nothing
                    ' after the log entry.
                    Return c
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByZoneSn")
        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, zoneSn As Integer) As MMLine Implements InterfaceSqlCommon(Of MMLine).GetClassByFlag
        Return GetClassByZoneSn(sqlCon, zoneSn)
    End Function


    Function GetLastest(dbStr As String) As MMLine
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastest(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetLastest")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses T-SQL TOP 1 with descending ZoneSN to fetch the highest-serial zone. An empty table
    ''' returns Nothing. CopyOldConfigToNew relies on this to find the row it has just inserted.
    ''' </summary>
    Function GetLastest(sqlCon As IDbConnection) As MMLine
        Try
            Dim sql As String = String.Empty
            sql = String.Format("select top 1 * FROM Zone order by ZoneSN desc  ")
            Using dr = ModuleSql.SqlGetReader(sqlCon, sql, "GetLastest")
                If dr Is Nothing Then Return Nothing
                While dr.Read
                    Dim c = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        ' Circle handling matches GetClassByZoneSn: on failure the zone is
                        ' returned without outline points.
                        If c.zoneShape = EnumZoneShape.圆 Then
                            Try
                                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(0, c.centerX, c.centerY)
                                Dim mps = NetLibrary.Mapx.ModuleMapx.GetDegreeCoordinates(c.centerX, c.centerY, c.points / 1000, 32)
                                For Each cp In mps
                                    c.AddPt(cp)
                                Next
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, , "InitZone circle" & ex.StackTrace)
                            End Try
                        End If

                    Else
                        ClassMyLog.WriteEntry("GetLastest:" & sql)
                    End If
                    Return c
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetLastest")
        End Try
        Return Nothing
    End Function
End Class
