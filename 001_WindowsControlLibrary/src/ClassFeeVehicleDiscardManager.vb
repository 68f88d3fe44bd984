' Keeps vehicle discard fee records in the feeVehicleDiscard table and moves them to and from
' Excel workbooks. Export queries records with GetListBy and writes them in a fixed ten-column
' layout whose last column carries each record's sn. Import reads the same layout back, resolves
' each plate to a vehicle sn, and uses GetClassBySn to choose between Update and Insert. Most
' database operations come in two overloads: one takes a connection string and opens and disposes
' its own connection, and the other takes a connection the caller has already opened. The readers
' share GetClassFromReader for mapping rows, and failures are logged and reported through return
' values instead of being thrown.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.Script.Serialization
Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleByte
Imports CommonDll.ModuleVerify
Imports ClosedXML.Excel
Imports NetLibrary.ModuleExcel
Imports NetLibrary.ModuleSql
''' <summary>
''' No method rethrows, so callers must check the returned value. Writes return -1 on failure, reads
''' return Nothing, export returns an empty string, and import returns message text.
''' </summary>
Public Class ClassFeeVehicleDiscardManager
    Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard)

    ''' <summary>
    ''' 导入Excel
    ''' </summary>
    ''' <param name="sr"></param>
    ''' <returns></returns>
    Public Function ImportFromExcel(ByVal sr As IO.MemoryStream, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As String
        ' Reads every worksheet and treats row 1 of each as a header. Columns 1 to 10 are expected
        ' in the order ExportToExcel writes its titles: plate, discard date, discard proof,
        ' recovery company, subsidy, other fee, fee receipt, handler, memo and stored sn. Rows are
        ' collected first and saved afterwards. sqlCon must already be open. The result is empty
        ' when no row was rejected or failed to save; otherwise it holds the per-row messages
        ' behind a prefix.
        Try
            Dim driverManager As New ClassDriverManager
            Dim managerVehicle As New ClassVehicleInfoManager
            Dim fback As New Text.StringBuilder
            Dim l_Workbook As New XLWorkbook(sr)
            Dim lstDiscard As New List(Of ClassFeeVehicleDiscard)
            ' Every sheet is read, so an extra sheet in the workbook is imported too, and its
            ' first row is skipped like a header.
            For Each sheet As IXLWorksheet In l_Workbook.Worksheets
                Dim columncount = sheet.ColumnCount

                ' rowcount is the 1-based row number used in messages and for skipping the header.
                ' Every path through the row loop must advance it exactly once, so the early exits
                ' below increment it themselves before Continue For.
                Dim rowcount As Integer = 1

                For Each row As IXLRow In sheet.Rows
                    ' celcount walks across the row one column at a time. Adding or reordering a
                    ' field here shifts every later column.
                    Dim celcount As Integer = 1
                    If rowcount > 1 Then
                        Try
                            Dim t As New ClassFeeVehicleDiscard
                            With t
                                'driver,vehicle,company,registeDate,areaNo,vehicleID,vehicleNo,vehicleType,
                                Dim strVno As String = Trim(row.Cell(celcount).Value)
                                ' A blank plate cell is reported and the row skipped; for example,
                                ' row 3 gives "第3行,长度不够" because strVno is empty. The note row
                                ' that export writes is not blank. If it is left in the file, it
                                ' reaches the vehicle lookup and is reported as not found instead.
                                If strVno.Length = 0 Then
                                    fback.AppendFormat("第{0}行,{1}", rowcount, strVno & "长度不够")
                                    rowcount += 1
                                    ' Continue For leaves the With and Try blocks and moves to the
                                    ' next row of sheet.Rows, bypassing the increment at the end
                                    ' of the loop.
                                    Continue For
                                End If
                                Dim vehicle As ClassVehicleInfo = managerVehicle.GetVehicleInfoByVno(strVno, sqlCon, False, False, -1)
                                If vehicle Is Nothing Then
                                    fback.AppendFormat("第{0}行,{1}", rowcount, strVno & "不存在")
                                    rowcount += 1
                                    Continue For
                                End If
                                ' Only the vehicle's sn is kept from the lookup; the plate text
                                ' itself is not stored in the record.
                                .vehicleSn = vehicle.vehiclesn
                                celcount += 1
                                ' Cell values reach the record's fields through implicit
                                ' conversion. A cell that cannot be converted throws, and the
                                ' catch below reports that row with the exception message instead
                                ' of importing it.
                                .discardDate = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .discardPhoto = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .discardCompany = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .subsidiesFee = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .otherFee = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .feePhoto = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .batchMan = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                .memo = Trim(row.Cell(celcount).Value)
                                celcount += 1
                                Dim strSnValue As String = Trim(row.Cell(celcount).Value)
                                ' The tenth column decides insert versus update later. Blank or
                                ' non-numeric text becomes -1, while a number is kept as the sn of
                                ' an existing record. For example, "12" gives sn 12, which updates
                                ' record 12 if it exists.
                                If strSnValue.Length = 0 Then
                                    .sn = -1
                                Else
                                    If IsNumeric(strSnValue) Then
                                        .sn = strSnValue
                                    Else
                                        .sn = -1
                                    End If
                                End If
                                celcount += 1
                            End With
                            ' Only rows that passed every check reach the list.
                            lstDiscard.Add(t)
                        Catch ex As Exception
                            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_  ImportFromExcel")
                            ' After this catch the row number is still advanced at the end of the
                            ' loop.
                            fback.AppendFormat("第{0}行,{1}", rowcount, ex.Message)
                        End Try
                    End If
                    rowcount += 1
                Next
            Next
            ' Rows are written only after every sheet has been read, one statement each and
            ' without a transaction, so a failure part way leaves the earlier rows written. Insert
            ' and Update log their own errors and return -1, and such a row is added to the
            ' returned messages.
            If lstDiscard IsNot Nothing AndAlso lstDiscard.Count > 0 Then
                For Each r As ClassFeeVehicleDiscard In lstDiscard
                    Dim result As Integer
                    ' Existence is checked by sn through a query that joins Vehicle, so a record
                    ' whose vehicle row is missing is not found and goes to Insert. Insert does
                    ' not use sn, so any unmatched sn, including -1, produces a new record.
                    If GetClassBySn(sqlCon, r.sn) Is Nothing Then
                        result = Insert(sqlCon, r)
                    Else
                        result = Update(sqlCon, r)
                    End If
                    If result < 0 Then
                        ' Failed saves are reported by vehicle sn rather than by sheet row,
                        ' because the row number is not kept with the record.
                        fback.AppendFormat("车辆{0},{1}", r.vehicleSn, "保存失败")
                    End If
                Next
            End If
            Dim strTmp = fback.ToString
            If strTmp.Length > 0 Then
                strTmp = "存在错误：" & strTmp
            End If
            Return strTmp
        Catch ex As Exception
            ' Failures outside the per-row handling, such as an unreadable stream, return the bare
            ' exception message. That message has no prefix and is not logged here.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' 导出excel
    ''' </summary>
    ''' <param name="dbStr"></param>
    Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal vehicleNO As String, ByVal discardCompany As String) As String
        ' Opens its own connection for the export and disposes it when the inner overload returns.
        ' Any failure is logged and an empty string is returned, so callers treat "" as failure.
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, vehicleNO, discardCompany)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_  ExportToExcel")
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' 导出excel
    ''' </summary>
    ''' <param name="sqlCon"></param>
    Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal vehicleNO As String, ByVal discardCompany As String) As String
        ' Writes a single sheet named after pageHeader: titles on row 1, one record per row from
        ' row 2, then a note row. The workbook is saved to dirSaveTo joined to fileName with a
        ' backslash, and that full path is returned. If any step fails, including a sheet name
        ' Excel rejects or a file that cannot be written, the error is logged and "" is returned.
        Try
            Dim Now As DateTime = DateTime.Now
            Dim l_Workbook As New XLWorkbook()
            Dim l_sheet As IXLWorksheet
            Dim col As Integer = 0
            Dim row As Integer = 1
            l_sheet = l_Workbook.Worksheets.Add(pageHeader)
            l_sheet.Name = pageHeader
            col = 1
            row = 1
            ' Each title occupies a one-cell range. The ten titles must stay in the column order
            ' ImportFromExcel reads, because re-importing an exported file depends on it.
            ExcelMergeESheet(l_sheet, row, col, row, col, "车牌号", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "报废日期", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "报废证明", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "回收企业", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "补贴", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "其它费用", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "费用单据", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "经办人", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "备注", 10, True, "")
            col += 1
            ExcelMergeESheet(l_sheet, row, col, row, col, "存储序号", 10, True, "")
            col += 1
            ' col is reset so the same ten columns each get a fixed width of 20.
            col = 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1
            l_sheet.Columns(col, col).Width = 20
            col += 1

            row += 1
            ' Filtering follows GetListBy: centersn -1 means every center, and the date range
            ' applies only when beginDate is before endDate.
            Dim items = GetListBy(sqlCon, centersn, beginDate, endDate, vehicleNO, discardCompany)
            If items IsNot Nothing Then
                For Each t In items
                    col = 1
                    ' Column 1 holds the plate rather than the vehicle sn, because import looks
                    ' the vehicle up by plate.
                    l_sheet.Cell(row, col).Value = Trim(t.vehicleNo)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.discardDate)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.discardPhoto)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.discardCompany)
                    col += 1
                    l_sheet.Cell(row, col).Value = "'" & Trim(t.subsidiesFee)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.otherFee)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.feePhoto)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.batchMan)
                    col += 1
                    l_sheet.Cell(row, col).Value = Trim(t.memo)
                    col += 1
                    ' This column carries the record's sn back to ImportFromExcel, which uses a
                    ' numeric value here to find the record to update.
                    l_sheet.Cell(row, col).Value = "'" & Trim(t.sn)
                    col += 1
                    row += 1
                Next
            End If

            ' The note lands on the row after the last record, or on row 2 when there are none. It
            ' asks users to keep existing sn values, to leave sn blank for new rows, and to delete
            ' this row before importing.
            l_sheet.Cell(row, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
            ' RangeUsed spans the titles, the data and the note row, so the borders enclose all
            ' three.
            l_sheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            l_sheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(l_sheet, 1, 1, 1, 2, XLColor.Periwinkle)
            Dim strSaveTo As String = dirSaveTo & "\" & fileName

            l_Workbook.SaveAs(strSaveTo)
            Return strSaveTo
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 由IDataReader生成Class
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    Function GetClassFromReader(ByVal r As IDataReader) As ClassFeeVehicleDiscard Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetClassFromReader
        ' Maps the twelve feeVehicleDiscard columns by name; vehicleNo is not set here, so callers
        ' that join Vehicle fill it in afterwards. If any column is missing or fails to convert,
        ' the method logs and returns Nothing. The list readers then skip that row, and the
        ' single-record readers return the Nothing.
        Try
            Dim t As New ClassFeeVehicleDiscard With {.discardPhoto = r("discardPhoto"), .batchMan = r("batchMan"), .createDate = r("createDate"), .createMan = r("createMan"), .otherFee = r("otherFee"), .subsidiesFee = r("subsidiesFee"), .memo = r("memo"), .discardCompany = r("discardCompany"), .feePhoto = r("feePhoto"), .sn = r("sn"), .vehicleSn = r("vehicleSn"), .discardDate = r("discardDate")}
            Return t
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Insert
        ' Writes one record and returns the affected-row count, or -1 after logging on failure. sn
        ' is not among the inserted columns, and createDate is stamped with the current time
        ' rather than taken from t.
        Try
            With t
                Dim strSql As String = "INSERT INTO feeVehicleDiscard
                (vehicleSn, discardDate, discardPhoto, discardCompany, subsidiesFee, 
feePhoto, otherFee, memo, batchMan, createMan, 
createDate)
VALUES   (@vehicleSn,@discardDate,@discardPhoto,@discardCompany,@subsidiesFee,
@feePhoto,@otherFee,@memo,@batchMan,@createMan,@createDate)"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = strSql
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@discardDate", .discardDate)
                    ' Text fields are trimmed before storing. Trim turns Nothing into an empty
                    ' string, so these columns receive "" rather than NULL.
                    AddParameter(cmd, "@discardPhoto", Trim(.discardPhoto))
                    AddParameter(cmd, "@discardCompany", Trim(.discardCompany))
                    AddParameter(cmd, "@subsidiesFee", .subsidiesFee)
                    AddParameter(cmd, "@feePhoto", Trim(.feePhoto))
                    AddParameter(cmd, "@otherFee", Trim(.otherFee))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    AddParameter(cmd, "@createDate", DateTime.Now)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Insert")
        End Try
        Return -1
    End Function
    Function Insert(ByVal dbStr As String, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Insert
        ' Opens and disposes its own connection around the connection-taking overload, so -1
        ' covers both connection failures and insert failures.
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Insert")
        End Try
        Return -1
    End Function
    Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Update
        ' Overwrites every column of the record matched by sn and returns the number of rows
        ' changed, so 0 means no record had that sn. createDate is reset to now, which makes an
        ' updated record the newest one for GetLastByVehicleSn.
        Try
            With t
                Dim strSql As String = "UPDATE  feeVehicleDiscard
SET         vehicleSn =@vehicleSn, discardDate =@discardDate, discardPhoto =@discardPhoto, discardCompany =@discardCompany, subsidiesFee =@subsidiesFee, 
feePhoto =@feePhoto, otherFee =@otherFee, memo =@memo, batchMan =@batchMan, createMan =@createMan, 
                createDate =@createDate where sn=@sn"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = strSql
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@discardDate", .discardDate)
                    AddParameter(cmd, "@discardPhoto", Trim(.discardPhoto))
                    AddParameter(cmd, "@discardCompany", Trim(.discardCompany))
                    AddParameter(cmd, "@subsidiesFee", .subsidiesFee)
                    AddParameter(cmd, "@feePhoto", Trim(.feePhoto))
                    AddParameter(cmd, "@otherFee", Trim(.otherFee))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    AddParameter(cmd, "@createDate", DateTime.Now)
                    AddParameter(cmd, "@sn", .sn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Update")
        End Try
        Return -1
    End Function
    Private Shared Sub AddParameter(ByVal cmd As IDbCommand, ByVal name As String, ByVal value As Object)
        ' Parameters are created through the command, so they match whatever provider built the
        ' connection. Nothing becomes DBNull.Value, which sets the column to NULL; boxed value
        ' types are never Nothing and pass through unchanged.
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub
    Function Update(ByVal dbStr As String, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Update")
        End Try
        Return -1
    End Function
    Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Delete
        ' Removes the single record whose sn equals t.sn; no other field of t is used. Returns
        ' SqlExecuteNonQuery's result, or -1 after logging.
        Try
            Dim strSql As String = String.Format("delete from feeVehicleDiscard where sn ={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Update")
        End Try
        Return -1
    End Function
    Function Delete(ByVal dbStr As String, ByVal t As ClassFeeVehicleDiscard) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).Delete
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ Delete")
        End Try
        Return -1
    End Function

    Function DeleteByFlag(ByVal dbStr As String, ByVal vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).DeleteByFlag
        ' Deletes every discard record of the given vehicle through DeleteByVehicleSn, on a
        ' connection opened for this call.
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    Function DeleteByVehicleSn(ByVal sqlCon As IDbConnection, ByVal vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).DeleteByFlag
        ' Unlike Delete, this removes all of the vehicle's records, not just one.
        Try
            Dim strSql As String = String.Format("delete from feeVehicleDiscard where vehicleSn ={0}", vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    Function GetListByVehicleSn(ByVal dbStr As String, ByVal driverID As Integer) As List(Of ClassFeeVehicleDiscard)
        ' The second argument is passed through as the vehicle sn despite its name.
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleSn(sqlCon, driverID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    Function GetListByVehicleSn(ByVal sqlCon As IDbConnection, ByVal vehicleSn As Integer) As List(Of ClassFeeVehicleDiscard)
        ' Returns every record of one vehicle with vehicleNo filled in. The inner join to
        ' _Grouping drops records whose vehicle has no grouping row and repeats a record once for
        ' each grouping row its vehicle has. Returns an empty list when nothing matches and
        ' Nothing on failure.
        Try

            Dim strSql As String = String.Format("SELECT   feeVehicleDiscard.*, Vehicle.* ,_Grouping.* 
FROM      feeVehicleDiscard INNER JOIN 
                Vehicle ON feeVehicleDiscard.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeVehicleDiscard.vehicleSn = {0})", vehicleSn)
            Dim lstDriverCertify As New List(Of ClassFeeVehicleDiscard)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassFeeVehicleDiscardManager_ GetListByVehicleSn")
                While r.Read
                    Dim t As ClassFeeVehicleDiscard = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        ' GetClassFromReader does not read vehicleNo, so it is copied here from
                        ' the joined Vehicle columns.
                        t.vehicleNo = r("vehicleNo")
                        lstDriverCertify.Add(t)
                    End If
                End While
            End Using
            Return lstDriverCertify
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function

    Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassFeeVehicleDiscard) Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetListByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassFeeVehicleDiscard) Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetListByFlag
        ' Selects records whose vehicle is grouped under the given center. A record appears once
        ' for each grouping row of its vehicle with that CenterSN, so duplicates are possible.
        Try

            Dim strSql As String = String.Format("SELECT   feeVehicleDiscard.*, Vehicle.* ,_Grouping.* 
FROM      feeVehicleDiscard INNER JOIN 
                Vehicle ON feeVehicleDiscard.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim lstDriverCertify As New List(Of ClassFeeVehicleDiscard)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassFeeVehicleDiscardManager_ GetListByCentersn")
                While r.Read
                    Dim t As ClassFeeVehicleDiscard = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.vehicleNo = r("vehicleNo")
                        lstDriverCertify.Add(t)
                    End If
                End While
            End Using
            Return lstDriverCertify
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Function GetListBy(ByVal dbStr As String, centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal vehicleNO As String, ByVal discardCompany As String) As List(Of ClassFeeVehicleDiscard)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, vehicleNO, discardCompany)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListBy")
        End Try
        Return Nothing
    End Function


    Function GetListBy(ByVal sqlCon As IDbConnection, centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal vehicleNO As String, ByVal discardCompany As String) As List(Of ClassFeeVehicleDiscard)
        ' Builds the WHERE clause from optional filters joined with " and "; with no filter, every
        ' record that passes the joins is returned. For example, centersn 5, vehicleNO "A1" and
        ' equal dates give " _Grouping.CenterSN=5  and  Vehicle.vehicleNO like '%A1%' ".
        Try

            Dim strSql As String = String.Format("SELECT   feeVehicleDiscard.*, Vehicle.* 
FROM      feeVehicleDiscard INNER JOIN 
                Vehicle ON feeVehicleDiscard.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")
            Dim lstCmd As New List(Of String)

            ' Equal or reversed dates disable the date filter rather than returning nothing. The
            ' dates are written using the current culture's default format, and between includes
            ' both ends.
            If beginDate < endDate Then
                lstCmd.Add(String.Format(" feeVehicleDiscard.discardDate between '{0}' and '{1}' ", beginDate, endDate))
            End If
            ' Trim returns an empty string for Nothing, so absent text filters are skipped by the
            ' length checks below.
            vehicleNO = Trim(vehicleNO)
            discardCompany = Trim(discardCompany)
            If centersn <> -1 Then
                lstCmd.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            End If
            If (vehicleNO.Length > 0) Then
                ' Single quotes are doubled so the value stays inside the string literal. The
                ' surrounding % signs match the text anywhere in the plate.
                lstCmd.Add(String.Format(" Vehicle.vehicleNO like '%{0}%' ", vehicleNO.Replace("'", "''")))
            End If
            If (discardCompany.Length > 0) Then
                lstCmd.Add(String.Format(" feeVehicleDiscard.discardCompany like '%{0}%' ", discardCompany.Replace("'", "''")))
            End If
            Dim sqlWhere = String.Join(" and ", lstCmd)
            If sqlWhere.Length > 0 Then
                strSql = String.Format("{0} where {1}", strSql, sqlWhere)
            End If
            Dim lstDriverCertify As New List(Of ClassFeeVehicleDiscard)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassFeeVehicleDiscardManager_ GetListBy")
                While r.Read
                    Dim t As ClassFeeVehicleDiscard = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.vehicleNo = r("vehicleNo")
                        lstDriverCertify.Add(t)
                    End If
                End While
            End Using
            Return lstDriverCertify
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    Function GetListByProviderNotUse(ByVal dbStr As String, ByVal provider As String) As List(Of ClassFeeVehicleDiscard) Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetListByFlag
        Return Nothing
    End Function
    Function GetListByProviderNotUse(ByVal sqlCon As IDbConnection, ByVal provider As String) As List(Of ClassFeeVehicleDiscard) Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetListByFlag
        Return Nothing
    End Function

    Function GetClassByFlag(ByVal dbStr As String, ByVal provider As String) As ClassFeeVehicleDiscard Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetClassByFlag
        Return Nothing
    End Function
    Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassFeeVehicleDiscard Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetClassByFlag
        Return Nothing
    End Function

    Function GetLastByVehicleSn(ByVal dbStr As String, vehiclesn As Integer) As ClassFeeVehicleDiscard Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    Function GetLastByVehicleSn(ByVal sqlCon As IDbConnection, vehiclesn As Integer) As ClassFeeVehicleDiscard Implements InterfaceSqlCommon(Of ClassFeeVehicleDiscard).GetClassByFlag
        ' Returns the vehicle's record with the latest createDate, or Nothing when it has none or
        ' on failure. Insert and Update both stamp createDate, so this is the most recently saved
        ' record, not the one with the latest discard date.
        Try

            Dim strSql As String = String.Format("SELECT   TOP (1) feeVehicleDiscard.*, Vehicle.* 
FROM      feeVehicleDiscard INNER JOIN 
                Vehicle ON feeVehicleDiscard.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeVehicleDiscard.vehiclesn = {0}) ORDER BY feeVehicleDiscard.createDate DESC", vehiclesn)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassFeeVehicleDiscardManager_ GetLastByVehicleSn")
                ' The loop body returns on the first row, so at most one row is read. A row that
                ' fails mapping yields Nothing.
                While (r.Read)
                    Dim t As ClassFeeVehicleDiscard = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.vehicleNo = r("vehicleNo")
                    End If
                    Return t
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function

    Function GetClassBySn(ByVal dbStr As String, sn As Integer) As ClassFeeVehicleDiscard
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Function GetClassBySn(ByVal sqlCon As IDbConnection, sn As Integer) As ClassFeeVehicleDiscard
        ' Looks up one record by sn for ImportFromExcel's insert-or-update choice. Only Vehicle is
        ' joined, not _Grouping, so a record is found whenever its vehicle row exists, whatever
        ' its center.
        Try

            Dim strSql As String = String.Format("SELECT  feeVehicleDiscard.*, Vehicle.* 
FROM      feeVehicleDiscard INNER JOIN 
                Vehicle ON feeVehicleDiscard.vehicleSn = Vehicle.VehicleSN   
WHERE   (feeVehicleDiscard.sn = {0}) ", sn)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassFeeVehicleDiscardManager_ GetClassBySn")
                While (r.Read)
                    Dim t As ClassFeeVehicleDiscard = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.vehicleNo = r("vehicleNo")
                    End If
                    Return t
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeVehicleDiscardManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
End Class
