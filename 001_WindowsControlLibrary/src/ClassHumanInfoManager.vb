' Keeps an in-memory table of people keyed by card id, refreshes it from the database on a timer,
' and provides SQL reads and writes for the humanInfo table plus Excel export and import. Init
' must run first: it stores the connection string, organisation code and interval, starts the
' timer and fills the table, and each timer tick calls Init again with the stored values. Most
' database methods come in pairs: one opens a connection from a connection string and passes it to
' the overload that takes an open IDbConnection, which builds the SQL text and calls ModuleSql.
' Most failures are logged with ClassMyLog and returned as -1, Nothing or an empty string rather
' than thrown.
Imports CommonDll
Imports NetLibrary
Public Class ClassHumanInfoManager
    Implements InterfaceSqlCommon(Of ClassHumanInfo)
    ''' <summary>
    ''' Keyed by ClassHumanInfo.cardId, and GetHumanInfo and IsContainsHuman look up their rfid
    ''' argument against these keys. Hashtable.Synchronized serialises writes one call at a time,
    ''' which matters because Init also runs on the timer's thread-pool thread.
    ''' </summary>
    Private humanInfoTableHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Both Excel methods use this to load the organisation list that maps department serial
    ''' numbers to names and back.
    ''' </summary>
    Private orgStructManager As New ClassOrgStructInfoManager
    ''' <summary>
    ''' Returns Nothing when no entry has this key, because Hashtable's indexer yields Nothing for a
    ''' missing key. The table is filled only once Init has run.
    ''' </summary>
    Public Function GetHumanInfo(ByVal rfid As String) As ClassHumanInfo
        Return humanInfoTableHash.Item(rfid)
    End Function

    Public Function IsContainsHuman(ByVal rfid As String) As Boolean
        Return humanInfoTableHash.ContainsKey(rfid)
    End Function
    ''' <summary>
    ''' These three values are remembered by Init so the timer handler can repeat the same load.
    ''' _syncTime is in minutes.
    ''' </summary>
    Dim _dbStr As String = ""
    Dim _orgCode As String = ""
    Dim _syncTime As Integer = 30
    ''' <summary>
    ''' WithEvents makes the Handles clause follow whichever timer is currently assigned, so each
    ''' new timer created in Init raises syncTimer_Elapsed.
    ''' </summary>
    WithEvents syncTimer As System.Timers.Timer

    ''' <summary>
    ''' Trims the value and doubles every single quote so it can sit inside a quoted SQL literal.
    ''' For example, " ab'c " becomes "ab''c". VB's Trim of Nothing gives an empty string, so
    ''' Nothing is written as ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    Public Sub Init(ByVal dbStr As String, ByVal orgCode As String, Optional syncTime As Integer = 30)
        _dbStr = dbStr
        _orgCode = orgCode
        _syncTime = syncTime
        ' The old timer is disposed before a new one is made. Repeated calls, including those made
        ' from syncTimer_Elapsed itself, therefore leave one timer running.
        If syncTimer IsNot Nothing Then
            syncTimer.Dispose()
        End If
        syncTimer = New Timers.Timer()
        With syncTimer
            ' Converts minutes to milliseconds, so the default 30 gives 1,800,000 ms. The product
            ' is Integer arithmetic, so a syncTime above 35791 overflows, and zero or a negative
            ' value gives an interval the timer rejects with an exception.
            .Interval = 60000 * syncTime
            ' The timer starts before the load below, so a load that returns Nothing still leaves
            ' the refresh scheduled for the next tick.
            .Start()
        End With
        ' Nothing here means the query failed and was logged. The table is then left as it was.
        Dim infoList As List(Of ClassHumanInfo) = GetListByOrgCode(dbStr, orgCode)
        If infoList IsNot Nothing Then
            For Each person As ClassHumanInfo In infoList
                ' Only new card ids are added. Entries already in the table keep their earlier
                ' object, and nothing is removed when a person no longer appears in the query
                ' result.
                If Not humanInfoTableHash.ContainsKey(person.cardId) Then
                    humanInfoTableHash.Add(person.cardId, person)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread each time the interval passes. Calling Init replaces this
    ''' timer, so the next tick comes from the new instance with the same interval.
    ''' </summary>
    Private Sub syncTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        Init(_dbStr, _orgCode, _syncTime)
    End Sub
    ''' <summary>
    ''' Opens a connection, passes it to the overload below and closes it through Using. Returns the
    ''' saved file path, or "" when opening the connection or the export fails.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal reportList As List(Of ClassHumanInfo), ByVal userInfo As ClassUserInfo) As String
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, reportList, userInfo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a workbook with one worksheet named pageHeader, a header row of eleven titles and one
    ''' row per person, then saves it as dirSaveTo\fileName and returns that path. Department names
    ''' come from the sub-organisation list of userInfo.OrgCode, not from each person's own
    ''' organisation. Any exception is logged and gives "".
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal reportList As List(Of ClassHumanInfo), ByVal userInfo As ClassUserInfo) As String
        Try
            Dim sysDate As Date = Now
            Dim xlsbook As New ClosedXML.Excel.XLWorkbook
            Dim shtReportSum As ClosedXML.Excel.IXLWorksheet = xlsbook.Worksheets.Add(pageHeader)
            shtReportSum.Name = pageHeader
            Dim startRowSum As Integer = 0
            Dim startColumnSum As Integer = 1
            startRowSum = 1
            ' startRowSum advances from 1 to 11 across the eleven titles, in the same order in
            ' which the data loop below fills each person's cells.
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "序号", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "人员姓名", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "工作卡号", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "性别", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "照片目录", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "身份证件号", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "联系电话", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "地址", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "创建时间", 10, True, "")
            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "备注", 10, True, "")

            startRowSum += 1
            ExcelMergeESheet(shtReportSum, startColumnSum, startRowSum, startColumnSum, startRowSum, "部门名称", 10, True, "")

            ' Holds 11 after the last title, which is the number of columns. It bounds the header
            ' colouring and the font range set after the data.
            Dim endcolumnSum As Integer = startRowSum

            Dim colcount As Integer = 1
            ' Widths follow the same column order as the titles, from column 1 for the sequence
            ' number to column 11 for the department name.
            shtReportSum.Columns(colcount, colcount).Width = 8.38
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 20.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 20.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 15.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 20.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 30.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 30.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 50.0R  '宽度（1～255）
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 20.0R
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 50.0R  '宽度（1～255）
            colcount += 1
            shtReportSum.Columns(colcount, colcount).Width = 20.0R  '宽度（1～255）
            colcount += 1

            ' From here on startColumnSum is the worksheet row, so data starts in row 2, under the
            ' header.
            startColumnSum += 1
            Dim orgList As List(Of ClassOrgStructInfo) = orgStructManager.GetSubOrgListByOrgCode(sqlCon, userInfo.OrgCode)
            Dim fullPath As String
            If reportList IsNot Nothing Then
                Dim seq As Integer = 1
                For Each person As ClassHumanInfo In reportList
                    startRowSum = 1
                    ' ClosedXML's Cell takes the row first, so startColumnSum picks the row while
                    ' startRowSum, reset to 1 just above, walks across the eleven columns.
                    shtReportSum.Cell(startColumnSum, startRowSum).Value = seq
                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.humanName
                    startRowSum += 1
                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.workCardID
                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.sex

                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.photoDir

                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.cardId

                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.phone

                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.address

                    startRowSum += 1


                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.createDate

                    startRowSum += 1

                    shtReportSum.Cell(startColumnSum, startRowSum).Value = person.memo

                    startRowSum += 1

                    ' A deptSn not found in orgList leaves the department cell empty instead of
                    ' failing the export.
                    Dim orgInfo As ClassOrgStructInfo = ClassOrgStructInfoManager.GetOrgInfoByDptSn(orgList, person.deptSn)
                    If orgInfo Is Nothing Then
                        shtReportSum.Cell(startColumnSum, startRowSum).Value = ""
                    Else
                        shtReportSum.Cell(startColumnSum, startRowSum).Value = orgInfo.deptName
                    End If

                    startRowSum += 1
                    startRowSum += 1
                    ' Moves to the next worksheet row. seq numbers people from 1 in list order,
                    ' independent of their sn.
                    startColumnSum += 1
                    seq += 1
                Next
            End If
            ' RangeUsed covers the header plus every data row written, so the thick outline
            ' surrounds the whole table.
            shtReportSum.RangeUsed.Style.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thick
            shtReportSum.RangeUsed.Style.Border.InsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin

            ExcelSetCellBackGroundESheet(shtReportSum, 1, 1, 1, endcolumnSum, ClosedXML.Excel.XLColor.Orange)
            ' The bounds 2,1 and reportList.Count+1,endcolumnSum span the data rows, for example
            ' rows 2 to 4 for three people, across 11 columns. A Nothing reportList reaches
            ' reportList.Count here and ends in the Catch, so nothing is saved and "" is returned.
            ExcelSetCellsFont(shtReportSum, 2, 1, reportList.Count + 1, endcolumnSum, 10, "宋体", True, ClosedXML.Excel.XLAlignmentHorizontalValues.Left)
            ' The returned fullPath tells callers where the file went. A save failure lands in the
            ' Catch and yields "".
            fullPath = dirSaveTo & "\" & fileName
            xlsbook.SaveAs(fullPath)
            Return fullPath
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reads every worksheet and treats its first row as a header. Rows are collected first and
    ''' inserted afterwards. Returns "" on success, "存在错误：" followed by the failed row numbers and
    ''' the names of rows that failed to save, or the exception message when the workbook itself
    ''' cannot be read.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As IO.MemoryStream, ByVal sqlCon As IDbConnection, ByVal orgCode As String, ByVal userInfo As ClassUserInfo) As String
        Try
            Dim errInfo As New Text.StringBuilder
            Dim workbook As New ClosedXML.Excel.XLWorkbook(sr)
            Dim infoList As New List(Of ClassHumanInfo)
            ' Department names in the sheet are matched against the sub-organisations of the
            ' orgCode argument.
            Dim orgList As List(Of ClassOrgStructInfo) = orgStructManager.GetSubOrgListByOrgCode(sqlCon, orgCode)
            For Each sheet As ClosedXML.Excel.IXLWorksheet In workbook.Worksheets
                Dim sheetColumnCount As Integer = sheet.ColumnCount
                ' rowIndex counts rows in the order sheet.Rows yields them and restarts at 1 for
                ' each sheet. It is the number reported in the error text.
                Dim rowIndex As Integer = 1
                For Each row As ClosedXML.Excel.IXLRow In sheet.Rows
                    Dim colIndex As Integer = 1
                    ' The first row of every sheet is skipped as the header.
                    If rowIndex > 1 Then
                        Try

                            Dim humanInfo As New ClassHumanInfo
                            With humanInfo
                                ' A row whose first cell is empty is skipped without an error.
                                ' rowIndex is advanced here because Continue For bypasses the
                                ' increment at the bottom of the loop.
                                If row.Cell(colIndex).Value.ToString.Length = 0 Then
                                    rowIndex += 1
                                    Continue For
                                End If
                                ' The first cell must convert to an Integer, or the row fails and
                                ' is reported. The value is kept in sn, but Insert does not write
                                ' sn.
                                .sn = CInt(row.Cell(colIndex).Value)
                                colIndex += 1
                                ' Columns follow the export order, so a sheet written by
                                ' ExportToExcel can be read back: 2 name, 3 work card, 4 sex, 5
                                ' photo directory, 6 card id, 7 phone, 8 address, 9 create date,
                                ' 10 memo, 11 department name.
                                .humanName = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                .workCardID = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                ' Sex accepts either a number or an enum member name, and a number
                                ' that is a defined EnumSex value is used as is. An undefined
                                ' number such as 7, an empty cell or an unknown name all fall back
                                ' to 男.
                                Dim sex As String = Trim(row.Cell(colIndex).Value)
                                If IsNumeric(sex) Then
                                    If [Enum].IsDefined(GetType(EnumSex), CInt(sex)) Then
                                        .sex = sex
                                    Else
                                        .sex = EnumSex.男
                                    End If
                                Else
                                    ' TryParse writes into .sex when it succeeds. On failure the
                                    ' Else branch overwrites whatever it left.
                                    If [Enum].TryParse(sex, .sex) Then

                                    Else
                                        .sex = EnumSex.男
                                    End If
                                End If
                                colIndex += 1
                                .photoDir = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                .cardId = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                .phone = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                .address = Trim(row.Cell(colIndex).Value)
                                colIndex += 1

                                ' This date is read into the object, but Insert stores the current
                                ' time instead, so the sheet's create date does not reach the
                                ' database.
                                .createDate = Trim(row.Cell(colIndex).Value)
                                colIndex += 1
                                .memo = Trim(row.Cell(colIndex).Value)
                                colIndex += 1

                                Dim deptName As String = Trim(row.Cell(colIndex).Value)
                                ' An unknown or empty department name gives deptSn -1.
                                ' GetListByOrgCode and GetList join on deptSn with an inner join,
                                ' so such people are not returned by them unless orgStrucInfo has
                                ' a deptSn of -1.
                                Dim orgItem As ClassOrgStructInfo = ClassOrgStructInfoManager.GetOrgInfoByDptName(orgList, deptName)
                                If orgItem Is Nothing Then
                                    .companyName = ""
                                    .deptSn = -1
                                Else
                                    .companyName = ""
                                    .deptSn = orgItem.deptSn
                                End If
                                ' orgCode comes from the argument and centersn from the importing
                                ' user, never from the sheet.
                                .orgCode = orgCode
                                .centersn = userInfo.CenterSN
                            End With
                            infoList.Add(humanInfo)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ ImportFromExcel")
                            errInfo.AppendFormat("第{0}行", rowIndex)
                        End Try
                    End If
                    rowIndex += 1
                Next
            Next
            If infoList IsNot Nothing AndAlso infoList.Count > 0 Then
                ' Each row is inserted on its own and nothing checks for an existing cardId.
                ' A row that fails to insert is listed in the returned message by its name. Rows
                ' inserted before a failure stay in the database.
                For Each itmInfo As ClassHumanInfo In infoList
                    If Insert(sqlCon, itmInfo) = -1 Then errInfo.AppendFormat("{0},{1}", itmInfo.humanName, "保存失败")
                Next
            End If

            Dim errInfodesc As String = errInfo.ToString
            If errInfodesc.Length > 0 Then
                Return "存在错误：" & errInfodesc
            End If
            Return errInfodesc
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function


