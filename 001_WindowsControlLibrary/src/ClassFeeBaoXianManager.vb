' Moves vehicle insurance fee records between a SQL database and Excel workbooks, and provides the
' record-level database operations for them. Most database methods come in pairs. The overload
' taking a connection string opens a connection, calls the overload taking an open IDbConnection,
' and turns any exception into a logged fallback value such as -1, Nothing or an empty string.
' Import parses sheets into ClassFeeBaoXian objects and saves them through Update and then Insert.
' Export queries with GetListBy and writes the same fifteen-column layout that import reads back,
' including the sn column that links a sheet row to its stored record. Every reader-based query
' maps rows through GetClassFromReader and then fills vehicleNo from the joined Vehicle table.
Imports System.Text
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog
Imports ClosedXML.Excel
Imports System.IO
Imports NetLibrary
''' <summary>
''' Several InterfaceSqlCommon members are bound to methods with other names: DeleteByFlag is bound
''' to DeleteByVehicleSn and GetListByFlag to GetListByCentersn, so callers going through the
''' interface get those behaviours.
''' </summary>
Public Class ClassFeeBaoXianManager
    Implements InterfaceSqlCommon(Of ClassFeeBaoXian)

    ''' <summary>
    ''' Reads fee rows from an xlsx stream, resolves each vehicle number to its vehiclesn, and then
    ''' saves the parsed rows. It returns an empty string on full success, an error list prefixed
    ''' with 存在错误：, or the bare exception message when an error escapes the per-row handlers.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As MemoryStream, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As String
        Try
            ' A single ClassVehicleInfoManager serves every vehicle lookup in this import.
            Dim vimanager = New ClassVehicleInfoManager

            Dim sberror As New StringBuilder
            ' Opening the workbook here means a stream that is not a valid xlsx throws before any
            ' row is read. The outer handler then returns only ex.Message.
            Dim workbook = New XLWorkbook(sr)
            Dim lst As New List(Of ClassFeeBaoXian)


            Dim ret As String

            ' Every worksheet is read with the same column layout. rowindex restarts at 1 for each
            ' sheet, so a row number in the error text is a position within its own sheet, and the
            ' sheet is not named.
            For Each sheet As IXLWorksheet In workbook.Worksheets
                Dim cn = sheet.ColumnCount


                Dim rowindex As Integer = 1

                For Each row As IXLRow In sheet.Rows
                    ' cellindex restarts at column 1 for each row and advances one column per
                    ' field.
                    Dim cellindex As Integer = 1

                    ' Row 1 of each sheet is the header that ExportToExcel writes, so it is
                    ' skipped.
                    If rowindex > 1 Then

                        Try
                            Dim cls As New ClassFeeBaoXian
                            With cls
                                ' Columns are read in export order: 1 is the vehicle number, 2 the
                                ' insurance date, 3 the company, 4 to 12 the nine fee amounts, 13
                                ' the photo, 14 the contract number and 15 the sn.
                                .vehicleNo = Trim(row.Cell(cellindex).Value)
                                ' A blank vehicle number skips the row without any error. rowindex
                                ' is bumped by hand because Continue For jumps past the increment
                                ' at the bottom of the row loop; the unknown-vehicle case below
                                ' does the same.
                                If .vehicleNo.Length = 0 Then
                                    rowindex += 1
                                    Continue For
                                End If

                                ' A row whose vehicle number finds no vehicle is reported as 第N行
                                ' followed by the number and 不存在, and it is not saved. If the
                                ' export's closing note row is left in the sheet, its text reaches
                                ' this check as a vehicle number.
                                Dim cm = vimanager.GetVehicleInfoByVno(.vehicleNo, sqlCon, False, False, -1)
                                If cm Is Nothing Then
                                    sberror.AppendFormat("第{0}行,{1}", rowindex, .vehicleNo & "不存在")
                                    rowindex += 1
                                    Continue For
                                End If

                                ' vehiclesn comes from the lookup, not from the sheet, so the
                                ' saved record is tied to whichever vehicle currently carries that
                                ' number.
                                cls.vehiclesn = cm.vehiclesn

                                cellindex += 1
                                ' CDate and CDec throw on text they cannot convert under the
                                ' current culture. The row's Catch then logs the exception,
                                ' reports the row number with its message, and drops the row.
                                .bxDate = CDate(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .bxCompany = Trim(row.Cell(cellindex).Value)
                                cellindex += 1
                                .jqxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .sybxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .dszxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .csxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .dqxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .zrxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .hwzrxFee = CDec(Trim(row.Cell(cellindex).Value))

                                cellindex += 1
                                .bjmpxFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .otherFee = CDec(Trim(row.Cell(cellindex).Value))
                                cellindex += 1
                                .bxPhoto = Trim(row.Cell(cellindex).Value)
                                cellindex += 1
                                .bxno = Trim(row.Cell(cellindex).Value)

                                cellindex += 1
                                ' The sn cell decides between Update and Insert later on. For
                                ' example, "12" gives sn 12 and targets stored record 12, while an
                                ' empty cell or text such as "abc" gives -1.
                                Dim cellSn As String = Trim(row.Cell(cellindex).Value)
                                If cellSn.Length = 0 Then
                                    .sn = -1
                                ElseIf IsNumeric(cellSn) Then
                                    .sn = CInt(cellSn)
                                Else
                                    .sn = -1
                                End If
                                cellindex += 1

                            End With
                            ' Only rows that passed every conversion and the vehicle lookup reach
                            ' the list.
                            lst.Add(cls)

                        Catch ex As Exception
                            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_  ImportFromExcel")
                            sberror.AppendFormat("第{0}行,{1}", rowindex, ex.Message)

                        End Try

                    End If
                    rowindex += 1
                Next row

            Next sheet

            ' Saving starts only after every sheet has been parsed, so a bad row never stops valid
            ' rows from being saved. A row whose Insert or Update fails is reported in the returned
            ' text by its vehicle number.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                For Each fee In lst
                    ' Update is tried first; only when it changes no record is the row inserted. A
                    ' row read with sn -1 is inserted unless a stored record has sn -1.
                    Dim affected As Integer = Update(sqlCon, fee)
                    ' Update returns -1 when it logs an exception. Because -1 is not 0, such a row
                    ' skips Insert and is reported as failed.
                    If affected = 0 Then
                        affected = Insert(sqlCon, fee)
                    End If
                    ' At this stage failures are listed by vehicle number, because the row
                    ' position is not kept in the parsed objects.
                    If affected <= 0 Then
                        sberror.AppendFormat("{0},{1}", fee.vehicleNo, "保存失败")
                    End If
                Next
            End If

            ' An empty string means every non-blank row was parsed and saved. Otherwise the text
            ' lists each failed row as a row number or vehicle number plus its reason, with the
            ' entries run together without separators.
            ret = sberror.ToString
            If ret.Length > 0 Then
                ret = "存在错误：" & ret
            End If

            Return ret
        Catch ex As Exception
            ' This return carries no 存在错误： prefix, so a caller should treat any non-empty return
            ' as a failure.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection from the connection string and delegates to the overload below. It
    ''' returns the saved file path, or an empty string when either overload fails.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String,
    centersn As Integer, bxBeginDate As Date, bxEndDate As Date, bxCompany As String, vehicleNo As String, bxNo As String) As String

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, bxBeginDate, bxEndDate, bxCompany, vehicleNo, bxNo)
            End Using

        Catch ex As Exception
            ' The failure is logged, and the method falls through to return an empty string.
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Writes a header row, then one row per record from GetListBy with the same filters, then a
    ''' closing note row, and saves the result to dirSaveTo\fileName. The column order matches what
    ''' ImportFromExcel reads, so an edited export can be imported back.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String,
                               centersn As Integer, bxBeginDate As Date, bxEndDate As Date,
                               bxCompany As String, vehicleNo As String, bxNo As String) As String
        Try
            Dim dtn As Date = Now

            Dim workbook = New XLWorkbook()
            ' pageHeader names the worksheet. A name that ClosedXML rejects as a sheet name makes
            ' it throw, and the method then returns an empty string.
            Dim sheet As IXLWorksheet = workbook.Worksheets.Add(pageHeader)
            sheet.Name = pageHeader

            Dim columnindex As Integer = 0
            Dim rowindex As Integer = 1
            columnindex = 1
            ' Each header title is written through ExcelMergeESheet with the same start and end
            ' cell, so the fifteen titles fill columns 1 to 15 of row 1.
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "车牌号", 10, True, "")

            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "保险日期", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "保险公司", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "交强险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "商业保险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "第三者责任险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "车损险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "全车盗抢险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "自燃损失险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "货物责任险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "不计免赔险费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "其它费用", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "保险照片", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "保险合同号码", 10, True, "")
            columnindex = columnindex + 1
            ExcelMergeESheet(sheet, rowindex, columnindex, rowindex, columnindex, "存储序号", 10, True, "")
            columnindex = columnindex + 1
            ' All fifteen data columns are given width 20.
            Dim colindex As Integer = 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1
            sheet.Columns(colindex, colindex).Width = 20
            colindex = colindex + 1

            ' Data rows start at row 2, directly under the header.
            rowindex = rowindex + 1

            ' If the query fails and returns Nothing, the sheet holds only the header and the note
            ' row.
            Dim lst = GetListBy(sqlCon, centersn, bxBeginDate, bxEndDate, bxCompany, vehicleNo, bxNo)
            If lst IsNot Nothing Then
                For Each cls In lst
                    columnindex = 1
                    sheet.Cell(rowindex, columnindex).Value = Trim(cls.vehicleNo)
                    columnindex = columnindex + 1
                    ' Trim converts the Date and Decimal fields to text with the current culture,
                    ' so dates and amounts are written as strings. The date must parse back with
                    ' CDate under the culture in use at import time.
                    sheet.Cell(rowindex, columnindex).Value = Trim(cls.bxDate)
                    columnindex = columnindex + 1
                    ' Most cells here get a leading apostrophe, the Excel marker for a value kept
                    ' as text. The vehicle number, date, compulsory-insurance fee and photo
                    ' columns do not get one.
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.bxCompany)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = Trim(cls.jqxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.sybxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.dszxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.csxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.dqxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.zrxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.hwzrxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.bjmpxFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.otherFee)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = Trim(cls.bxPhoto)
                    columnindex = columnindex + 1
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.bxno)
                    columnindex = columnindex + 1
                    ' sn is written out so that a later import of this sheet updates the same
                    ' record instead of inserting a new one.
                    sheet.Cell(rowindex, columnindex).Value = "'" & Trim(cls.sn)
                    columnindex = columnindex + 1

                    rowindex = rowindex + 1
                Next
            End If

            ' The note row goes directly after the last record. It tells users to keep sn
            ' unchanged when editing, to leave it blank when adding, and to delete this row before
            ' importing.
            sheet.Cell(rowindex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

            ' RangeUsed is taken after the note is written, so the borders frame the note row as
            ' well as the data.
            sheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin

            ExcelSetCellBackGroundESheet(sheet, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The path is built with a literal backslash separator. The same string is returned so
            ' the caller can locate the file.
            Dim savepath As String = dirSaveTo & "\" & fileName

            workbook.SaveAs(savepath)

            Return savepath
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Maps one reader row to a ClassFeeBaoXian by column name and leaves vehicleNo for the caller
    ''' to fill from the join. A NULL in a column whose field is a String, Date or numeric type
    ''' makes the conversion throw; this is logged and Nothing is returned, and the list queries
    ''' then skip that row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeBaoXian Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetClassFromReader
        Try
            Dim cls As New ClassFeeBaoXian
            With cls
                .bjmpxFee = r("bjmpxFee")
                .bxCompany = r("bxCompany")
                .bxDate = r("bxDate")
                .bxPhoto = r("bxPhoto")
                .csxFee = r("csxFee")
                .dqxFee = r("dqxFee")
                .dszxFee = r("dszxFee")
                .hwzrxFee = r("hwzrxFee")
                .jqxFee = r("jqxFee")
                .memo = r("memo")
                .otherFee = r("otherFee")
                .sn = r("sn")
                .sybxFee = r("sybxFee")
                .bxno = r("bxno")
                .createMan = r("createMan")
                .createDate = r("createDate")
                .vehiclesn = r("vehiclesn")
                .zrxFee = r("zrxFee")
            End With
            Return cls
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetClassFromReader")
            ' Exit Function returns the default value Nothing, the same result as the final
            ' Return.
            Exit Function
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds an INSERT from t with String.Format. Text fields are trimmed and have single quotes
    ''' doubled, dates and numbers are formatted with the current culture, createDate is set to Now,
    ''' and sn is not written. It returns SqlExecuteNonQuery's result, or -1 after a logged
    ''' exception.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Insert
        Try
            With t

                Dim sbsql As String
                sbsql = String.Format("INSERT INTO feeBaoXian
                (vehiclesn, bxDate, bxCompany, jqxFee, sybxFee, 
 dszxFee, csxFee, dqxFee, zrxFee, hwzrxFee, 
 bjmpxFee, otherFee, bxPhoto, memo,bxno, createDate, createMan)
VALUES   ({0},'{1}','{2}',{3},{4},
{5},{6},{7},{8},{9},
{10},{11},'{12}','{13}','{14}','{15}',{16})", t.vehiclesn, t.bxDate, Trim(t.bxCompany).Replace("'", "''"), t.jqxFee, t.sybxFee,
 t.dszxFee, t.csxFee, t.dqxFee, t.zrxFee, t.hwzrxFee,
 t.bjmpxFee, t.otherFee, Trim(t.bxPhoto).Replace("'", "''"), Trim(t.memo).Replace("'", "''"), Trim(t.bxno).Replace("'", "''"), Now, t.createMan)

                Return SqlExecuteNonQuery(sqlCon, sbsql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' This overload opens its own connection for a single insert and returns -1 if opening or
    ''' inserting throws.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every editable column of the record whose sn equals t.sn; createDate and createMan
    ''' keep their stored values. Placeholder 14 is sn and placeholder 15 is bxno, so their argument
    ''' order differs from their order in the SQL text.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Update
        Try
            With t

                Dim sbsql As String
                sbsql = String.Format("UPDATE  feeBaoXian 
 SET  vehiclesn ={0}, bxDate ='{1}', bxCompany ='{2}', jqxFee ={3}, sybxFee ={4}, dszxFee ={5}, csxFee ={6}, dqxFee ={7}, zrxFee ={8}, hwzrxFee ={9}, 
                 bjmpxFee ={10}, otherFee ={11}, bxPhoto ='{12}', memo ='{13}',bxno='{15}' where sn={14}", t.vehiclesn, t.bxDate, Trim(t.bxCompany).Replace("'", "''"), t.jqxFee, t.sybxFee, t.dszxFee, t.csxFee, t.dqxFee, t.zrxFee, t.hwzrxFee,
 t.bjmpxFee, t.otherFee, Trim(t.bxPhoto).Replace("'", "''"), Trim(t.memo).Replace("'", "''"), t.sn, Trim(t.bxno).Replace("'", "''"))

                ' The import treats a result of 0 here as no stored record having this sn.
                Return SqlExecuteNonQuery(sqlCon, sbsql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Deletes the single record whose sn equals t.sn; only t.sn is read from the object.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Delete
        Try

            Dim sbsql As String = String.Format("delete from feeBaoXian where sn ={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sbsql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal dbStr As String, t As ClassFeeBaoXian) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Through DeleteByFlag, this overload removes every fee record of one vehicle.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes all fee records whose vehiclesn matches, however many there are, and returns
    ''' SqlExecuteNonQuery's result or -1 after a logged exception.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeBaoXian).DeleteByFlag
        Try
            Dim sbsql As String = String.Format("delete from feeBaoXian where vehiclesn ={0}", vehiclesn)
            Return SqlExecuteNonQuery(sqlCon, sbsql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    Public Function GetListByVehiclesn(ByVal dbStr As String, vehiclesn As Integer) As List(Of ClassFeeBaoXian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehiclesn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListByVehiclesn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The inner join with _Grouping returns only records whose vehicle has a _Grouping row. A
    ''' vehicle with several such rows yields each of its records once per row.
    ''' </summary>
    Public Function GetListByVehiclesn(sqlCon As IDbConnection, vehiclesn As Integer) As List(Of ClassFeeBaoXian)
        Try

            Dim sbsql As String = String.Format("SELECT   feeBaoXian.*,vehicle.VehicleNO 
FROM      feeBaoXian INNER JOIN
                Vehicle ON feeBaoXian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeBaoXian.vehiclesn = {0})", vehiclesn)

            Dim lst As New List(Of ClassFeeBaoXian)
            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetListByVehiclesn")
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        ' GetClassFromReader does not set vehicleNo, so it is filled from the
                        ' joined Vehicle column.
                        cls.vehicleNo = dr("vehicleNo")
                        lst.Add(cls)
                    End If

                End While
            End Using

            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListByVehiclesn")
            Exit Function
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The GetListByFlag connection-string form returns the records of one center through
    ''' GetListByCentersn.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, centersn As Integer) As List(Of ClassFeeBaoXian) Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the fee records of every vehicle grouped under centersn, using the same join rules
    ''' as GetListByVehiclesn.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeBaoXian) Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetListByFlag

        Try

            Dim sbsql As String = String.Format("SELECT   feeBaoXian.*,vehicle.VehicleNO 
FROM      feeBaoXian INNER JOIN
                Vehicle ON feeBaoXian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)

            Dim lst As New List(Of ClassFeeBaoXian)
            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetListByCentersn")
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        cls.vehicleNo = dr("vehicleNo")
                        lst.Add(cls)
                    End If

                End While
            End Using

            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListByCentersn")
            Exit Function
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(ByVal dbStr As String, centersn As Integer, bxBeginDate As Date, bxEndDate As Date, bxCompany As String, vehicleNo As String, bxNo As String) As List(Of ClassFeeBaoXian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, bxBeginDate, bxEndDate, bxCompany, vehicleNo, bxNo)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the WHERE clause from whichever filters are set and joins them with "and". With no
    ''' filters set it returns every record whose vehicle has a Vehicle row and a _Grouping row.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, bxBeginDate As Date, bxEndDate As Date, bxCompany As String, vehicleNo As String, bxNo As String) As List(Of ClassFeeBaoXian)

        Try

            Dim sbsql As String = String.Format("SELECT   feeBaoXian.*,vehicle.vehicleno 
FROM      feeBaoXian INNER JOIN
                Vehicle ON feeBaoXian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")

            Dim lstwhere As New List(Of String)
            ' The date range applies only when the begin date is strictly earlier than the end
            ' date, and "between" includes both ends. Passing equal dates turns the date filter
            ' off.
            If bxBeginDate < bxEndDate Then
                lstwhere.Add(String.Format(" feeBaoXian.bxDate between '{0}' and '{1}' ", bxBeginDate, bxEndDate))
            End If

            ' Trim turns Nothing into an empty string, so a filter passed as Nothing behaves the
            ' same as a blank one.
            bxCompany = Trim(bxCompany)
            vehicleNo = Trim(vehicleNo)

            bxNo = Trim(bxNo)

            ' A centersn of -1 means all centers.
            If centersn <> -1 Then
                lstwhere.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            End If
            If bxCompany.Length > 0 Then
                lstwhere.Add(String.Format(" feeBaoXian.bxCompany like '%{0}%' ", bxCompany.Replace("'", "''")))
            End If
            If vehicleNo.Length > 0 Then
                lstwhere.Add(String.Format(" vehicle.VehicleNO like '%{0}%' ", vehicleNo.Replace("'", "''")))
            End If

            If bxNo.Length > 0 Then
                lstwhere.Add(String.Format(" feeBaoXian.bxNo like '%{0}%' ", bxNo.Replace("'", "''")))
            End If

            ' For example, centersn 3 and bxCompany "abc" with the other filters empty give a
            ' WHERE clause on CenterSN 3 and bxCompany like '%abc%', joined by "and".
            Dim strwhere = String.Join(" and ", lstwhere)
            If strwhere.Length > 0 Then
                sbsql = String.Format("{0} where {1}", sbsql, strwhere)
            End If

            Dim lst As New List(Of ClassFeeBaoXian)
            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetListBy")
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        cls.vehicleNo = dr("vehicleNo")
                        lst.Add(cls)
                    End If

                End While
            End Using

            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetListBy")
            Exit Function
        End Try
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(ByVal dbStr As String, provider As String) As List(Of ClassFeeBaoXian) Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeBaoXian) Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, provider As String) As ClassFeeBaoXian Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassFeeBaoXian Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the most recently created record for the vehicle, or Nothing when it has none or the
    ''' query fails.
    ''' </summary>
    Public Function GetLastByVehicleSn(ByVal dbStr As String, vehicleSn As Integer) As ClassFeeBaoXian Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function

    Public Function GetLastByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As ClassFeeBaoXian Implements InterfaceSqlCommon(Of ClassFeeBaoXian).GetClassByFlag
        Try

            ' This query joins only Vehicle, so unlike the list queries it does not require a
            ' _Grouping row.
            Dim sbsql As String = String.Format("SELECT top 1   feeBaoXian.*,Vehicle.VehicleNO 
FROM      feeBaoXian INNER JOIN
                Vehicle ON feeBaoXian.vehiclesn = Vehicle.VehicleSN
 WHERE   feeBaoXian.vehiclesn = {0} order by feeBaoXian.createDate desc ", vehicleSn)

            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetLastByVehicleSn")
                ' Returns on the first row read. With no rows the loop never runs, and Nothing is
                ' returned at the end.
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        cls.vehicleNo = dr("vehicleNo")
                    End If
                    Return cls

                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassBySn(ByVal dbStr As String, sn As Integer) As ClassFeeBaoXian
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fetches one record by sn, with vehicleNo taken from the Vehicle join. It returns Nothing
    ''' when no row matches or the mapping fails.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeBaoXian
        Try

            Dim sbsql As String = String.Format("SELECT feeBaoXian.*,Vehicle.VehicleNO 
FROM      feeBaoXian INNER JOIN
                Vehicle ON feeBaoXian.vehiclesn = Vehicle.VehicleSN
 WHERE   (feeBaoXian.sn = {0} )", sn)

            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetClassBySn")
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        cls.vehicleNo = dr("vehicleNo")
                    End If
                    Return cls

                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' For one center, lists each vehicle's latest insurance record whose one-year term ends within
    ''' lastMonth months from now or has already ended.
    ''' </summary>
    Public Function GetEndServiceList(ByVal dbStr As String, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeBaoXian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceList(sqlCon, centersn, lastMonth)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function

    Public Function GetEndServiceList(sqlCon As IDbConnection, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeBaoXian)
        Try

            ' The correlated subquery keeps, for each vehicle, the records whose bxDate equals
            ' that vehicle's latest bxDate across the whole table. Two records sharing that date
            ' are both returned.
            Dim sbsql As String = String.Format("SELECT   A.*, Vehicle.VehicleNO 
 FROM      feeBaoXian AS A INNER JOIN
                _Grouping ON A.vehiclesn = _Grouping.VehicleSN INNER JOIN
                Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN
 WHERE   (A.bxDate =
                    (SELECT   MAX(bxDate) 
                     FROM      feeBaoXian AS B
                     WHERE   (A.vehiclesn = vehiclesn)) and _Grouping.CenterSN={0})", centersn)

            Dim lst As New List(Of ClassFeeBaoXian)
            Using dr As IDataReader = SqlGetReader(sqlCon, sbsql, "ClassFeeBaoXianManager_ GetEndServiceList")
                While dr.Read

                    Dim cls = GetClassFromReader(dr)
                    If cls IsNot Nothing Then
                        cls.vehicleNo = dr("vehicleNo")

                        ' Each record is taken to cover one year from bxDate and is kept when its
                        ' expiry minus lastMonth months is not after Now. With bxDate 11 months
                        ' ago and lastMonth 2, expiry is 1 month ahead and minus 2 months is 1
                        ' month ago, so the record is kept. With bxDate 6 months ago, the shifted
                        ' date is still 4 months ahead, so the record is dropped.
                        Dim dt = DateAdd(DateInterval.Year, 1, cls.bxDate)
                        If DateAdd(DateInterval.Month, -lastMonth, dt) <= Now Then
                            lst.Add(cls)
                        End If
                    End If
                End While
            End Using

            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeBaoXianManager_ GetEndServiceList")
            Exit Function
        End Try
        Return Nothing
    End Function

End Class
