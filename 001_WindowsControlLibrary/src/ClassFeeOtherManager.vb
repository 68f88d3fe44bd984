' Moves feeOther fee records between the database and Excel workbooks, using ClosedXML for the
' workbook side. Most data methods come in pairs: the one taking a connection string opens and
' disposes its own connection, then hands off to the overload taking an open IDbConnection, which
' does the work. Rows from a reader become ClassFeeOther objects through GetClassFromReader, and
' the caller then sets vehicleNo from the joined Vehicle columns. ExportToExcel writes a
' ten-column sheet filled from GetListBy, and ImportFromExcel reads that same column order back,
' using the last column (sn) to choose between Update and Insert. Public methods catch their own
' exceptions and report failure as -1, Nothing, an empty string or message text.
Imports CommonDll
Imports NetLibrary
Imports ClosedXML
Imports ClosedXML.Excel
Public Class ClassFeeOtherManager
    Implements InterfaceSqlCommon(Of ClassFeeOther)

    ''' <summary>
    ''' Reads every worksheet in sr by fixed column position (1 vehicle number, 2 fee date, 3 place,
    ''' 4 content, 5 fee, 6 photo, 7 current task, 8 handler, 9 memo, 10 sn), which is the same
    ''' order ExportToExcel writes. Each sheet's first enumerated row is skipped as the header. All
    ''' rows are parsed before any is saved. Returns an empty string when nothing went wrong;
    ''' otherwise it returns the joined messages under an error heading.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim vehicleInfoManager As New ClassVehicleInfoManager
            Dim strAppend As New Text.StringBuilder
            Dim classFeeInfoCollect As New List(Of ClassFeeOther)
            Using b As New ClosedXML.Excel.XLWorkbook(sr)
                For Each ws As ClosedXML.Excel.IXLWorksheet In b.Worksheets
                    Dim columncount As Integer = ws.ColumnCount()
                    ' count is the row's position within the current sheet and is the row number
                    ' quoted in messages. It restarts at 1 for each sheet, and every path through
                    ' a row raises it by exactly one.
                    Dim count As Integer = 1
                    For Each r As ClosedXML.Excel.IXLRow In ws.Rows
                        ' index walks the columns from 1 to 10 and is raised after each read, so
                        ' the order of the assignments below fixes the column layout.
                        Dim index As Integer = 1
                        If count > 1 Then
                            ' Any exception while filling this item (for example, a cell value
                            ' that cannot convert to the property's type) goes to the Catch below.
                            ' There the row number and message are recorded, and the item is never
                            ' added.
                            Try
                                Dim feeItem As New ClassFeeOther

                                With feeItem
                                    Dim vehicleNo As String = Trim(r.Cell(index).Value)
                                    ' An empty or whitespace-only plate skips the row. For
                                    ' example, a blank first cell on sheet row 3 yields a message
                                    ' quoting 3.
                                    If vehicleNo.Length = 0 Then
                                        strAppend.AppendFormat("第{0}行,{1}", count, vehicleNo & "长度不够")
                                        ' The count is raised here because Continue For jumps past
                                        ' the increment at the bottom of the loop. Without this
                                        ' line, later messages would quote the wrong row numbers.
                                        count += 1
                                        Continue For
                                    End If
                                    ' A plate that matches no vehicle skips the row with a "does
                                    ' not exist" style message rather than saving a record with no
                                    ' vehicle.
                                    Dim vehicleInfo = vehicleInfoManager.GetVehicleInfoByVno(vehicleNo, sqlCon, False, False, -1)
                                    If vehicleInfo Is Nothing Then
                                        strAppend.AppendFormat("第{0}行,{1}", count, vehicleNo & "不存在")
                                        count += 1
                                        Continue For
                                    End If

                                    ' The sheet carries the plate text, but the record stores the
                                    ' vehicle's sn, which is taken from the lookup.
                                    .vehicleSn = vehicleInfo.vehiclesn
                                    index += 1

                                    .feeDate = Trim(r.Cell(index).Value)
                                    index += 1

                                    .feeAddr = Trim(r.Cell(index).Value)
                                    index += 1

                                    .feeContent = Trim(r.Cell(index).Value)
                                    index += 1

                                    .fee = Trim(r.Cell(index).Value)
                                    index += 1

                                    .feePhoto = Trim(r.Cell(index).Value)
                                    index += 1

                                    .currentTask = Trim(r.Cell(index).Value)
                                    index += 1

                                    .batchMan = Trim(r.Cell(index).Value)
                                    index += 1

                                    .memo = Trim(r.Cell(index).Value)
                                    index += 1

                                    ' The sn cell chooses update or insert later. An empty or
                                    ' non-numeric sn becomes -1: "12" gives 12, while "" or "abc"
                                    ' gives -1.
                                    Dim sn As String = Trim(r.Cell(index).Value)
                                    If sn.Length = 0 Then
                                        .sn = -1
                                    ElseIf IsNumeric(sn) Then
                                        .sn = sn
                                    Else
                                        .sn = -1
                                    End If
                                    index += 1
                                End With
                                classFeeInfoCollect.Add(feeItem)
                            Catch ex As Exception
                                WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_  ImportFromExcel")
                                strAppend.AppendFormat("第{0}行,{1}", count, ex.Message)
                            End Try
                        End If
                        ' This single increment covers the header row, rows added normally, and
                        ' rows that failed inside the Try.
                        count += 1
                    Next
                Next
            End Using
            ' Rows are written only after every sheet has been parsed. A failed Insert or Update
            ' adds a message to the returned text.
            If classFeeInfoCollect IsNot Nothing Then
                If classFeeInfoCollect.Count > 0 Then
                    For Each l In classFeeInfoCollect
                        ' A record found under this sn is overwritten by Update. When nothing is
                        ' found, Insert adds a new record, and the insert does not write sn at
                        ' all.
                        If GetClassBySn(sqlCon, l.sn) Is Nothing Then
                            ' Save-failure messages identify the row by its fee date, not by its
                            ' sheet row number.
                            If Insert(sqlCon, l) < 0 Then strAppend.AppendFormat("费用日期{0},{1}", l.feeDate, "保存失败")
                        Else
                            ' Only a negative result is reported. An Update that matches no row
                            ' returns 0 and passes silently.
                            If Update(sqlCon, l) < 0 Then strAppend.AppendFormat("费用日期{0},{1}", l.feeDate, "保存失败")
                        End If

                    Next
                End If
            End If
            Dim s As String = strAppend.ToString
            ' The heading is added only when at least one message was collected, so callers can
            ' test for an empty result to detect success.
            If s.Length > 0 Then s = "存在错误：" & s
            Return s
        Catch ex As Exception
            ' Exceptions outside the per-row handler, such as a stream that is not a readable
            ' workbook, return the bare message without the heading and without logging. In that
            ' case nothing has been saved, because saving only starts after parsing finishes.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the overload below. It returns the saved file's
    ''' path, or an empty string if anything fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date,
                                  feeAddr As String,
                                  vehicleNO As String,
                                  feeContent As String,
                                  currentTask As String
                                  ) As String
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, feeAddr, vehicleNO, feeContent, currentTask)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_  ExportToExcel")

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds one sheet named pageHeader. Row 1 holds the ten column headers, the data rows start
    ''' at row 2, and a final note row follows them. The sheet is saved under dirSaveTo, and the
    ''' full path is returned, or an empty string on failure.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date,
                                  feeAddr As String,
                                  vehicleNO As String,
                                  feeContent As String,
                                  currentTask As String
                                  ) As String
        Try
            Dim dateCreated As Date = Now
            Using workbook As New XLWorkbook

                Dim worksheet As IXLWorksheet = workbook.Worksheets.Add(pageHeader)

                worksheet.Name = pageHeader
                Dim colindex As Integer = 0
                Dim rowIndex As Integer = 1
                colindex = 1
                ' Each header is set through ExcelMergeESheet with identical start and end cells,
                ' so every "merge" covers a single cell.
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "车牌号", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "费用日期", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "产生地", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "费用内容", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "费用", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "单据", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "当前任务", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "经办人", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "备注", 10, True, "")
                colindex = colindex + 1
                ExcelMergeESheet(worksheet, rowIndex, colindex, rowIndex, colindex, "存储序号", 10, True, "")
                colindex = colindex + 1
                ' colindex is reset to 1 so the next block can set columns 1 to 10 to width 20,
                ' one column at a time.
                colindex = 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                worksheet.Columns(colindex, colindex).Width = 20
                colindex = colindex + 1
                rowIndex = rowIndex + 1
                ' The filters follow GetListBy's rules. The date range applies only when beginDate
                ' is earlier than endDate, a centersn of -1 means all centers, and blank text
                ' filters are ignored.
                Dim list = GetListBy(sqlCon, centersn, beginDate, endDate, vehicleNO, feeAddr, feeContent, currentTask)
                If list IsNot Nothing Then
                    For Each l In list
                        colindex = 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.vehicleNo)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.feeDate)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.feeAddr)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.feeContent)
                        colindex += 1
                        ' The fee and sn values are written with a leading apostrophe, unlike the
                        ' other columns.
                        worksheet.Cell(rowIndex, colindex).Value = "'" & Trim(l.fee)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.feePhoto)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.currentTask)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.batchMan)
                        colindex += 1
                        worksheet.Cell(rowIndex, colindex).Value = Trim(l.memo)
                        colindex += 1
                        ' The sn written here is what ImportFromExcel reads from column 10 to
                        ' match an edited row back to its existing record.
                        worksheet.Cell(rowIndex, colindex).Value = "'" & Trim(l.sn)
                        colindex += 1
                        rowIndex += 1
                    Next
                End If

                ' The note goes in column 1 of the row after the data. It tells users to keep the
                ' sn when editing, to leave it blank when adding, and to delete this row before
                ' importing. If the row is left in, the import reads the note as a vehicle number
                ' and reports that row.
                worksheet.Cell(rowIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
                ' RangeUsed covers the header, the data and the note row, so the borders surround
                ' all three.
                worksheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
                worksheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
                ExcelSetCellBackGroundESheet(worksheet, 1, 1, 1, 2, XLColor.Periwinkle)
                ' The path is joined with a single backslash: dirSaveTo "C:\out" and fileName
                ' "fees.xlsx" give "C:\out\fees.xlsx".
                Dim filename1 = dirSaveTo & "\" & fileName
                workbook.SaveAs(filename1)
                Return filename1
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Copies the feeOther columns by name. It does not set vehicleNo; each caller fills it from
    ''' the joined Vehicle columns. If a column is missing or a value cannot be assigned to its
    ''' property, the error is logged and Nothing is returned, and the list methods then drop that
    ''' row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeOther Implements InterfaceSqlCommon(Of ClassFeeOther).GetClassFromReader
        Try
            Dim t As New ClassFeeOther
            With t
                .feeAddr = r("feeAddr")
                .batchMan = r("batchMan")
                .createDate = r("createDate")
                .createMan = r("createMan")
                .currentTask = r("currentTask")
                .fee = r("fee")
                .memo = r("memo")
                .feeContent = r("feeContent")
                .feePhoto = r("feePhoto")
                .sn = r("sn")
                .vehicleSn = r("vehicleSn")

                .feeDate = r("feeDate")

            End With
            Return t
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetClassFromReader")
            Return Nothing
        End Try
    End Function

