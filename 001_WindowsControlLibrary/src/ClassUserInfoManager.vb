Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports CommonDll
Imports CommonDll.ModuleMem
Imports NetLibrary
Imports ClosedXML.Excel
Imports System.IO


''' <summary>
''' Keeps user records cached in memory and answers user queries against the UserInfo table and its
''' role, company and vehicle joins. Most queries come in pairs. The overload taking a connection
''' string opens its own connection, delegates to the overload taking an open IDbConnection, and on
''' an exception logs it and returns Nothing or -1. The IDbConnection overload builds the SQL and
''' maps the rows.
''' </summary>
Public Class ClassUserInfoManager
    Implements InterfaceSqlCommonNew(Of ClassUserInfo)

#Region "属性"
    ''' <summary>
    ''' Cache keyed by CenterSN. Init rebuilds it wholesale and InitSingle(csn) patches one entry at
    ''' a time. The memory-only GetUserinfoByCentersn(csn) reads from nothing else.
    ''' </summary>
    Private userInfoHash As New ClassHashtableHelper(Of ClassUserInfo)
    ''' <summary>
    ''' Cache keyed by UserName that holds the same objects as userInfoHash. Both
    ''' GetUserinfoByUsername overloads check it before querying, so a hit here bypasses the
    ''' database together with its enable and end-date conditions.
    ''' </summary>
    Private userInfoHashByUserName As New ClassHashtableHelper(Of ClassUserInfo)

    ''' <summary>
    ''' Separate cache keyed by UserName, filled lazily by isContains and InitSingle(userName). Init
    ''' never rebuilds or clears it, so an entry stays until InitSingle(userName) replaces or
    ''' removes it.
    ''' </summary>
    Private userInfoHashByNameManager As New ClassHashtableHelper(Of ClassUserInfo)

    ''' <summary>
    ''' Connection string remembered by Init, so the timer callback can reload without a caller
    ''' supplying one.
    ''' </summary>
    Dim _dbStr As String = ""
    ''' <summary>
    ''' Drives the periodic full reload; WithEvents lets syncTimer_Elapsed handle its Elapsed event.
    ''' </summary>
    Private WithEvents syncTimer As New Timers.Timer
    ''' <summary>
    ''' Supplies users' rights in batched form to the WithRights list methods.
    ''' </summary>
    Private userRightsManager As New ClassUserRightManager
    ''' <summary>
    ''' Supplies role lookups, both one user at a time and for a comma-separated CenterSN list.
    ''' </summary>
    Private userRoleManager As New ClassUserRoleManager