#Region " sql "
    ''' <summary>
    ''' Opens a connection, delegates to the IDbConnection overload, and gives -1 if opening fails.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes by t.sn only, which is an Integer and so is formatted unquoted. The result is
    ''' whatever ModuleSql.SqlExecuteNonQuery returns, and a Nothing t ends in the Catch with -1.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Delete
        Try
            Dim sqlStr As String = String.Format("delete from humanInfo where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes the row whose sn equals the argument, through DeleteBySn, which runs the same
    ''' statement as Delete.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).DeleteByFlag
        Try
            Dim sqlStr As String = String.Format("delete from humanInfo where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Both GetClassByFlag methods return Nothing without touching the database. Card lookups go
    ''' through GetClassByCardId.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassHumanInfo Implements InterfaceSqlCommon(Of ClassHumanInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassHumanInfo Implements InterfaceSqlCommon(Of ClassHumanInfo).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByCardId(ByVal dbStr As String, ByVal cardId As String) As ClassHumanInfo Implements InterfaceSqlCommon(Of ClassHumanInfo).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCardId(sqlCon, cardId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row whose cardId equals the trimmed, quote-escaped argument, because the
    ''' Return inside the While leaves after one Read. No matching row, or a failure, gives Nothing.
    ''' </summary>
    Public Function GetClassByCardId(ByVal sqlCon As IDbConnection, ByVal cardId As String) As ClassHumanInfo Implements InterfaceSqlCommon(Of ClassHumanInfo).GetClassByFlag
        Try
            Dim sqlStr As String = String.Format("select * from humanInfo where cardId='{0}'", SqlText(cardId))
            Using sdr As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassHumanInfoManager_ GetClassByCardId")
                While sdr.Read
                    Return GetClassFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one reader row to a ClassHumanInfo. A column that is missing or won't convert to its
    ''' field's type makes this return Nothing after logging, and the list readers then drop that
    ''' row instead of failing the whole query. sex is read as an integer and cast to EnumSex, and
    ''' the deptName column from the joined queries is not read.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassHumanInfo Implements InterfaceSqlCommon(Of ClassHumanInfo).GetClassFromReader
        Try
            Return New ClassHumanInfo With {.address = r("address"), .cardId = r("cardId"), .centersn = r("centersn"),
                                            .companyName = r("companyName"), .createDate = r("createDate"), .humanName = r("humanName"),
                                            .memo = r("memo"), .phone = r("phone"), .photoDir = r("photoDir"),
                                            .sex = CType(r("sex"), EnumSex), .sn = r("sn"), .workCardID = r("workCardID"), .deptSn = r("deptSn"),
                                            .orgCode = r("orgCode")}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function

#Region "新增接口"


    Public Function GetListByFlag(ByVal dbStr As String, ByVal deptSn As Integer) As List(Of ClassHumanInfo) Implements InterfaceSqlCommon(Of ClassHumanInfo).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDeptSn(sqlCon, deptSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByDeptSn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByDeptSn(ByVal sqlCon As IDbConnection, ByVal deptSn As Integer) As List(Of ClassHumanInfo) Implements InterfaceSqlCommon(Of ClassHumanInfo).GetListByFlag
        Try
            ' Gives an empty list when the department has no people. Nothing comes back only when
            ' the query or reader fails, so callers can tell the two apart.
            Dim sqlStr As String = String.Format("select * from humanInfo where deptSn={0}", deptSn)
            Dim infoList As List(Of ClassHumanInfo) = New List(Of ClassHumanInfo)
            Using sdr As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassHumanInfoManager_ GetListByDeptSn")
                While sdr.Read
                    Dim t As ClassHumanInfo = GetClassFromReader(sdr)
                    If t IsNot Nothing Then
                        infoList.Add(t)
                    End If
                End While
            End Using
            Return infoList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByDeptSn")
        End Try
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Opens a connection for the overload below. Init calls this form to fill the table.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassHumanInfo) Implements InterfaceSqlCommon(Of ClassHumanInfo).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassHumanInfo) Implements InterfaceSqlCommon(Of ClassHumanInfo).GetListByFlag
        Try
            ' Filters on the department's orgCode in orgStrucInfo, not on humanInfo.orgCode. The
            ' inner join drops people whose deptSn has no orgStrucInfo row.
            Dim sqlStr As String = String.Format("SELECT humanInfo.* ,orgStrucInfo.deptName  FROM  humanInfo INNER JOIN  orgStrucInfo ON humanInfo.deptSn = orgStrucInfo.deptSn where orgStrucInfo.orgCode='{0}'", SqlText(orgCode))
            Dim infoList As List(Of ClassHumanInfo) = New List(Of ClassHumanInfo)
            Using sdr As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassHumanInfoManager_ GetListByOrgCode")
                While sdr.Read
                    Dim t As ClassHumanInfo = GetClassFromReader(sdr)
                    If t IsNot Nothing Then
                        infoList.Add(t)
                    End If
                End While
            End Using
            Return infoList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCompanyName(ByVal dbStr As String, ByVal companyName As String) As List(Of ClassHumanInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCompanyName(sqlCon, companyName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByCompanyName")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCompanyName(ByVal sqlCon As IDbConnection, ByVal companyName As String) As List(Of ClassHumanInfo)
        Try
            ' Matches companyName exactly, after trimming and quote doubling.
            Dim sqlStr As String = String.Format("select * from humanInfo where companyName='{0}'", SqlText(companyName))
            Dim infoList As List(Of ClassHumanInfo) = New List(Of ClassHumanInfo)
            Using sdr As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassHumanInfoManager_ GetListByCompanyName")
                While sdr.Read
                    Dim t As ClassHumanInfo = GetClassFromReader(sdr)
                    If t IsNot Nothing Then
                        infoList.Add(t)
                    End If
                End While
            End Using
            Return infoList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetListByCompanyName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the overload below and returns Nothing if it can't be opened.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String, ByVal companyName As String, ByVal centersn As Integer, ByVal orgCode As String, ByVal humanName As String, ByVal cardId As String, ByVal workCardID As String, ByVal deptName As String) As List(Of ClassHumanInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon, companyName, centersn, orgCode, humanName, cardId, workCardID, deptName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Every filter is optional: centersn -1 and empty strings add no condition, and each non-empty
    ''' value adds an exact equality test. A Nothing string fails at .Length, and the method returns
    ''' Nothing through the Catch.
    ''' </summary>
    Public Function GetList(ByVal sqlCon As IDbConnection, ByVal companyName As String, ByVal centersn As Integer, ByVal orgCode As String, ByVal humanName As String, ByVal cardId As String, ByVal workCardID As String, ByVal deptName As String) As List(Of ClassHumanInfo)
        Try
            Dim sqlStr As String = String.Format("SELECT humanInfo.* ,orgStrucInfo.deptName  FROM  humanInfo INNER JOIN  orgStrucInfo ON humanInfo.deptSn = orgStrucInfo.deptSn ")
            Dim sqlWhere As New List(Of String)
            If centersn <> -1 Then
                sqlWhere.Add(String.Format(" humanInfo.centersn={0} ", centersn))
            End If

            If companyName.Length > 0 Then
                sqlWhere.Add(String.Format(" humanInfo.companyName='{0}' ", SqlText(companyName)))
            End If
            If orgCode.Length > 0 Then
                sqlWhere.Add(String.Format(" orgStrucInfo.orgCode='{0}' ", SqlText(orgCode)))
            End If
            If humanName.Length > 0 Then
                sqlWhere.Add(String.Format(" humanInfo.humanName='{0}' ", SqlText(humanName)))
            End If
            If workCardID.Length > 0 Then
                sqlWhere.Add(String.Format(" humanInfo.workCardID='{0}' ", SqlText(workCardID)))
            End If
            If cardId.Length > 0 Then
                sqlWhere.Add(String.Format(" humanInfo.cardId='{0}' ", SqlText(cardId)))
            End If
            If deptName.Length > 0 Then
                sqlWhere.Add(String.Format(" deptName='{0}' ", SqlText(deptName)))
            End If
            If sqlWhere.Count > 0 Then
                ' Each fragment carries its own leading and trailing spaces, so joining with "and"
                ' still separates the words. For example, centersn 3 with workCardID "A1" gives "
                ' where  humanInfo.centersn=3 and humanInfo.workCardID='A1' ". With no filters,
                ' every joined row is returned.
                sqlStr &= " where " & String.Join("and", sqlWhere)
            End If

            Dim infoList As List(Of ClassHumanInfo) = New List(Of ClassHumanInfo)
            Using sdr As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassHumanInfoManager_ GetList")
                While sdr.Read
                    Dim t As ClassHumanInfo = GetClassFromReader(sdr)
                    If t IsNot Nothing Then
                        infoList.Add(t)
                    End If
                End While
            End Using
            Return infoList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ GetList")
        End Try
        Return Nothing
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts every field except sn. createDate is always the current time, formatted as text by
    ''' String.Format, rather than t.createDate. sex goes in as its integer value, and deptSn and
    ''' centersn go in unquoted.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Insert
        Try
            With t
                Dim sex As Integer = t.sex
                Dim sqlStr As String = String.Format("INSERT INTO humanInfo  ( humanName, workCardID, sex, companyName,deptSn , photoDir, cardId, phone, address, createDate, centersn, memo,orgCode) " &
                                                     " VALUES ('{0}','{1}',{2},'{3}',{4},'{5}','{6}','{7}','{8}','{9}',{10},'{11}','{12}')",
                                                     SqlText(.humanName), SqlText(.workCardID), sex, SqlText(.companyName), .deptSn, SqlText(.photoDir),
                                                     SqlText(.cardId), SqlText(.phone), SqlText(.address), Now, .centersn, SqlText(.memo), SqlText(.orgCode))
                ' Returns whatever SqlExecuteNonQuery reports. The -1 result comes from the Catch.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose sn is t.sn, including createDate, which is set to the
    ''' current time rather than kept. Placeholder {12} is sn and {13} is orgCode, matching the
    ''' order of the arguments after memo, so the two must stay aligned if columns are added.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassHumanInfo) As Integer Implements InterfaceSqlCommon(Of ClassHumanInfo).Update

        Try
            With t
                Dim sex As Integer = t.sex
                Dim sqlStr As String = String.Format("UPDATE    humanInfo  SET humanName ='{0}', workCardID ='{1}', sex ={2}, companyName ='{3}', deptSn ={4}, photoDir ='{5}', " &
                                                     "cardId ='{6}', phone ='{7}', address ='{8}', createDate ='{9}', centersn ={10}, memo ='{11}',orgCode='{13}' where sn={12}",
                                                     SqlText(.humanName), SqlText(.workCardID), sex, SqlText(.companyName), .deptSn, SqlText(.photoDir),
                                                     SqlText(.cardId), SqlText(.phone), SqlText(.address), Now, .centersn, SqlText(.memo), .sn, SqlText(.orgCode))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHumanInfoManager_ Update")
        End Try
        Return -1
    End Function
#End Region
End Class