#Region "insert update"


    ''' <summary>
    ''' Maps Nothing to DBNull.Value so an absent value is stored as NULL. Values passed through
    ''' Trim never become NULL, because Trim(Nothing) returns an empty string. Only untrimmed values
    ''' such as createMan or feeDate can reach the database as NULL.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Returns the ExecuteNonQuery row count, or -1 on any exception. sn is not in the column list,
    ''' and createDate takes the current time instead of t.createDate.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Insert
        Try
            With t
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = "INSERT INTO feeOther
                (vehicleSn, feeDate, feeAddr, feeContent, fee, 
feePhoto, currentTask, memo, batchMan, createMan, 
createDate)
VALUES   (@vehicleSn,@feeDate,@feeAddr,@feeContent,@fee,
@feePhoto,@currentTask,@memo,@batchMan,@createMan,@createDate)"
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@feeDate", .feeDate)
                    AddParameter(cmd, "@feeAddr", Trim(.feeAddr))
                    AddParameter(cmd, "@feeContent", Trim(.feeContent))
                    AddParameter(cmd, "@fee", .fee)
                    AddParameter(cmd, "@feePhoto", Trim(.feePhoto))
                    AddParameter(cmd, "@currentTask", Trim(.currentTask))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    AddParameter(cmd, "@createDate", Now)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Insert")
        End Try
        Return -1
    End Function


    Public Function Insert(dbStr As String, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Insert
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn. It returns the affected row count
    ''' (0 when no row has that sn), or -1 on an exception.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Update
        Try
            With t
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = "UPDATE  feeOther
SET         vehicleSn =@vehicleSn, feeDate =@feeDate, feeAddr =@feeAddr, feeContent =@feeContent, fee =@fee, 
feePhoto =@feePhoto, currentTask =@currentTask, memo =@memo, batchMan =@batchMan, createMan =@createMan, 
                createDate =@createDate where sn=@sn"
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@feeDate", .feeDate)
                    AddParameter(cmd, "@feeAddr", Trim(.feeAddr))
                    AddParameter(cmd, "@feeContent", Trim(.feeContent))
                    AddParameter(cmd, "@fee", .fee)
                    AddParameter(cmd, "@feePhoto", Trim(.feePhoto))
                    AddParameter(cmd, "@currentTask", Trim(.currentTask))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    ' Update also stamps createDate with the current time. Because
                    ' GetLastByVehicleSn orders by createDate, the most recently updated record of
                    ' a vehicle counts as its last one.
                    AddParameter(cmd, "@createDate", Now)
                    AddParameter(cmd, "@sn", .sn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the single record whose sn is t.sn. The result is whatever SqlExecuteNonQuery
    ''' returns, or -1 if building or running the command throws.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Delete
        Try
            Dim s As String = String.Format("delete from feeOther where sn ={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, s)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassFeeOther) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).Delete
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes every fee record of the given vehicle by delegating to DeleteByVehicleSn on a
    ''' freshly opened connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeOther).DeleteByFlag
        Try
            Dim s As String = String.Format("delete from feeOther where vehicleSn ={0}", vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

#End Region


#Region "getlist"

    Public Function GetListByVehicleSn(dbStr As String, vehicleSn As Integer, startDate As Date, endDate As Date) As List(Of ClassFeeOther)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleSn(sqlCon, vehicleSn, startDate, endDate)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists a vehicle's fees whose feeDate falls between startDate and endDate, with both ends
    ''' included by BETWEEN. The inner join to _Grouping drops vehicles with no grouping row, and a
    ''' fee appears once for each matching grouping row.
    ''' </summary>
    Public Function GetListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer, startDate As Date, endDate As Date) As List(Of ClassFeeOther)
        Try
            ' Both dates are formatted in the current culture's default date form, unlike
            ' GetListBy, which uses the invariant ':s' form.
            Dim s As String = String.Format(
"SELECT   feeOther.*, Vehicle.* ,_Grouping.* 
FROM      feeOther INNER JOIN
                Vehicle ON feeOther.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
WHERE   (feeOther.vehicleSn = {0}) and (feeOther.feeDate between '{1}' and '{2}')", vehicleSn, startDate, endDate)
            Dim list As New List(Of ClassFeeOther)
            Using dr As IDataReader = SqlGetReader(sqlCon, s, "ClassFeeOtherManager_ GetListByVehicleSn")
                While dr.Read
                    Dim t = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        ' The vehicle's plate is not part of GetClassFromReader, so each list
                        ' reader sets it here from the joined Vehicle columns.
                        t.vehicleNo = dr("vehicleNo")
                        list.Add(t)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeOther) Implements InterfaceSqlCommon(Of ClassFeeOther).GetListByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists every fee whose vehicle belongs to the given center through _Grouping.CenterSN, with
    ''' no date filter.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeOther) Implements InterfaceSqlCommon(Of ClassFeeOther).GetListByFlag
        Try
            Dim s As String = String.Format(
"SELECT   feeOther.*, Vehicle.* ,_Grouping.* 
FROM      feeOther INNER JOIN 
                Vehicle ON feeOther.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim list As New List(Of ClassFeeOther)
            Using dr As IDataReader = SqlGetReader(sqlCon, s, "ClassFeeOtherManager_ GetListByCentersn")
                While dr.Read
                    Dim t = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        t.vehicleNo = dr("vehicleNo")
                        list.Add(t)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(dbStr As String, centersn As Integer, beginDate As Date, endDate As Date,
vehicleNO As String,
feeAddr As String,
feeContent As String,
currentTask As String) As List(Of ClassFeeOther)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, vehicleNO, feeAddr, feeContent, currentTask)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the WHERE clause from optional filters joined with " and ". With no filter active,
    ''' the query returns every fee that has a vehicle and a grouping row. Returns Nothing on any
    ''' exception.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, beginDate As Date, endDate As Date,