#End Region
    '重新加载数据到内存
    Public Sub Init(ByVal dbStr As String)
        ' The timer is started only when it is not already running, so repeated Init calls do not
        ' reset the schedule. The interval 24 * 3600 * 1000 is 86,400,000 milliseconds, which
        ' makes syncTimer_Elapsed reload once every 24 hours after the first start.
        With syncTimer
            If .Enabled = False Then
                .Interval = 24 * 3600 * 1000
                .Start()
            End If
        End With
        ' Stored before loading, so the timer reload always uses the connection string from the
        ' most recent Init call.
        _dbStr = dbStr

        ' The list comes back as Nothing when loading fails, because GetAllUserinfoListWithRights
        ' logs the error and returns Nothing. In that case the existing caches are left as they
        ' were rather than emptied.
        Dim ulist = GetAllUserinfoListWithRights(dbStr)

        If ulist Is Nothing = False Then
            ' Both tables are filled completely before being assigned to the fields. A reader
            ' running at the same time, such as a caller during a timer reload on a thread-pool
            ' thread, sees either the whole old table or the whole new one, never a half-built
            ' one.
            Dim newHash As New ClassHashtableHelper(Of ClassUserInfo)
            Dim newHashByUserName As New ClassHashtableHelper(Of ClassUserInfo)
            For Each ui In ulist
                ' Each user goes in under both keys, so the two tables share the same
                ' ClassUserInfo instances.
                newHash.Add(ui.CenterSN, ui, 0)
                newHashByUserName.Add(ui.UserName, ui, 0)
            Next
            userInfoHash = newHash
            userInfoHashByUserName = newHashByUserName
        End If

    End Sub

    ''' <summary>
    ''' Refreshes one user in userInfoHash and userInfoHashByUserName from the database. The lookup
    ''' keeps the default isContainsOverDate False. A disabled user, or one whose EndDate is not at
    ''' least one day ahead, is therefore treated as not found and dropped from both caches. A
    ''' deleted user and a lookup that throws are dropped the same way.
    ''' </summary>
    Public Sub InitSingle(ByVal csn As Integer, ByVal dbStr As String)

        Dim ui = GetUserinfoWithRightsByCentersn(dbStr, csn)
        If ui Is Nothing Then
            ' The old entry is read before removal so its UserName key can be removed from the
            ' by-name table too. Removing only by CenterSN would leave a stale name entry behind.
            Dim oldUi = userInfoHash.GetValue(csn)
            userInfoHash.Remove(csn)
            If oldUi IsNot Nothing Then userInfoHashByUserName.Remove(oldUi.UserName)
        Else
            Dim oldUi = userInfoHash.GetValue(ui.CenterSN)
            ' When the user was renamed, the old name key is removed first. Otherwise the old name
            ' would keep resolving to the previous record in the by-name cache.
            If oldUi IsNot Nothing AndAlso oldUi.UserName <> ui.UserName Then userInfoHashByUserName.Remove(oldUi.UserName)
            userInfoHash.Add(ui.CenterSN, ui, 0)
            userInfoHashByUserName.Add(ui.UserName, ui, 0)
        End If


    End Sub

    ''' <summary>
    ''' Refreshes one entry of userInfoHashByNameManager only. GetUserinfoByUsername consults
    ''' userInfoHashByUserName first, so when that table already holds the name, its cached object
    ''' is copied across instead of a fresh database row.
    ''' </summary>
    Public Sub InitSingle(ByVal userName As String, ByVal dbStr As String)

        Dim ui = GetUserinfoByUsername(userName, dbStr)
        If ui Is Nothing = False Then
            userInfoHashByNameManager.Add(ui.UserName, ui, 0)
        Else
            ' Removal uses the name passed in, since no record was found to read a name from.
            userInfoHashByNameManager.Remove(userName)
        End If


    End Sub

    ''' <summary>
    ''' Read-through lookup on userInfoHashByNameManager. A hit is returned directly. A miss falls
    ''' back to GetUserinfoByUsername with the default filter (enabled and not expired) and caches
    ''' any result. Misses are not cached, so every lookup of an unknown name goes back to the
    ''' database.
    ''' </summary>
    Public Function isContains(ByVal userName As String, ByVal dbStr As String) As ClassUserInfo
        Dim ui = userInfoHashByNameManager.GetValue(userName)
        If ui Is Nothing = False Then
            Return ui
        Else
            ui = GetUserinfoByUsername(userName, dbStr)
            If ui Is Nothing = False Then
                userInfoHashByNameManager.Add(ui.UserName, ui, 0)
            End If
            Return ui
        End If
    End Function

    ''' <summary>
    ''' Memory-only lookup. It returns Nothing for a CenterSN that Init or InitSingle has not
    ''' loaded, and never queries the database.
    ''' </summary>
    Public Function GetUserinfoByCentersn(ByVal csn As Integer) As ClassUserInfo

        If userInfoHash Is Nothing = False Then
            Return userInfoHash.GetValue(csn)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reloads with the connection string saved by the last Init call. This runs on the timer's
    ''' thread, concurrently with callers reading the caches.
    ''' </summary>
    Private Sub syncTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        Init(_dbStr)
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value stays inside the surrounding quoted SQL literal. For
    ''' example, O'Neil becomes O''Neil. Every string spliced into the SQL text of this class goes
    ''' through it.
    ''' </summary>
    Private Function EscapeSqlText(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

    ''' <summary>
    ''' Bracket-quotes a column name for UpdateByColumn after trimming it and doubling any closing
    ''' bracket. For example, " Phone " becomes [Phone] and a]b becomes [a]]b].
    ''' </summary>
    Private Function QuoteColumnName(ByVal name As String) As String
        Return "[" & Replace(Trim(name), "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Opens a connection for the IDbConnection overload. Returns the saved file path, or an empty
    ''' string when opening or exporting fails.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer) As String
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes one sheet: a header row in row 1, then one row per user in the subtree under
    ''' centersn, with borders, saved under dirSaveTo. The column order is sequence number,
    ''' UserName, UserPwd, role name, role type text, ContactUser, Phone, Address, enabled flag and
    ''' EndDate. This matches what ImportFromExcel reads back from columns 2 to 10.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer) As String
        Try
            Dim strTime As String = Now
            Dim workBook = New ClosedXML.Excel.XLWorkbook()
            Dim sheet = workBook.Worksheets.Add(pageHeader)
            sheet.Name = pageHeader
            Dim cnt As Integer = 0
            Dim row As Integer = 1
            cnt = 1
            ' Each header is written with equal start and end coordinates, so the merge helper
            ' covers a single cell. cnt advances one column per label, which places the ten
            ' headers in columns 1 to 10.
            ExcelMergeESheet(sheet, row, cnt, row, cnt, "序号", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "用户名", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "密码", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "角色", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "角色值", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "联系人", 10, True, "")
            cnt += 1

            ExcelMergeESheet(sheet, row, cnt, row, cnt, "电话", 10, True, "")
            cnt += 1
            ExcelMergeESheet(sheet, row, cnt, row, cnt, "单位", 10, True, "")
            cnt += 1
            ExcelMergeESheet(sheet, row, cnt, row, cnt, "是否可用", 10, True, "")
            cnt += 1
            ExcelMergeESheet(sheet, row, cnt, row, cnt, "到期时间", 10, True, "")
            cnt += 1
            ' Widths are assigned in the same order as the headers, with cntIndex running from 1
            ' to 10.
            Dim cntIndex = 1

            sheet.Columns(cntIndex, cntIndex).Width = 8.38
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 13.13
            cntIndex += 1

            sheet.Columns(cntIndex, cntIndex).Width = 20
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 10
            cntIndex += 1
            sheet.Columns(cntIndex, cntIndex).Width = 28.88
            cntIndex += 1
            ' Data starts in row 2, directly under the header.
            row += 1
            ' Gets the subtree through the stored procedure, with roles attached in one batch, so
            ' ui.userRole is normally set for the two role columns below.
            Dim l = GetAllUserinfoListInCentersnWithRights(sqlCon, centersn, True)
            If l Is Nothing = False Then
                For Each ui In l
                    cnt = 1
                    ' The sequence number comes from the sheet row. The first user, in row 2, gets
                    ' 1; the user in row 5 gets 4.
                    sheet.Cell(row, cnt).Value = row - 1
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.UserName
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.UserPwd
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.userRole.roleNameCn
                    cnt += 1
                    ' Role type text for column 5. ImportFromExcel parses this same column with
                    ' Enum.TryParse, so the text must stay parseable as an EnumUserRoleType for
                    ' the sheet to round-trip.
                    sheet.Cell(row, cnt).Value = ui.userRole.GetRoleTypeString
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.ContactUser
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.Phone

                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.Address
                    cnt += 1
                    ' IIf yields one of two fixed strings depending on EnableState. Import
                    ' converts the same text back with ConvertYesNoToBoolean.
                    sheet.Cell(row, cnt).Value = IIf(ui.EnableState, "是", "否")
                    cnt += 1
                    sheet.Cell(row, cnt).Value = ui.EndDate
                    cnt += 1

                    row += 1
                Next
            End If
            ' RangeUsed covers the header plus every written data row, so the thick outline and
            ' thin inner lines wrap the whole table. With no users it covers just the header row.
            sheet.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sheet.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin

            ' Colours only the header cells, row 1, columns 1 to 10.
            ExcelSetCellBackGroundESheet(sheet, 1, 1, 1, 10, XLColor.Periwinkle)


            ' The path is joined with a backslash, so a dirSaveTo that already ends in one
            ' produces a doubled separator.
            Dim fileSaveToName = dirSaveTo & "\" & fileName

            ' Any failure here or earlier, such as an invalid sheet name or an unwritable folder,
            ' is caught below and turned into an empty return value.
            workBook.SaveAs(fileSaveToName)

            Return fileSaveToName
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Parses every worksheet into ClassUserInfo objects, skipping each sheet's first row. Rows
    ''' with an existing user name, an unknown role type or a bad end date are reported and left
    ''' out. Valid rows are inserted only after all sheets are read, each with a role relation.
    ''' Returns an empty string on full success, otherwise the error text behind a fixed prefix, or
    ''' the exception message when the workbook cannot be processed.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As System.IO.MemoryStream, ByVal sqlCon As IDbConnection, ByVal upperCentersn As Integer) As String
        Try
            Dim err As New StringBuilder
            Dim book = New ClosedXML.Excel.XLWorkbook(sr)
            Dim uList As New List(Of ClassUserInfo)
            Dim userRoleRelateMng As New ClassUserRoleRelateManager
            For Each sheet In book.Worksheets
                Dim earlyColumn = sheet.ColumnCount
                ' iRow is the row's position within the sheet and appears in error messages. Every
                ' path through the row loop must advance it, which is why each Continue For is
                ' preceded by iRow += 1.
                Dim iRow = 1
                For Each row In sheet.Rows
                    Dim iColumn = 1
                    ' Row 1 of each sheet is the header and is skipped.
                    If iRow > 1 Then
                        Try
                            Dim ui As New ClassUserInfo
                            With ui
                                ' Column 1 holds the export's sequence number and is ignored, so
                                ' reading starts at column 2.
                                iColumn += 1
                                .UserName = Trim(row.Cell(iColumn).Value)
                                ' Checks the cache, then the database with isContainsOverDate
                                ' True, so a name already used by a disabled or expired user also
                                ' counts as existing. Continue For leaves the With block and moves
                                ' on to the next row.
                                Dim uiTemp = GetUserinfoByUsername(.UserName, sqlCon, True)
                                If uiTemp Is Nothing = False Then
                                    err.AppendFormat("第{0}行用户{1}已存在", iRow, .UserName)
                                    iRow += 1
                                    Continue For
                                End If
                                iColumn += 1
                                .UserPwd = Trim(row.Cell(iColumn).Value)
                                iColumn += 1

                                ' Used only in error messages; the role itself is chosen from the
                                ' role type text in the next column.
                                Dim roleName As String = Trim(row.Cell(iColumn).Value)
                                iColumn += 1
                                Dim roleTypeString As String = Trim(row.Cell(iColumn).Value)

                                Dim roleType As EnumUserRoleType

                                Dim userRole As New ClassUserRole

                                ' TryParse accepts an EnumUserRoleType member name or a numeric
                                ' value. Anything else rejects the row.
                                If System.Enum.TryParse(Of EnumUserRoleType)(roleTypeString, roleType) Then

                                    Dim roles = userRoleManager.GetClassByRoleType(sqlCon, roleType)
                                    If roles Is Nothing OrElse roles.Count = 0 Then
                                        err.AppendFormat("第{0}行用户角色{1}不存在", iRow, roleName)
                                        iRow += 1
                                        Continue For
                                    Else
                                        ' When several roles share the type, the first one
                                        ' returned by the role manager is used.
                                        userRole = roles(0)
                                    End If

                                Else
                                    err.AppendFormat("第{0}行用户角色{1}不正确", iRow, roleName)
                                    iRow += 1
                                    Continue For
                                End If
                                .userRole = userRole
                                iColumn += 1
                                .ContactUser = Trim(row.Cell(iColumn).Value)

                                iColumn += 1
                                .Phone = Trim(row.Cell(iColumn).Value)


                                iColumn += 1


                                Dim Address = Trim(row.Cell(iColumn).Value)

                                .Address = Address
                                iColumn += 1
                                .EnableState = ModuleConvert.ConvertYesNoToBoolean(Trim(row.Cell(iColumn).Value))
                                iColumn += 1
                                Dim endDateStr = Trim(row.Cell(iColumn).Value)

                                ' The end date must be a positive number of days counted from the
                                ' base date below, the serial-day form spreadsheets use for dates.
                                ' A value of 3 gives the day three days after the base. Text that
                                ' is not numeric, zero and negative numbers all reject the row.
                                If IsNumeric(endDateStr) Then
                                    Dim days As Double = endDateStr
                                    If days > 0 Then
                                        Dim baseDate As New Date(1899, 12, 30)
                                        .EndDate = DateAdd(DateInterval.Day, days, baseDate)
                                    Else
                                        err.AppendFormat("时间{0}不正确", endDateStr)
                                        iRow += 1
                                        Continue For
                                    End If
                                Else
                                    err.AppendFormat("时间{0}不正确", endDateStr)
                                    iRow += 1
                                    Continue For
                                End If

                                iColumn += 1
                            End With
                            ' Every imported user is placed directly under upperCentersn.
                            ui.BelongsTo = upperCentersn
                            uList.Add(ui)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ImportFromExcel")
                            err.AppendFormat("第{0}行", iRow)
                        End Try

                    End If
                    iRow += 1
                Next
            Next
            ' Inserts run one at a time with no shared transaction, so users inserted before a
            ' later failure stay in the table.
            If uList Is Nothing = False AndAlso uList.Count > 0 Then
                For Each ui In uList
                    Dim ret = Insert(sqlCon, ui)
                    If ret > 0 Then
                        ' Re-reads the new user by name with isContainsOverDate True to learn the
                        ' CenterSN the database assigned. Insert does not write that value back
                        ' onto the object.
                        Dim uiTemp = GetUserinfoWithRightsByUserName(sqlCon, ui.UserName, True)
                        If uiTemp Is Nothing = False Then
                            ' Links the new user to the role chosen during parsing. If this insert
                            ' fails, the user remains without a role relation and the failure is
                            ' reported by user and role name.
                            Dim userRoleRelate As New ClassUserRoleRelate
                            userRoleRelate.centerSn = uiTemp.CenterSN
                            userRoleRelate.createDate = Now
                            userRoleRelate.roleID = ui.userRole.roleID
                            Dim r = userRoleRelateMng.Insert(sqlCon, userRoleRelate)
                            If r <= 0 Then

                                err.AppendFormat("用户{0}角色{1}创建失败", ui.UserName, ui.userRole.roleNameCn)
                            End If
                        Else
                            err.AppendFormat("用户{0}创建失败", ui.UserName)
                        End If

                    Else
                        err.AppendFormat("用户{0}创建失败", ui.UserName)
                    End If
                Next
            End If
            Dim errT As String = err.ToString
            If errT.Length > 0 Then
                Return "存在错误：" & errT
            Else
                Return errT
            End If
        Catch ex As Exception
            ' Reached only by errors outside the per-row handling, such as a stream that is not a
            ' readable workbook. The message is returned without being logged.
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Opens a connection for the IDbConnection overload; returns Nothing on failure.
    ''' </summary>
    Public Function GetUserinfoListByRegDate(ByVal dbStr As String, ByVal startDate As Date, ByVal endDate As Date) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByRegDate(sqlCon, startDate, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByRegDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters users in the subtree below oprCentersn, or in the whole table when oprCentersn is
    ''' -1. Empty text filters are left out, as are date ranges whose end is not after their start.
    ''' The remaining conditions are joined with and.
    ''' </summary>
    Public Function GetListBy(sqlConn As IDbConnection, oprCentersn As Integer, userName As String, phone As String, createStartDate As Date, createEndDate As Date, endStartDate As Date, endEndDate As Date, reviewStatus As EnumReviewStatus, reviewBeginDate As Date, reviewEndDate As Date, companyName As String, USCC As String) As List(Of ClassUserInfo)
        Try
            ' Recursive CTE: the anchor selects the operator's own row, and each recursion step
            ' adds users whose BelongsTo equals a CenterSN already collected. The result is the
            ' operator plus all descendants. For example, if user 5 belongs to 1 and user 9
            ' belongs to 5, oprCentersn 1 yields rows 1, 5 and 9.
            Dim tempSql As String = String.Format(" with temp_users as(
select * from userinfo where centersn={0}
union all
select  a.* from userinfo A,temp_users B where b.centersn=a.belongsto)
select * from temp_users ", oprCentersn)
            If oprCentersn = -1 Then
                tempSql = "select * from userinfo"
            End If

            Dim whereLst As New List(Of String)
            ' Each text filter passes through ModuleSql.FormatQueryPara before being placed inside
            ' a like '%...%' pattern, so a match anywhere in the column counts.
            userName = ModuleSql.FormatQueryPara(userName)
            phone = ModuleSql.FormatQueryPara(phone)
            companyName = ModuleSql.FormatQueryPara(companyName)
            USCC = ModuleSql.FormatQueryPara(USCC)
            If userName.Length > 0 Then
                whereLst.Add(String.Format("userName like '%{0}%'", userName))
            End If
            If phone.Length > 0 Then
                whereLst.Add(String.Format("phone like '%{0}%'", phone))
            End If
            If companyName.Length > 0 Then
                whereLst.Add(String.Format("company like '%{0}%'", companyName))
            End If

            If USCC.Length > 0 Then
                whereLst.Add(String.Format("orgcode like '%{0}%'", USCC))
            End If
            ' A range applies only when its end is strictly after its start. Leaving both dates at
            ' the same value, such as the Date default, turns the filter off. Both ends are
            ' inclusive, and the dates are written into the SQL in the current culture's format.
            If createEndDate > createStartDate Then
                whereLst.Add(String.Format("CreateDate>='{0}' and CreateDate<='{1}' ", createStartDate, createEndDate))
            End If

            If endEndDate > endStartDate Then
                whereLst.Add(String.Format("EndDate>='{0}' and EndDate<='{1}' ", endStartDate, endEndDate))
            End If

            If reviewEndDate > reviewBeginDate Then
                whereLst.Add(String.Format("reviewDate>='{0}' and reviewDate<='{1}' ", reviewBeginDate, reviewEndDate))
            End If

            ' EnumReviewStatus.所有状态 adds no condition. Any other value is compared as its integer,
            ' because String.Format on the enum itself would write the member name.
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim iReviewStatus As Integer = reviewStatus
                whereLst.Add(String.Format("reviewStatus={0}", iReviewStatus))
            End If

            Dim whereStr As String = ""
            If whereLst.Count > 0 Then
                whereStr = String.Join(" and ", whereLst)
            End If

            If whereStr.Length > 0 Then
                ' The where clause follows the CTE's final select, so it filters the collected
                ' subtree rather than only the anchor row.
                tempSql = String.Format(" {0} where {1}", tempSql, whereStr)
            End If
            Return GetListFromReader(sqlConn, tempSql, "ClassUserinfoManager_ GetListBy")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds report rows combining user and company data from two queries over the same subtree.
    ''' The first selects users alone, filtered by user fields. The second joins users to company on
    ''' orgCode = USCC, filtered by both user and company fields. Joined rows come first; users
    ''' missing from the join are appended afterwards unless a company-only filter is set.
    ''' </summary>
    Public Function GetListExtBy(sqlConn As IDbConnection, oprCentersn As Integer, userName As String, ContactUser As String, contactPhone As String, reviewStatus As EnumReviewStatus, USCC As String,
                    companyName As String, businessPermitNo As String, createStartDate As Date, createEndDate As Date, endStartDate As Date, endEndDate As Date,
                    reviewDateStartDate As Date, reviewDateEndDate As Date) As List(Of ClassUserInfoReport)
        Try
            Dim comMng As New ClassCompanyManager
            ' Aliasing temp_users as userinfo lets the same userinfo.-prefixed conditions work
            ' both here and in the plain-table form used for -1.
            Dim tempSql As String = String.Format(" with temp_users as(
select * from userinfo where centersn={0}
union all
select  a.* from userinfo A,temp_users B where b.centersn=a.belongsto)
select * from temp_users as userinfo ", oprCentersn)
            If oprCentersn = -1 Then
                tempSql = "select * from userinfo"
            End If
            ' Text filters are normalised once here and reused by both queries below.
            userName = ModuleSql.FormatQueryPara(userName)
            ContactUser = ModuleSql.FormatQueryPara(ContactUser)
            contactPhone = ModuleSql.FormatQueryPara(contactPhone)
            USCC = ModuleSql.FormatQueryPara(USCC)
            companyName = ModuleSql.FormatQueryPara(companyName)
            businessPermitNo = ModuleSql.FormatQueryPara(businessPermitNo)
            Dim whereLst As New List(Of String)
            If userName.Length > 0 Then
                whereLst.Add(String.Format("userinfo.userName like '%{0}%'", userName))
            End If
            If contactPhone.Length > 0 Then
                whereLst.Add(String.Format("userinfo.phone like '%{0}%'", contactPhone))
            End If
            If ContactUser.Length > 0 Then
                whereLst.Add(String.Format("userinfo.ContactUser like '%{0}%'", ContactUser))
            End If


            ' Same rule as in GetListBy: a range counts only when its end is after its start, and
            ' both ends are inclusive.
            If reviewDateEndDate > reviewDateStartDate Then
                whereLst.Add(String.Format("userinfo.reviewDate>='{0}' and userinfo.reviewDate<='{1}' ", reviewDateStartDate, reviewDateEndDate))
            End If

            If createEndDate > createStartDate Then
                whereLst.Add(String.Format("userinfo.CreateDate>='{0}' and userinfo.CreateDate<='{1}' ", createStartDate, createEndDate))
            End If

            If endEndDate > endStartDate Then
                whereLst.Add(String.Format("userinfo.EndDate>='{0}' and userinfo.EndDate<='{1}' ", endStartDate, endEndDate))
            End If


            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim iReviewStatus As Integer = reviewStatus
                whereLst.Add(String.Format("userinfo.reviewStatus={0} ", iReviewStatus))
            End If

            Dim whereStr As String = ""
            If whereLst.Count > 0 Then
                whereStr = String.Join(" and ", whereLst)
            End If
            Dim tempSql_ As String = tempSql
            If whereStr.Length > 0 Then
                tempSql_ = String.Format(" {0} where {1}", tempSql, whereStr)
            End If
            ' listBy holds every user that passes the user filters, whether or not a company
            ' matches; it supplies the users appended after the join.
            Dim listBy = GetListFromReader(sqlConn, tempSql_, "ClassUserinfoManager_ GetListBy")
            ' whereLst is not cleared, so the join query repeats every user condition and then
            ' adds the company ones.
            whereStr = ""
            ' The same recursive subtree, now inner-joined to company on orgCode = USCC. Only
            ' users whose orgCode matches a company row appear, once per matching company row.
            tempSql = String.Format("WITH temp_users AS (SELECT   *
                                    FROM      UserInfo
                                    WHERE   (Centersn = {0})
                                    UNION ALL
                                    SELECT   A.*
                                    FROM      UserInfo AS A CROSS JOIN
                                                    temp_users AS B
                                    WHERE   (b.centersn = A.BelongsTo))
    SELECT   UserInfo.*
    FROM      temp_users AS UserInfo INNER JOIN
                    company ON UserInfo.orgCode = company.USCC", oprCentersn)
            ' In the whole-table form the select also returns the company columns, which the
            ' company mapping below reads from the same row.
            If oprCentersn = -1 Then
                tempSql = "SELECT   UserInfo.*,company.* 