vehicleNO As String,
feeAddr As String,
feeContent As String,
currentTask As String) As List(Of ClassFeeOther)
        Try
            Dim s As String = String.Format(
"SELECT   feeOther.*, Vehicle.* 
FROM      feeOther INNER JOIN 
                Vehicle ON feeOther.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")
            Dim list1 As New List(Of String)

            ' The date range is used only when beginDate is strictly earlier than endDate, so
            ' equal or reversed dates mean no date filter. The ':s' format with InvariantCulture
            ' writes each date as yyyy-MM-ddTHH:mm:ss.
            If beginDate < endDate Then list1.Add(String.Format(Globalization.CultureInfo.InvariantCulture, " feeOther.feeDate between '{0:s}' and '{1:s}' ", beginDate, endDate))

            ' Trimming comes first so the Length checks below treat whitespace-only input as
            ' empty. Because Trim(Nothing) returns an empty string, a Nothing filter is simply
            ' skipped instead of throwing.
            feeAddr = Trim(feeAddr)
            vehicleNO = Trim(vehicleNO)
            currentTask = Trim(currentTask)
            feeContent = Trim(feeContent)


            ' A centersn of -1 means no center filter.
            If centersn <> -1 Then list1.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            ' Text filters are substring matches with single quotes doubled. For example, a'b
            ' becomes feeOther.feeAddr like '%a''b%'.
            If feeAddr.Length > 0 Then list1.Add(String.Format(" feeOther.feeAddr like '%{0}%' ", feeAddr.Replace("'", "''")))
            If vehicleNO.Length > 0 Then list1.Add(String.Format(" Vehicle.vehicleNO like '%{0}%' ", vehicleNO.Replace("'", "''")))
            If feeContent.Length > 0 Then list1.Add(String.Format(" feeOther.feeContent like '%{0}%' ", feeContent.Replace("'", "''")))
            If currentTask.Length > 0 Then list1.Add(String.Format(" feeOther.currentTask like '%{0}%' ", currentTask.Replace("'", "''")))

            ' Two active filters produce " cond1  and  cond2 ". With none active, where is empty
            ' and no WHERE keyword is added.
            Dim where As String = String.Join(" and ", list1)
            If where.Length > 0 Then s = String.Format("{0} where {1}", s, where)
            Dim list As New List(Of ClassFeeOther)
            Using dr As IDataReader = SqlGetReader(sqlCon, s, "ClassFeeOtherManager_ GetListBy")
                While dr.Read
                    Dim t = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        t.vehicleNo = dr("vehicleNo")
                        list.Add(t)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(ByVal dbStr As String, ByVal provider As String) As System.Collections.Generic.List(Of ClassFeeOther) Implements InterfaceSqlCommon(Of ClassFeeOther).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal provider As String) As System.Collections.Generic.List(Of ClassFeeOther) Implements InterfaceSqlCommon(Of ClassFeeOther).GetListByFlag
        Return Nothing
    End Function

#End Region

    Public Function GetClassByFlag(dbStr As String, provider As String) As ClassFeeOther Implements InterfaceSqlCommon(Of ClassFeeOther).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As ClassFeeOther Implements InterfaceSqlCommon(Of ClassFeeOther).GetClassByFlag
        Return Nothing
    End Function

#Region "Get Single"
    Public Function GetLastByVehicleSn(dbStr As String, vehiclesn As Integer) As ClassFeeOther Implements InterfaceSqlCommon(Of ClassFeeOther).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the vehicle's record with the latest createDate, or Nothing when the vehicle has no
    ''' fees or no _Grouping row, or when the query fails.
    ''' </summary>
    Public Function GetLastByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As ClassFeeOther Implements InterfaceSqlCommon(Of ClassFeeOther).GetClassByFlag
        Try
            Dim s As String = String.Format(
"SELECT   TOP (1) feeOther.*, Vehicle.* 
FROM      feeOther INNER JOIN 
                Vehicle ON feeOther.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeOther.vehiclesn = {0}) ORDER BY feeOther.createDate DESC", vehiclesn)
            Using dr As IDataReader = SqlGetReader(sqlCon, s, "ClassFeeOtherManager_ GetLastByVehicleSn")
                While dr.Read
                    Dim t = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        t.vehicleNo = dr("vehicleNo")
                    End If
                    ' The method returns on the first row read. Returning from inside the Using
                    ' disposes the reader. Nothing is returned if that row could not be mapped.
                    Return t
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function


    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeOther
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Fetches one record by sn, which ImportFromExcel uses to choose between update and insert. It
    ''' joins only Vehicle, so a record is found here even when its vehicle has no _Grouping row.
    ''' Returns Nothing when no row matches or the query fails.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeOther
        Try
            Dim s As String = String.Format(
"SELECT  feeOther.*, Vehicle.* 
FROM      feeOther INNER JOIN 
                Vehicle ON feeOther.vehicleSn = Vehicle.VehicleSN   
WHERE   (feeOther.sn = {0}) ", sn)
            Using dr As IDataReader = SqlGetReader(sqlCon, s, "ClassFeeOtherManager_ GetClassBySn")
                While dr.Read
                    Dim t = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        t.vehicleNo = dr("vehicleNo")
                    End If
                    Return t
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeOtherManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

#End Region

End Class