FROM      UserInfo INNER JOIN
                company ON UserInfo.orgCode = company.USCC "
            End If

            ' Contact name and phone are also matched against company columns. With these filters,
            ' a joined row needs both the user's and the company's values to match.
            If ContactUser.Length > 0 Then
                whereLst.Add(String.Format("company.Contact like '%{0}%'", ContactUser))
            End If
            If contactPhone.Length > 0 Then
                whereLst.Add(String.Format("company.phone like '%{0}%'", contactPhone))
            End If
            If USCC.Length > 0 Then
                whereLst.Add(String.Format("company.USCC like '%{0}%'", USCC))
            End If
            If companyName.Length > 0 Then
                whereLst.Add(String.Format("company.name like '%{0}%'", companyName))
            End If
            If businessPermitNo.Length > 0 Then
                whereLst.Add(String.Format("company.businessPermitNo like '%{0}%'", businessPermitNo))
            End If

            If whereLst.Count > 0 Then
                whereStr = String.Join(" and ", whereLst)
            End If
            tempSql_ = tempSql
            If whereStr.Length > 0 Then
                tempSql_ = String.Format(" {0} where {1}", tempSql, whereStr)
            End If

            ' Result list, joined rows first and then any appended users.
            Dim ret As New List(Of ClassUserInfoReport)
            ' Records the CenterSNs already present from the join, so those users are not appended
            ' a second time.
            Dim joinedCsns As New HashSet(Of Integer)
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlConn, tempSql_, "ClassUserinfoManager_ GetListExtBy")
                While reader.Read
                    Dim uiReport As New ClassUserInfoReport
                    ' Both mappings read the same current reader row, the user first and then the
                    ' company, and both are copied onto one report object.
                    Dim ui = GetClassFromReader(reader)
                    If ui IsNot Nothing Then joinedCsns.Add(ui.CenterSN)
                    Dim com = comMng.GetClassFromReader(reader)
                    CopyDataByPropertyName(ui, uiReport)
                    CopyDataByPropertyName(com, uiReport)
                    ret.Add(uiReport)
                End While
            End Using

            ' Users without a matching company row are added only when no company-only filter is set.
            Dim isCompanyFiltered As Boolean = USCC.Length > 0 OrElse companyName.Length > 0 OrElse businessPermitNo.Length > 0
            For Each ui In listBy
                ' Skips users already present from the join. For example, with users 1, 5 and 9 in
                ' listBy and only 5 joined, the result is 5 followed by 1 and 9. With a
                ' company-only filter, nothing is appended.
                If isCompanyFiltered OrElse joinedCsns.Contains(ui.CenterSN) Then Continue For

                Dim uiReport As New ClassUserInfoReport
                CopyDataByPropertyName(ui, uiReport)
                ret.Add(uiReport)

            Next


            Return ret
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetListExtBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The registration window is inclusive at both ends, and the dates are formatted into the SQL
    ''' with the current culture.
    ''' </summary>
    Public Function GetUserinfoListByRegDate(ByVal sqlCon As IDbConnection, ByVal startDate As Date, ByVal endDate As Date) As List(Of ClassUserInfo)

        Dim sqlTxt As String = String.Format("select * from userinfo  where CreateDate>='{0}' and CreateDate<='{1}'", startDate, endDate)
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByRegDate")
    End Function

    Public Function GetUserinfoListByPhone(ByVal sqlCon As IDbConnection, ByVal phone As String) As List(Of ClassUserInfo)

        ' Exact match on Phone, with each user's role attached by GetListFromReader.
        Dim sqlTxt As String = String.Format("select * from userinfo  where Phone='{0}' ", EscapeSqlText(phone))
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByPhone")
    End Function

    '根据角色类型获取所有用户
    Public Function GetUserinfoListByRoleType(ByVal dbStr As String, ByVal roleType As EnumUserRoleType, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        ' Returns Nothing when opening the connection or running the query throws. An empty list
        ' means the query ran but matched nothing.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByRoleType(sqlCon, roleType, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByRoleType")
        End Try
        Return Nothing
    End Function

    '根据角色类型获取所有用户
    Public Function GetUserinfoListByRoleType(ByVal sqlCon As IDbConnection, ByVal roleType As EnumUserRoleType, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        ' Joins users to their role relations and roles, so a user linked to several roles appears
        ' once per relation row. The role-type filter is applied afterwards in memory.
        Dim sqlTxt As String = "SELECT UserInfo.* " & _
" FROM  userRole INNER JOIN  userRoleRelate ON userRole.roleID = userRoleRelate.roleID INNER JOIN  UserInfo ON userRoleRelate.centerSn = UserInfo.Centersn "

        If (isContainsOverDate = False) Then
            ' Unless overdue users are wanted, keeps only rows whose EndDate is after the current
            ' moment, written in the current culture's format.
            sqlTxt = String.Format("{0} where UserInfo.enddate>'{1}'", sqlTxt, Now)
        End If
        Dim listBy As List(Of ClassUserInfo) = GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByRoleType")
        ' An empty result, or Nothing from a failed query, is returned unchanged.
        If (listBy Is Nothing OrElse listBy.Count = 0) Then
            Return listBy
        End If
        If roleType = EnumUserRoleType.所有 Then
            Return listBy
        Else
            ' Keeps users whose attached role lists roleType; GetListFromReader attached that
            ' role. EnumUserRoleType.所有 skips this filter.
            Return (From userInfo In listBy Where userInfo.userRole.roleTypeList.IndexOf(roleType) <> -1).ToList()
        End If


    End Function
    '根据角色获取所有用户
    Public Function GetUserinfoListByRoleID(ByVal dbStr As String, ByVal userRole As Integer) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The Integer overload of GetListByFlag is the role-ID query.
                Return GetListByFlag(sqlCon, userRole)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByRoleID")
        End Try
        Return Nothing
    End Function

    '获取所有的已授权的用户
    Public Function GetAllUserinfoListWithRights(ByVal dbStr As String, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetAllUserinfoListWithRights(sqlCon, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoListWithRights")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every user, then replaces the role GetListFromReader already attached with
    ''' GetUserRoleByCentersn, one query per user. Init uses this to fill the caches.
    ''' </summary>
    Public Function GetAllUserinfoListWithRights(ByVal sqlCon As IDbConnection, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Dim uList = GetAllUserinfoList(sqlCon, isContainsOverDate)
            ' Nothing from the load is passed through, which tells Init to keep its current
            ' caches.
            If (uList Is Nothing) Then
                Return Nothing
            End If
            For Each ui In uList
                ui.userRole = userRoleManager.GetUserRoleByCentersn(sqlCon, ui.CenterSN)

            Next
            Return uList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoListWithRights")
        End Try
        Return Nothing
    End Function

    Public Function GetUserinfoWithRightsByUserName(ByVal dbStr As String, ByVal userName As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoWithRightsByUserName(sqlCon, userName, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoWithRightsByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Goes through GetUserinfoByUsername, so a cache hit skips the user query. The role is still
    ''' fetched from the database and assigned onto the returned object, which on a hit is the
    ''' shared cached instance itself.
    ''' </summary>
    Public Function GetUserinfoWithRightsByUserName(ByVal sqlCon As IDbConnection, ByVal userName As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Dim ui = GetUserinfoByUsername(userName, sqlCon, isContainsOverDate)
            If (ui Is Nothing) Then
                Return ui
            End If

            ui.userRole = userRoleManager.GetUserRoleByCentersn(sqlCon, ui.CenterSN)
            Return ui

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoWithRightsByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetUserinfoWithRightsByCentersn(ByVal dbStr As String, ByVal centersn As Integer, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoWithRightsByCentersn(sqlCon, centersn, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoWithRightsByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The database lookup applies the enable and end-date conditions unless isContainsOverDate is
    ''' True; the role is then fetched in a separate query.
    ''' </summary>
    Public Function GetUserinfoWithRightsByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Dim ui As ClassUserInfo = GetUserinfoByCentersn(centersn, sqlCon, isContainsOverDate)
            If (ui Is Nothing) Then
                Return ui
            End If

            ui.userRole = userRoleManager.GetUserRoleByCentersn(sqlCon, ui.CenterSN)
            Return ui
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoWithRightsByCentersn")
        End Try

        Return Nothing

    End Function

    Public Function GetUserRoleByUserName(ByVal dbStr As String, ByVal userName As String) As ClassUserRole
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserRoleByUserName(sqlCon, userName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserRoleByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetUserRoleByUserName(ByVal sqlCon As IDbConnection, ByVal userName As String) As ClassUserRole
        ' Nested join: UserInfo is joined to userRoleRelate first, then that result to userRole.
        ' Only role columns are selected, and one ClassUserRole is mapped for the named user.
        Dim sqlTxt As String = "SELECT     userRole.*  FROM         userRole INNER JOIN  " & _
                         "userRoleRelate INNER JOIN  UserInfo ON userRoleRelate.centerSn = UserInfo.Centersn ON " & _
                          "userRole.roleID = userRoleRelate.roleID  WHERE     (UserInfo.userName = '" & EscapeSqlText(userName) & "')"

        Return ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserRoleByUserName")
    End Function

    Public Function GetUserinfoListByVehicleNo(ByVal dbStr As String, ByVal VehicleNO As String) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByVehicleNo(sqlCon, VehicleNO)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoListByVehicleNo")
        End Try
        Return Nothing
    End Function

    Public Function GetUserinfoListByVehicleNo(ByVal sqlCon As IDbConnection, ByVal VehicleNO As String) As List(Of ClassUserInfo)
        ' Users linked through _Grouping to the vehicle with this number, in ascending CenterSN
        ' order. A user with several grouping rows for that vehicle appears more than once.
        Dim sqlTxt As String = "SELECT UserInfo.* FROM   UserInfo INNER JOIN  _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
                         "Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN  WHERE     (Vehicle.VehicleNO='" & EscapeSqlText(VehicleNO) & "') ORDER BY UserInfo.Centersn asc"
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByVehicleNo")
    End Function

    '根据终端ID获取所有到期的用户的信息（获取到期，终端欠费续费通知列表）
    Public Function GetUserinfoListByTerminalID(ByVal dbStr As String, ByVal terminalID As String) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByTerminalID(sqlCon, terminalID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoListByTerminalID")
        End Try
        Return Nothing
    End Function

    '根据终端ID获取所有到期的用户的信息（获取到期，终端欠费续费通知列表）
    Public Function GetUserinfoListByTerminalID(ByVal sqlCon As IDbConnection, ByVal terminalID As String) As List(Of ClassUserInfo)
        ' Same join as the vehicle-number query, keyed on TerminalID instead.
        Dim sqlTxt As String = "SELECT UserInfo.* FROM   UserInfo INNER JOIN  _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
                      "Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN  WHERE     (Vehicle.TerminalID = '" & EscapeSqlText(terminalID) & "') ORDER BY UserInfo.Centersn asc"

        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByTerminalID")
    End Function

    '根据联系人的名称获取所有用户信息
    Public Function GetUserinfoByContactUser(ByVal dbStr As String, ByVal contactUser As String) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Delegates to GetListByContactUser, which matches the trimmed contact name
                ' exactly.
                Return GetListByContactUser(sqlCon, contactUser)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoByContactUser")
        End Try
        Return Nothing
    End Function

    '根据微信号获取用户信息
    Public Function GetUserinfoByWeiXin(ByVal dbStr As String, ByVal weiXin As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoByWeiXin(sqlCon, weiXin, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoByWeiXin")
        End Try
        Return Nothing
    End Function

    '根据微信号获取用户信息
    Public Function GetUserinfoByWeiXin(ByVal sqlCon As IDbConnection, ByVal weiXin As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo

        ' The value is matched against both the weixin and the miniProgram column, so either
        ' identifier finds the user. A single user is mapped, with its role attached.
        Dim sqlTxt As String = "select * from userinfo where weixin='" & EscapeSqlText(weiXin) & "' or miniProgram='" & EscapeSqlText(weiXin) & "'"
        Return GetClassFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoByWeiXin")

    End Function

    Public Function GetAllParentUsersByCentersn(ByVal dbstr As String, ByVal centerSn As Integer, ByVal topParentName As String) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return GetAllParentUsersByCentersn(sqlCon, centerSn, topParentName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllParentUsersByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Calls the stored procedure getAllParentUsersByCentersn with the starting CenterSN and the
    ''' top parent name, and maps each row without attaching roles. Returns an empty list when the
    ''' procedure yields no rows, and Nothing on error.
    ''' </summary>
    Public Function GetAllParentUsersByCentersn(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer, ByVal topParentName As String) As List(Of ClassUserInfo)
        Try
            Using sqlCmd = sqlCon.CreateCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "getAllParentUsersByCentersn"

                    ModuleSql.AddIdbSQLParameter("@csn", centerSn, sqlCmd)
                    ModuleSql.AddIdbSQLParameter("@parentUsername", topParentName, sqlCmd)

                    ' Returning from inside the nested Using blocks still disposes the reader and
                    ' the command before the method exits.
                    Using reader As IDataReader = .ExecuteReader
                        Dim uList As New List(Of ClassUserInfo)
                        While reader.Read
                            Dim ui = GetClassFromReader(reader)
                            ' Rows the mapper turns into Nothing are skipped, so the list holds
                            ' only mapped users.
                            If ui Is Nothing Then
                            Else
                                uList.Add(ui)
                            End If
                        End While
                        Return uList
                    End Using
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ getAllParentUsersByCentersn")
        End Try
        Return Nothing
    End Function


    '************************************************************************************************************
    Public Function GetAllUserinfoList(ByVal dbstr As String, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return GetAllUserinfoList(sqlCon, isContainsOverdate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unfiltered select of the whole table; each user's role is attached by a separate query.
    ''' </summary>
    Public Function GetAllUserinfoList(ByVal sqlCon As IDbConnection, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)

        Dim sqlTxt As String = "select * from userinfo"
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_  GetAllUserinfoList")

    End Function


    '获取centerSn用户所管辖的所有用户信息
    Public Function GetAllUserinfoListInCentersn(ByVal dbstr As String, ByVal centerSn As Integer, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return GetAllUserinfoListInCentersn(sqlCon, centerSn, isContainsOverdate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoListInCentersn")
        End Try
        Return Nothing
    End Function

    '获取centerSn用户所管辖的所有用户信息
    Public Function GetAllUserinfoListInCentersn(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        ' Runs the stored procedure getAllSubUsersByCentersn for the subtree under centerSn and
        ' maps the rows without attaching any role.
        Try
            Using sqlCmd = sqlCon.CreateCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "getAllSubUsersByCentersn"

                    ModuleSql.AddIdbSQLParameter("@centersn", centerSn, sqlCmd)
                    Using reader As IDataReader = .ExecuteReader
                        Dim uList As New List(Of ClassUserInfo)
                        While reader.Read
                            Dim ui = GetClassFromReader(reader)
                            If ui Is Nothing Then
                            Else
                                uList.Add(ui)
                            End If

                        End While

                        Return uList
                    End Using
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoListInCentersn")
        End Try
        Return Nothing
    End Function

    '********************************************************************************************************************************************

    '从系统的所有用户中获取所有激活的用户
    Public Function GetUserinfoList(ByVal dbStr As String, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetUserinfoList(sqlCon, isContainsOverDate)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoList")
        End Try
        Return Nothing
    End Function

    '从系统的所有用户中获取所有激活的用户
    Public Function GetUserinfoList(ByVal sqlCon As IDbConnection, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        Dim list As New List(Of ClassUserInfo)
        Dim sqlTxt As String = "SELECT * FROM UserInfo "
        ' Without overdue users, keeps rows that are enabled and whose EndDate is at least one
        ' calendar day after today, because datediff(day, EndDate, GETDATE()) is negative only
        ' then. With EndDate tomorrow the difference is -1 and the row stays; with EndDate later
        ' today it is 0 and the row is dropped.
        Dim whereCon As String = " where (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0)"

        If isContainsOverDate = False Then
            sqlTxt &= whereCon
        End If

        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoList")

    End Function

    '*************************************************************************
    Public Function GetUserinfoByCentersn(ByVal csn As Integer, ByVal dbStr As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoByCentersn(csn, sqlCon, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoByCenterSn")
        End Try
        Return Nothing
    End Function
    '根据centersn获取用户的相关信息
    Public Function GetUserinfoByCentersn(ByVal csn As Integer, ByVal sqlCon As IDbConnection, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        ' Unless isContainsOverDate is True, the same enabled and at-least-tomorrow rule as
        ' GetUserinfoList is appended.
        Dim sqlTxt As String = "SELECT * FROM UserInfo WHERE (Centersn = '" & csn & "' )  "
        Dim whereCon As String = " AND (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0) "

        If isContainsOverDate = False Then
            sqlTxt &= whereCon
        End If
        Return GetClassFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoByCenterSn")

    End Function

    '根据username获取用户的相关信息
    Public Function GetUserinfoByUsername(ByVal userName As String, ByVal dbStr As String, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo
        Try
            ' A cache hit returns before any connection is opened, and isContainsOverDate is not
            ' applied to it.
            If userInfoHashByUserName.isContainsKey(userName) Then
                Return userInfoHashByUserName.GetValue(userName)
            End If


            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoByUsername(userName, sqlCon, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserinfoByUsername")
        End Try
        Return Nothing

    End Function

    '根据username获取用户的相关信息
    Public Function GetUserinfoByUsername(ByVal userName As String, ByVal sqlCon As IDbConnection, Optional ByVal isContainsOverDate As Boolean = False) As ClassUserInfo

        ' The same cache check as the connection-string overload. Only the database path below
        ' applies the enable and end-date conditions.
        If userInfoHashByUserName.isContainsKey(userName) Then
            Return userInfoHashByUserName.GetValue(userName)
        End If

        Dim sqlTxt As String = "SELECT * FROM UserInfo WHERE (UserName = '" & EscapeSqlText(userName) & "' )  "
        Dim whereCon As String = " AND (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0) "

        If isContainsOverDate = False Then
            sqlTxt &= whereCon
        End If
        ' GetClassFromReader maps a single user and attaches its role.
        Return GetClassFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoByUsername")

    End Function

    ''' <summary>
    ''' Opens a connection for Insert; returns Insert's result, or -1 when opening fails.
    ''' </summary>
    Public Function InsertUserinfo(ByVal u As ClassUserInfo, ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, u)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertUserinfo")
        End Try
        Return -1
    End Function

    Public Function GetUserinfoListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetUserinfoListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassUserInfo)

        ' Exact match on the trimmed orgCode.
        Dim sqlTxt As String = "select * from userinfo where orgCode='" & EscapeSqlText(Trim(orgCode)) & "'"
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByOrgCode")
    End Function
    Public Function GetUserinfoListByOrgCodeRoleType(ByVal dbStr As String, ByVal orgCode As String, ByVal roleType As EnumUserRoleType, ByVal isContainsEndDate As Boolean) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserinfoListByOrgCodeRoleType(sqlCon, orgCode, roleType, isContainsEndDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByOrgCodeRoleType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins users with this orgCode to their role relations and roles, so a user appears once per
    ''' relation row. Then optionally drops expired users and filters by role type in memory.
    ''' </summary>
    Public Function GetUserinfoListByOrgCodeRoleType(ByVal sqlCon As IDbConnection, ByVal orgCode As String, ByVal roleType As EnumUserRoleType, ByVal isContainsEndDate As Boolean) As List(Of ClassUserInfo)
        Dim sqlTxt As String = String.Format("SELECT   UserInfo.*  
    FROM      UserInfo INNER JOIN
                    userRoleRelate ON UserInfo.Centersn = userRoleRelate.centerSn INNER JOIN
                    userRole ON userRoleRelate.roleID = userRole.roleID
     where  UserInfo.orgCode='{0}' ", EscapeSqlText(Trim(orgCode)))
        Dim whereList As New List(Of String)
        ' At most one extra condition is collected; it is appended after the orgCode condition
        ' with and.
        If isContainsEndDate = False Then
            whereList.Add(String.Format("UserInfo.enddate>'{0}'", Now))
        End If
        If whereList.Count > 0 Then
            sqlTxt = String.Format("{0} and {1}", sqlTxt, String.Join(" and ", whereList))
        End If

        Dim listBy As List(Of ClassUserInfo) = GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByOrgCodeRoleType")
        If (listBy Is Nothing OrElse listBy.Count = 0) Then
            Return listBy
        Else
            If roleType <> EnumUserRoleType.所有 Then
                Dim iRoleType As Integer = roleType
                ' Compares against the integer value of roleType in the role's type list.
                ' EnumUserRoleType.所有 keeps every user.
                listBy = (From userInfo In listBy Where userInfo.userRole.roleTypeList.IndexOf(iRoleType) <> -1).ToList()
            End If
            Return listBy

        End If


    End Function

    ''' <summary>
    ''' Opens a connection and runs Update for the row identified by u.CenterSN; returns -1 when
    ''' opening fails.
    ''' </summary>
    Public Function UpdateUserinfo(ByVal u As ClassUserInfo, ByVal dbStr As String, ByVal csn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, u)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ UpdateUserinfo")
        End Try
        Return -1
    End Function

    '删除UserInfo
    Public Function DeleteUserInfoByCenterSn(ByVal centersn As Integer, ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Deletes the row through DeleteByFlag. The in-memory caches are unchanged until
                ' InitSingle or the next Init.
                Return DeleteByFlag(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ DeleteUserInfoByCenterSn")
        End Try

    End Function

    '获取用户列表
    Public Function GetUserInfoListByBelongTo(ByVal centerSn As Integer, ByVal dbStr As String, ByVal reviewStatus As EnumReviewStatus) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Direct children of centerSn only, optionally limited to one review status.
                Return GetListByBelongTo(sqlCon, centerSn, reviewStatus)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetUserInfoListByBelongTo")
        End Try
        Return Nothing
    End Function

    '获取centerSn用户所管辖的所有用户信息
    Public Function GetAllUserinfoListInCentersnWithRights(ByVal dbstr As String, ByVal centerSn As Integer, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbstr)
                sqlCon.Open()
                Return GetAllUserinfoListInCentersnWithRights(sqlCon, centerSn, isContainsOverdate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserinfoManager_ GetAllUserinfoListInCentersnWithRights")
        End Try
        Return Nothing
    End Function

    '获取centerSn用户所管辖的所有用户信息
    Public Function GetAllUserinfoListInCentersnWithRights(ByVal sqlCon As IDbConnection, ByVal iCenterSn As Integer, Optional ByVal isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        ' Loads the subtree through the stored procedure, then attaches roles with one batched
        ' query instead of one query per user.
        Try
            Using sqlCmd = sqlCon.CreateCommand
                With sqlCmd
                    .Connection = sqlCon
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "getAllSubUsersByCentersn"

                    ModuleSql.AddIdbSQLParameter("@centersn", iCenterSn, sqlCmd)
                    Dim uList As New List(Of ClassUserInfo)
                    Using reader As IDataReader = .ExecuteReader
                        While reader.Read
                            Dim ui = GetClassFromReader(reader)
                            If ui Is Nothing Then
                            Else
                                uList.Add(ui)
                            End If

                        End While

                    End Using
                    ' Distinct CenterSNs are joined with commas for the batch queries. For
                    ' example, users 3, 7 and 7 give "3,7".
                    Dim csnList = (From ui In uList Select ui.CenterSN).Distinct.ToList

                    Dim ulrList = userRoleManager.GetUserRoleListByCentersnList(sqlCon, String.Join(",", csnList))

                    Dim urightList = userRightsManager.GetUserRightsListByCentersnList(sqlCon, String.Join(",", csnList))

                    For index = 0 To uList.Count - 1

                        Dim ui = uList(index)
                        ' Roles are matched in memory. A user with several role rows gets the
                        ' first one, and a user with none keeps the role it was created with.
                        Dim urList = (From ur In ulrList Where ur.centersn = ui.CenterSN).ToList
                        If urList IsNot Nothing AndAlso urList.Count > 0 Then ui.userRole = urList(0)

                    Next

                    Return uList
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllUserinfoListInCentersnWithRights")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Direct children only (BelongsTo = csn), optionally by review status, with roles attached by
    ''' one batched query.
    ''' </summary>
    Public Function GetUserInfoListByBelongToWithRights(ByVal csn As Integer, ByVal sqlCon As IDbConnection, ByVal reviewStatus As EnumReviewStatus) As List(Of ClassUserInfo)
        Try
            Dim uList = GetListByBelongTo(sqlCon, csn, reviewStatus)


            ' Returning early keeps an empty CenterSN list out of the batched role and rights
            ' queries.
            If uList.Count = 0 Then Return uList


            Dim csnList = (From ui In uList Select ui.CenterSN).Distinct.ToList

            Dim ulrList = userRoleManager.GetUserRoleListByCentersnList(sqlCon, String.Join(",", csnList))
            Dim urightList = userRightsManager.GetUserRightsListByCentersnList(sqlCon, String.Join(",", csnList))
            For index = 0 To uList.Count - 1

                Dim ui = uList(index)

                ' A user with several role rows gets the first; one with none keeps the role
                ' GetListFromReader attached.
                Dim urList = (From ur In ulrList Where ur.centersn = ui.CenterSN).ToList
                If urList IsNot Nothing AndAlso urList.Count > 0 Then ui.userRole = urList(0)

            Next

            Return uList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserInfoListByBelongToWithRights")
        End Try
        Return Nothing
    End Function

    '获取用户列表包括权限
    Public Function GetUserInfoListByBelongToWithRights(ByVal centerSn As Integer, ByVal dbStr As String, ByVal reviewStatus As EnumReviewStatus) As List(Of ClassUserInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUserInfoListByBelongToWithRights(centerSn, sqlCon, reviewStatus)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUserInfoListByBelongToWithRights")
        End Try
        Return Nothing
    End Function

    Public Function UpdateByColumn(ByVal sqlCon As IDbConnection, ByVal colName As String, ByVal colVal As String, ByVal centersn As Integer) As Integer
        Try
            Dim updateSql As String = String.Format("UPDATE  userinfo SET {0} =@colVal  where centersn={1}", QuoteColumnName(colName), centersn)
            Using sqlCmd = sqlCon.CreateCommand
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandText = updateSql
                ModuleSql.AddIdbSQLParameter("@colVal", Trim(colVal), sqlCmd)
                Return sqlCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassUserinfoManager_ UpdateByColumn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Maps all rows through ModuleSql, then attaches each user's role with GetClassByCentersn, one
    ''' query per user on the same connection. Nothing from the mapper is passed through.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassUserInfo) Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetListFromReader
        Dim ret = ModuleSql.GetListFromDataReader(Of ClassUserInfo)(sqlConn, cmdTxt, tag)
        If ret Is Nothing Then Return Nothing
        For Each ui In ret
            ui.userRole = userRoleManager.GetClassByCentersn(sqlConn, ui.CenterSN)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Single-row version of GetListFromReader: maps one user and, when one is found, attaches its
    ''' role.
    ''' </summary>
    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassUserInfo Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetClassFromReader
        Dim ret = ModuleSql.GetClassFromDataReader(Of ClassUserInfo)(sqlConn, cmdTxt, tag)

        If ret IsNot Nothing Then
            ret.userRole = userRoleManager.GetClassByCentersn(sqlConn, ret.CenterSN)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Maps only the reader's current row and attaches no role. The stored-procedure and join loops
    ''' use this and add roles separately when they need them.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassUserInfo Implements NetLibrary.InterfaceSqlCommonNew(Of ClassUserInfo).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassUserInfo)(r, "ClassUserinfoManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Writes a new row from u. CenterSN is not among the columns, so the database supplies it.
    ''' Returns SqlExecuteNonQuery's result, or -1 after logging.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal u As ClassUserInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassUserInfo).Insert
        Try

            ' Converted to Integer so the numeric value, not the member name, goes into the SQL.
            Dim iReviewStatus As Integer = u.reviewStatus
            ' Text fields are trimmed and quote-escaped. BelongsTo, LocalLevel, rightExt and
            ' reviewStatus are written unquoted as numbers, and userType is always 0. Right01 to
            ' Right20 take AddUser through AutoTakePhoto in argument order. Booleans and dates go
            ' in through their string forms in the current culture.
            Dim insertSql As String = String.Format("INSERT INTO UserInfo
                (UserName, UserPwd, BelongsTo, Right01, Right02, Right03, Right04, Right05, Right06, Right07, Right08, 
                Right09, Right10, Right11, Right12, Right13, Right14, Right15, Right16, Right17, Right18, Right19, Right20, ContactUser, 
                Phone, Address, EnableState, CreateDate, UpdateDate, EndDate, LocalLevel, rightExt, weiXin, orgCode, userType, 
                miniProgram, reviewStatus, reviewSuggestion, reviewPerson, reviewDate,company,title)
VALUES   ('{0}','{1}',{2},'{3}','{4}','{5}',
'{6}','{7}','{8}','{9}','{10}','{11}','{12}',
'{13}','{14}','{15}','{16}','{17}',
'{18}','{19}','{20}','{21}','{22}','{23}',
'{24}','{25}','{26}','{27}','{28}','{29}',{30},{31},
'{32}','{33}',0,
'{34}',{35},'{36}','{37}','{38}','{39}','{40}')",
                                        EscapeSqlText(Trim(u.UserName)), EscapeSqlText(Trim(u.UserPwd)), u.BelongsTo, u.AddUser, u.ModifyUser, u.DeleteUser,
                                      u.AddVehicle, u.ArrVehicle, u.DelVehicle, u.SetInterval, u.AllowCut, u.AllowListen, u.ModifyId, u.ModifyIP, u.ModifyEndVehicleServerDate, u.ModifyEndServerDate,
                                      u.ModifyVehicle, u.SetOilOM, u.SetDistanceTip, u.BatchGpsLiXian, u.BatchAlert, u.ManualTakePhoto, u.AutoTakePhoto, EscapeSqlText(Trim(u.ContactUser)), EscapeSqlText(Trim(u.Phone)), EscapeSqlText(Trim(u.Address)),
                                      u.EnableState, u.CreateDate, u.UpdateDate, u.EndDate, u.LocalLevel, u.RightExt, EscapeSqlText(Trim(u.WeiXin)), EscapeSqlText(Trim(u.OrgCode)), EscapeSqlText(Trim(u.miniProgram)), iReviewStatus, EscapeSqlText(Trim(u.reviewSuggestion)), EscapeSqlText(Trim(u.reviewPerson)), u.reviewDate, EscapeSqlText(u.company), EscapeSqlText(Trim(u.title)))
            Return SqlExecuteNonQuery(sqlCon, insertSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertUserinfo")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every column of the row whose centersn equals u.CenterSN, including CreateDate,
    ''' and resets userType to 0. Uses the same formatting rules as Insert. Returns the result of
    ''' SqlExecuteNonQuery, or -1 after logging.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal u As ClassUserInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassUserInfo).Update
        Try
            Dim iReviewStatus As Integer = u.reviewStatus
            Dim upSQLString As String = String.Format("UPDATE  UserInfo
SET         UserName ='{0}', UserPwd ='{1}', BelongsTo ={2}, Right01 ='{3}', 
Right02 ='{4}', Right03 ='{5}', Right04 ='{6}', Right05 ='{7}', 
Right06 ='{8}', Right07 ='{9}',Right08 ='{10}', Right09 ='{11}', Right10 ='{12}', 
Right11 ='{13}', Right12 ='{14}', Right13 ='{15}', Right14 ='{16}', 
Right15 ='{17}', Right16 ='{18}', Right17 ='{19}', Right18 ='{20}', 
                Right19 ='{21}', Right20 ='{22}', ContactUser ='{23}', Phone ='{24}',
Address ='{25}', EnableState ='{26}', CreateDate ='{27}', UpdateDate ='{28}', EndDate ='{29}', 
                LocalLevel ={30}, rightExt ={31}, weiXin ='{32}', orgCode ='{33}', userType =0, 
miniProgram ='{34}', reviewStatus ={35}, reviewSuggestion ='{36}', 
                reviewPerson ='{37}', reviewDate ='{38}',company='{39}',title='{40}'  where centersn={41}",
                                               EscapeSqlText(Trim(u.UserName)), EscapeSqlText(Trim(u.UserPwd)), u.BelongsTo, Trim(u.AddUser), u.ModifyUser, u.DeleteUser,
                                     u.AddVehicle, u.ArrVehicle, u.DelVehicle, u.SetInterval, u.AllowCut, u.AllowListen, u.ModifyId, u.ModifyIP, u.ModifyEndVehicleServerDate, u.ModifyEndServerDate,
                                      u.ModifyVehicle, u.SetOilOM, u.SetDistanceTip, u.BatchGpsLiXian, u.BatchAlert, u.ManualTakePhoto, u.AutoTakePhoto, EscapeSqlText(Trim(u.ContactUser)), EscapeSqlText(Trim(u.Phone)), EscapeSqlText(Trim(u.Address)),
                                      u.EnableState, u.CreateDate, u.UpdateDate, u.EndDate, u.LocalLevel, u.RightExt, EscapeSqlText(Trim(u.WeiXin)), EscapeSqlText(Trim(u.OrgCode)), EscapeSqlText(Trim(u.miniProgram)), iReviewStatus, EscapeSqlText(Trim(u.reviewSuggestion)), EscapeSqlText(Trim(u.reviewPerson)), Trim(u.reviewDate), EscapeSqlText(u.company), EscapeSqlText(Trim(u.title)), u.CenterSN)

            Return SqlExecuteNonQuery(sqlCon, upSQLString)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateUserinfo1")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassUserInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassUserInfo).Delete
        Return -1
    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassUserInfo).DeleteByFlag
        Try
            ' Deletes by CenterSN only; rows in other tables that refer to this user are not
            ' touched here.
            Dim delSql As String = String.Format("delete from userinfo where centersn={0}", centersn)
            Return SqlExecuteNonQuery(sqlCon, delSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteUserInfoByCenterSn")
        End Try
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal userRole As Integer) As List(Of ClassUserInfo) Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetListByFlag
        ' Users holding the role with this roleID, through userRoleRelate; each user's role is
        ' attached afterwards by GetListFromReader.
        Dim sqlTxt As String = "SELECT UserInfo.* " & _
                 " FROM  userRole INNER JOIN  userRoleRelate ON userRole.roleID = userRoleRelate.roleID INNER JOIN " & _
                  " UserInfo ON userRoleRelate.centerSn = UserInfo.Centersn " & _
                 " WHERE     (userRole.roleID = " & userRole & ")"

        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoListByRoleID")
    End Function

    Public Function GetListByBelongTo(ByVal sqlCon As IDbConnection, ByVal BelongTo As Integer, ByVal reviewStatus As EnumReviewStatus) As List(Of ClassUserInfo)
        ' Direct children only; unlike the CTE queries, this does not recurse further down the
        ' tree.
        Dim sqlTxt As String = String.Format("SELECT  *  FROM userInfo WHERE BelongsTo ={0} ", BelongTo)
        If reviewStatus <> EnumReviewStatus.所有状态 Then
            Dim iReviewStatus As Integer = reviewStatus
            sqlTxt = String.Format("{0} and reviewStatus={1}", sqlTxt, iReviewStatus)
        End If

        Return GetListFromReader(sqlCon, sqlTxt, "classUserinfoManager_ GetUserInfoListByBelongTo")
    End Function


    Public Function GetListByCentersnList(sqlCon As IDbConnection, csnList As List(Of Integer)) As List(Of ClassUserInfo)
        ' Empty or Nothing input returns an empty list without querying, so no empty "in ()"
        ' clause is built. For {3, 7}, the SQL reads centersn in (3,7).
        If csnList Is Nothing OrElse csnList.Count = 0 Then Return New List(Of ClassUserInfo)
        Dim sqlTxt As String = String.Format("SELECT  *  FROM userInfo WHERE centersn in ({0}) ", String.Join(",", csnList))


        Return GetListFromReader(sqlCon, sqlTxt, "classUserinfoManager_ GetListByCentersnList")
    End Function

    Public Function GetListByContactUser(ByVal sqlCon As IDbConnection, ByVal ContactUser As String) As List(Of ClassUserInfo)

        ' Exact match on the trimmed contact name.
        Dim sqlTxt As String = "select * from userinfo where contactUser='" & EscapeSqlText(Trim(ContactUser)) & "'"
        Return GetListFromReader(sqlCon, sqlTxt, "ClassUserinfoManager_ GetUserinfoByContactUser")
    End Function

    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal ContactUser As String) As List(Of ClassUserInfo) Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetListByFlag
        ' The String overload of the interface's GetListByFlag delegates to the contact-name
        ' query.
        Return GetListByContactUser(sqlCon, ContactUser)
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal userName As String) As ClassUserInfo Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetClassByFlag
        ' Exact user-name match with neither the cache check nor the enable and end-date
        ' conditions that GetUserinfoByUsername applies.
        Dim sqlTxt As String = String.Format("select * from userinfo where userName='{0}'", EscapeSqlText(userName))
        Return GetClassFromReader(sqlCon, sqlTxt, "GetClassByUserName")
    End Function

    Public Function GetClassByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassUserInfo
        ' Plain lookup by CenterSN with no enable or end-date condition; the role is attached by
        ' GetClassFromReader.
        Dim sqlTxt As String = String.Format("select * from userinfo where centersn={0}", centersn)
        Return GetClassFromReader(sqlCon, sqlTxt, "GetClassByCentersn")
    End Function
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassUserInfo Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetClassByFlag
        ' The Integer overload of the interface's GetClassByFlag delegates to GetClassByCentersn.
        Return GetClassByCentersn(sqlCon, centersn)
    End Function

    Public Function GetLast(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassUserInfo Implements InterfaceSqlCommonNew(Of ClassUserInfo).GetLast
        Return Nothing
    End Function

    Public Enum EnumLoginMode
        用户名登陆
        车牌号登陆
    End Enum

End Class
