' Moves driver violation and accident records between a feeViolation table and Excel workbooks,
' and provides the InterfaceSqlCommon read, insert, update and delete operations for those
' records. ExportToExcel writes its columns in the order ImportFromExcel reads them back. The last
' column is a storage number, which the import uses to decide through GetClassBySn whether a row
' updates a stored record or is inserted. Overloads that take a connection string open a
' connection and delegate to the overload that takes an open IDbConnection; after logging a
' failure they return -1, Nothing or an empty string. Reads join feeViolation to Driver, Vehicle
' and _Grouping, fill each object through GetClassFromReader, and then copy the driver and vehicle
' display fields from the same row.
Imports System.Data.SqlClient
Imports System.IO
Imports ClosedXML.Excel
Imports NetLibrary
Imports CommonDll

Partial Public Class ClassFeeViolationManager
    Implements InterfaceSqlCommon(Of ClassFeeViolation)
    ''' <summary>
    ''' Insurance lookup shared by ImportFromExcel and Insert. Both call GetLastByVehicleSn on it to
    ''' derive bxNo for accident records, so it must be set before either runs.
    ''' </summary>
    Dim baoXianManager As ClassFeeBaoXianManager

    ''' <summary>
    ''' The only setup the instance needs is the insurance manager used for accident records.
    ''' </summary>
    Sub New()
        baoXianManager = New ClassFeeBaoXianManager()
    End Sub



    ''' <summary>
    ''' Reads every worksheet of the workbook in sr and skips the first row of each sheet as its
    ''' header. Each remaining row becomes a ClassFeeViolation of the given act type, and all parsed
    ''' rows are saved at the end. Cells are read by position in the same layout ExportToExcel
    ''' writes. Returns an empty string when every row parsed and saved. Otherwise it returns
    ''' "存在错误：" followed by the per-row messages run together. If the workbook cannot be opened,
    ''' only the exception message is returned.
    ''' </summary>
    Public Overloads Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer, violationActType As EnumViolationActType) As String
        Try
            Dim strConn As String
            Dim driverManager As ClassDriverManager
            Dim vehicleManager As ClassVehicleInfoManager
            ' Collects one message per rejected or unsaved row, appended without separators. For
            ' example, a row 3 with an empty driver name adds "第3行,长度不够" directly after the
            ' previous message, because the empty name contributes nothing before "长度不够".
            Dim errstr As New System.Text.StringBuilder

            Dim driverName, driverZhengShu, vehicleNo, violationDate, violationPoint,
                violationType, violationAddr, currentTask, bxNo, groupName, bumenName, daiBanName As String

            driverManager = New ClassDriverManager()
            vehicleManager = New ClassVehicleInfoManager()


            Using xls As XLWorkbook = New XLWorkbook(sr)

                Dim ColsTotal As Integer = 0 '总列数

                ' Despite its name, this list holds the rows that parsed successfully. Nothing is
                ' written to the database until every sheet has been read, so a bad row never
                ' stops the other parsed rows from being saved.
                Dim ImportErrors As List(Of ClassFeeViolation) = New List(Of ClassFeeViolation)
                Dim importError As ClassFeeViolation
                For Each sheet As IXLWorksheet In xls.Worksheets
                    ColsTotal = sheet.ColumnCount
                    ' The counter is 1-based and restarts on each sheet, so the first enumerated
                    ' row of every sheet is skipped as a header. Row numbers in messages count
                    ' rows as they are enumerated.
                    Dim rowIndex As Integer = 1
                    For Each Row As IXLRow In sheet.Rows
                        Dim colIndex As Integer = 1

                        If rowIndex > 1 Then
                            Try
                                importError = New ClassFeeViolation


                                With importError
                                    ' Column 1 holds the driver name. An empty name rejects the
                                    ' row before any database lookup is made.
                                    .driverName = Trim(Row.Cell(colIndex).Value)
                                    If .driverName.Length = 0 Then
                                        errstr.AppendFormat("第{0}行,{1}", rowIndex, .driverName + "长度不够")
                                        ' Continue For moves to the next row and skips the shared
                                        ' increment at the end of the loop body, so each early
                                        ' rejection advances rowIndex itself. Without this, the
                                        ' next row would be reported under the same number.
                                        rowIndex += 1
                                        Continue For
                                    End If

                                    colIndex += 1
                                    ' Column 2 holds the licence number, which is the key used to
                                    ' find the driver. The column-1 name is never checked against
                                    ' the stored driver and is not written by Insert or Update; it
                                    ' only appears in messages and on the in-memory record.
                                    driverZhengShu = Trim(Row.Cell(colIndex).Value)
                                    If driverZhengShu.Length = 0 Then
                                        errstr.AppendFormat("第{0}行,{1}", rowIndex, driverZhengShu + "长度不够")
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    ' The stored foreign key is the ID of the driver found by
                                    ' licence number. An unknown licence rejects the row with the
                                    ' column-1 name followed by "不存在".
                                    Dim driver As ClassDriver = driverManager.GetDriverByDriverZhengShu(driverZhengShu, sqlCon)
                                    If driver Is Nothing Then
                                        errstr.AppendFormat("第{0}行,{1}", rowIndex, .driverName + "不存在")
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    .driverID = driver.DriverID
                                    colIndex += 1
                                    vehicleNo = Trim(Row.Cell(colIndex).Value)
                                    If vehicleNo.Length = 0 Then
                                        errstr.AppendFormat("第{0}行,{1}", rowIndex, vehicleNo + "长度不够")
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    ' The vehicle number in column 3 must match an existing
                                    ' vehicle. Its vehiclesn becomes the stored key and is also
                                    ' the key for the accident insurance lookup below.
                                    Dim vehicle As ClassVehicleInfo = vehicleManager.GetVehicleInfoByVno(vehicleNo, sqlCon, False, False, -1)
                                    If vehicle Is Nothing Then
                                        errstr.AppendFormat("第{0}行,{1}", rowIndex, vehicleNo + "不存在")
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    .vehicleSn = vehicle.vehiclesn
                                    colIndex += 1
                                    ' From column 4 onward, values are assigned without emptiness
                                    ' checks. A date that CDate cannot convert throws; the
                                    ' row-level Catch then logs it, adds "第n行,<message>", and the
                                    ' row is not saved.
                                    .violationDate = CDate(Trim(Row.Cell(colIndex).Value))
                                    colIndex += 1
                                    .violationType = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .violationAddr = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .dockPoints = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .fineFee = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .otherFee = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .finePhoto = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .currentTask = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1

                                    ' For accidents the sheet's insurance column is not read. bxNo
                                    ' is "无" when the vehicle has no insurance record, the
                                    ' record's number when IsBaoXianValide is true, and "已过期"
                                    ' otherwise. colIndex then steps over that column so the
                                    ' remaining cells line up with an accident export.
                                    If violationActType = EnumViolationActType.事故 Then
                                        Dim testBaoXian As ClassFeeBaoXian = baoXianManager.GetLastByVehicleSn(sqlCon, .vehicleSn)
                                        If testBaoXian Is Nothing Then
                                            .bxNo = "无"
                                        Else
                                            If testBaoXian.IsBaoXianValide() Then
                                                .bxNo = testBaoXian.bxno
                                            Else
                                                .bxNo = "已过期"
                                            End If
                                        End If
                                        colIndex += 1
                                    End If


                                    .violationActType = violationActType
                                    ' Handler, memo and storage number come next. On a
                                    ' non-accident sheet they are columns 12, 13 and 14; on an
                                    ' accident sheet they are 13, 14 and 15 because of the skipped
                                    ' insurance column.
                                    .batchMan = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    .memo = Trim(Row.Cell(colIndex).Value)
                                    colIndex += 1
                                    ' Blank or non-numeric storage numbers become -1, and numeric
                                    ' text such as "27" becomes 27. CInt rounds a fractional value
                                    ' such as "27.5" to 28. This number alone decides between
                                    ' update and insert in the save loop.
                                    Dim tempSn As String = Trim(Row.Cell(colIndex).Value)
                                    If tempSn.Length = 0 Then

                                        .sn = -1
                                    Else
                                        If IsNumeric(tempSn) Then
                                            .sn = CInt(tempSn)
                                        Else
                                            .sn = -1
                                        End If
                                    End If
                                    colIndex += 1
                                End With
                                ' Only rows that reach this line are saved. A Continue For or an
                                ' exception above leaves the row out.
                                ImportErrors.Add(importError)
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_  ImportFromExcel")
                                errstr.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)
                            End Try
                        End If
                        rowIndex += 1
                    Next
                Next

                ' A failed Insert or Update returns -1; it is logged and added to the returned text.
                If Not ImportErrors Is Nothing AndAlso ImportErrors.Count > 0 Then
                    ' Each parsed row is looked up by its storage number. When GetClassBySn finds
                    ' nothing, for instance for -1 when no record has that number, the row is
                    ' inserted and the database supplies its sn. Otherwise Update overwrites the
                    ' stored record. Rows are written one statement at a time, so rows saved
                    ' before a failure stay saved.
                    For Each importError In ImportErrors
                        If Me.GetClassBySn(sqlCon, importError.sn) Is Nothing Then
                            If Me.Insert(sqlCon, importError) = -1 Then
                                errstr.AppendFormat("{0},{1}", importError.driverName, "保存失败")
                            End If
                        Else
                            If Me.Update(sqlCon, importError) = -1 Then
                                errstr.AppendFormat("{0},{1}", importError.driverName, "保存失败")
                            End If
                        End If

                    Next
                End If
                ' The prefix is added only when at least one message exists, so callers can treat
                ' an empty string as full success.
                Dim Err As String = errstr.ToString

                If Err.Length > 0 Then
                    Err = "存在错误：" + Err
                End If

                Return Err
            End Using
        Catch ex As Exception

            ' Reached when an exception escapes the per-row handling, for example when the stream
            ' is not a readable workbook. The message is returned without the "存在错误：" prefix and
            ' is not logged.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection for the export. Returns "" instead of a file path when opening or
    ''' exporting fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String,
                                  centersn As Integer, beginDate As Date, endDate As Date,
                                  driverName As String, violationActType As EnumViolationActType, vehicleNO As String, violationType As String, violationAddr As String, currentTask As String, bxNo As String) As String
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, driverName, violationActType, vehicleNO, violationType, violationAddr, currentTask, bxNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a one-sheet workbook with header cells in row 1, one row per record that GetListBy
    ''' returns for the same filters, a closing note row and borders. It saves the workbook to
    ''' dirSaveTo\fileName and returns that full path, or "" after a logged failure. Because the
    ''' column order matches ImportFromExcel, an exported file can be edited and imported back.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, violationActType As EnumViolationActType, vehicleNO As String, violationType As String, violationAddr As String, currentTask As String, bxNo As String) As String
        Try
            Dim t_now = Now()

            Using xleReport = New XLWorkbook()
                ' ClosedXML enforces Excel's sheet-name rules. A pageHeader that breaks them
                ' throws here, and the method returns "".
                Dim xleSheet = xleReport.Worksheets.Add(pageHeader)
                xleSheet.Name = pageHeader
                Dim intCol = 0
                Dim intRow = 1

                ' The enum member name, for example 事故 for accidents, prefixes the date, type and
                ' place headers, so those headers name the act type.
                Dim typeString As String = [Enum].GetName(GetType(EnumViolationActType), violationActType)
                intCol = 1
                ' Each header call passes equal start and end coordinates, so it covers a single
                ' cell. intCol advances after every call, so the order of these calls defines the
                ' file layout.
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "驾驶员", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "驾驶证", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "驾驶车辆", 10, True, "")
                intCol += 1

                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, typeString + "日期", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, typeString + "类型", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, typeString + "地点", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "扣分", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "罚款", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "其它费用", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "罚款单据", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "当前任务", 10, True, "")
                intCol += 1
                ' The insurance column exists only in accident exports. ImportFromExcel skips
                ' exactly one column under the same condition, so both sides must change together.
                If violationActType = EnumViolationActType.事故 Then
                    NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "保险号", 10, True, "")
                    intCol += 1
                End If


                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "经办人", 10, True, "")
                intCol += 1
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "备注", 10, True, "")
                intCol += 1
                ' The storage number column is last. The import reads it to choose between update
                ' and insert.
                NetLibrary.ModuleExcel.ExcelMergeESheet(xleSheet, intRow, intCol, intRow, intCol, "存储序号", 10, True, "")
                intCol += 1


                ' Widths of 20 are applied column by column in the same order, including the same
                ' accident-only step.
                intCol = 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                If violationActType = EnumViolationActType.事故 Then
                    xleSheet.Columns(intCol, intCol).Width = 20
                    intCol += 1
                End If

                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1
                xleSheet.Columns(intCol, intCol).Width = 20
                intCol += 1

                ' Data starts in row 2, directly under the header.
                intRow += 1

                ' A Nothing result from GetListBy, which follows a logged query failure, leaves
                ' only the header and the note row in the sheet.
                Dim ts As List(Of ClassFeeViolation) = GetListBy(sqlCon, centersn, beginDate, endDate, driverName, violationActType, vehicleNO, violationType, violationAddr, currentTask, bxNo)
                If Not ts Is Nothing Then
                    For Each t As ClassFeeViolation In ts
                        intCol = 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.driverName)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.driverZhengShu)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.vehicleNo)
                        intCol += 1

                        xleSheet.Cell(intRow, intCol).Value = Trim(t.violationDate)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.violationType)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.violationAddr)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = "'" + Trim(t.dockPoints)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = "'" + Trim(t.fineFee)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = "'" + Trim(t.otherFee)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.finePhoto)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.currentTask)
                        intCol += 1
                        ' This is the same accident-only column as in the header, so the following
                        ' values stay under the right headings.
                        If violationActType = EnumViolationActType.事故 Then
                            xleSheet.Cell(intRow, intCol).Value = Trim(t.bxNo)
                            intCol += 1
                        End If

                        xleSheet.Cell(intRow, intCol).Value = Trim(t.batchMan)
                        intCol += 1
                        xleSheet.Cell(intRow, intCol).Value = Trim(t.memo)
                        intCol += 1
                        ' Trim converts the integer sn to text before the apostrophe is prepended.
                        xleSheet.Cell(intRow, intCol).Value = "'" + Trim(t.sn)
                        intCol += 1


                        intRow += 1

                    Next
                End If

                ' The note goes in column 1 of the row after the last record, or row 2 when there
                ' are no records. If the note is left in an imported sheet, its empty column 2
                ' makes ImportFromExcel report that row with "长度不够" instead of saving it.
                xleSheet.Cell(intRow, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

                ' Borders are applied after every cell is written, so RangeUsed covers the header,
                ' data and note rows.
                xleSheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
                xleSheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin

                NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(xleSheet, 1, 1, 1, 2, XLColor.Periwinkle)

                ' The directory and file name are joined with a backslash, so dirSaveTo is
                ' expected without a trailing separator.
                Dim fullName As String = dirSaveTo + "\" + fileName
                xleReport.SaveAs(fullName)

                Return fullName
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Maps one reader row onto a new ClassFeeViolation by column name. If a column is missing or a
    ''' value cannot be converted to its property's type, the error is logged and Nothing is
    ''' returned; the list readers skip such rows. Driver name, vehicle number and licence number
    ''' are not set here, so callers copy them from the joined columns.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassFromReader
        Try
            ' violationActType is read through CByte, the same conversion GetListBy uses when it
            ' filters on that column.
            Dim t As New ClassFeeViolation With {
                   .dockPoints = r("dockPoints"),
                   .violationDate = r("violationDate"),
                   .memo = r("memo"),
                   .otherFee = r("otherFee"),
                   .sn = r("sn"),
                   .createMan = r("createMan"),
                   .createDate = r("createDate"),
                   .driverID = r("driverID"),
                   .batchMan = r("batchMan"),
                   .finePhoto = r("finePhoto"),
                   .fineFee = r("fineFee"),
                   .bxNo = r("bxNo"),
                   .currentTask = r("currentTask"),
                   .vehicleSn = r("vehicleSn"),
                   .violationActType = CByte(r("violationActType")),
                .violationAddr = r("violationAddr"),
                .violationType = r("violationType")}
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts one record and returns the ExecuteNonQuery count, or -1 after a logged failure. sn
    ''' is not in the column list, so the database supplies it. createDate is taken from the clock
    ''' here, not from t.
    ''' </summary>
    Public Overloads Function Insert(sqlCon As IDbConnection, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Insert
        Try
            Dim temp As ClassFeeViolation = t
            Dim intViolationActType As Integer = t.violationActType
            Dim strSql As String
            ' Accidents get bxNo replaced using the same three-way rule as the import, so a
            ' caller's value is overwritten. Records of other act types keep the bxNo they carry.
            If t.violationActType = EnumViolationActType.事故 Then
                Dim testBaoXian As ClassFeeBaoXian = baoXianManager.GetLastByVehicleSn(sqlCon, temp.vehicleSn)
                If testBaoXian Is Nothing Then
                    temp.bxNo = "无"
                Else
                    If testBaoXian.IsBaoXianValide() Then
                        temp.bxNo = testBaoXian.bxno
                    Else
                        temp.bxNo = "已过期"
                    End If
                End If
            End If

            strSql = "INSERT INTO feeViolation 
                (driverID, vehicleSn, violationDate, violationType, violationAddr, 
 dockPoints, fineFee, otherFee, finePhoto, currentTask, 
bxNo, batchMan, createMan, memo, createDate, 
violationActType)
 VALUES   (@driverID,@vehicleSn,@violationDate,@violationType,@violationAddr,
 @dockPoints,@fineFee,@otherFee,@finePhoto,@currentTask,
@bxNo,@batchMan,@createMan,@memo,@createDate,
@violationActType)"

            ' Parameters are created through the command itself, so this code relies only on the
            ' IDbCommand interface.
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = strSql
                AddParameter(cmd, "@driverID", temp.driverID)
                AddParameter(cmd, "@vehicleSn", temp.vehicleSn)
                AddParameter(cmd, "@violationDate", temp.violationDate)
                ' Microsoft.VisualBasic Trim returns an empty string for Nothing, so trimmed text
                ' fields receive "" rather than NULL. Untrimmed values such as dockPoints become
                ' NULL only when they are Nothing.
                AddParameter(cmd, "@violationType", Trim(temp.violationType))
                AddParameter(cmd, "@violationAddr", Trim(temp.violationAddr))
                AddParameter(cmd, "@dockPoints", temp.dockPoints)
                AddParameter(cmd, "@fineFee", temp.fineFee)
                AddParameter(cmd, "@otherFee", temp.otherFee)
                AddParameter(cmd, "@finePhoto", Trim(temp.finePhoto))
                AddParameter(cmd, "@currentTask", Trim(temp.currentTask))
                AddParameter(cmd, "@bxNo", Trim(temp.bxNo))
                AddParameter(cmd, "@batchMan", Trim(temp.batchMan))
                AddParameter(cmd, "@createMan", temp.createMan)
                AddParameter(cmd, "@memo", Trim(temp.memo))
                ' GetLastBydriverID orders by this column, so the insert time decides which record
                ' counts as a driver's latest.
                AddParameter(cmd, "@createDate", Now())
                AddParameter(cmd, "@violationActType", intViolationActType)
                ' A successful single-row insert returns 1.
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds a named parameter through the command's own factory. Nothing is sent as DBNull.Value,
    ''' because providers such as SqlClient treat a parameter whose Value is Nothing as not supplied
    ''' rather than as NULL.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Opens its own connection for one insert and disposes of it afterwards. -1 means either
    ''' opening or inserting failed.
    ''' </summary>
    Public Overloads Function Insert(dbStr As String, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column except createMan and createDate of the record with the matching
    ''' sn. It returns 0 when no record has
    ''' that sn and -1 after a logged failure.
    ''' </summary>
    Public Overloads Function Update(sqlCon As IDbConnection, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Update
        Try
            Dim strSql As String
            Dim temp As ClassFeeViolation = t
            Dim intViolationActType As Integer = t.violationActType
            strSql = "UPDATE  feeViolation 
SET         driverID =@driverID, vehicleSn =@vehicleSn, violationDate =@violationDate, violationType =@violationType, violationAddr =@violationAddr, 
dockPoints =@dockPoints, fineFee =@fineFee, otherFee =@otherFee, finePhoto =@finePhoto, currentTask =@currentTask, 
bxNo =@bxNo, batchMan =@batchMan, memo =@memo, violationActType =@violationActType where sn=@sn"

            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = strSql
                AddParameter(cmd, "@driverID", temp.driverID)
                AddParameter(cmd, "@vehicleSn", temp.vehicleSn)
                AddParameter(cmd, "@violationDate", temp.violationDate)
                AddParameter(cmd, "@violationType", Trim(temp.violationType))
                AddParameter(cmd, "@violationAddr", Trim(temp.violationAddr))
                AddParameter(cmd, "@dockPoints", temp.dockPoints)
                AddParameter(cmd, "@fineFee", temp.fineFee)
                AddParameter(cmd, "@otherFee", temp.otherFee)
                AddParameter(cmd, "@finePhoto", Trim(temp.finePhoto))
                AddParameter(cmd, "@currentTask", Trim(temp.currentTask))
                ' Unlike Insert, Update does not re-derive bxNo for accidents; it writes the value
                ' t carries. An imported accident row that updates a stored record therefore keeps
                ' the bxNo computed during the import.
                AddParameter(cmd, "@bxNo", Trim(temp.bxNo))
                AddParameter(cmd, "@batchMan", Trim(temp.batchMan))
                ' createMan and createDate keep their stored values; only insert sets them.
                AddParameter(cmd, "@memo", Trim(temp.memo))
                AddParameter(cmd, "@violationActType", intViolationActType)
                ' sn only selects the row to change and is never written itself.
                AddParameter(cmd, "@sn", temp.sn)
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for one update. Returns -1 when opening or updating fails.
    ''' </summary>
    Public Overloads Function Update(dbStr As String, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Update

        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the record whose sn matches, with the integer written directly into the SQL text.
    ''' Returns what ModuleSql.SqlExecuteNonQuery reports, or -1 after a logged exception.
    ''' </summary>
    Public Overloads Function Delete(sqlCon As IDbConnection, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Delete
        Try
            Dim strSql As String

            strSql = $"delete from feeViolation where sn ={t.sn}"

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for one delete. Returns -1 when opening or deleting fails.
    ''' </summary>
    Public Overloads Function Delete(dbStr As String, t As ClassFeeViolation) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Interface DeleteByFlag for connection strings. The integer flag is treated as a driver ID,
    ''' and all of that driver's records are removed.
    ''' </summary>
    Public Overloads Function DeleteByFlag(dbStr As String, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' One statement removes every record for the driver, whatever its act type.
    ''' </summary>
    Public Overloads Function DeleteBydriverID(sqlCon As IDbConnection, driverID As Integer) As Integer
        Try
            Dim strSql As String
            strSql = $"delete from feeViolation where driverID ={driverID}"

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection overload of DeleteByFlag. DeleteBydriverID already logs failures and returns -1,
    ''' so no handler is needed here.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeViolation).DeleteByFlag
        Return DeleteBydriverID(sqlCon, driverID)
    End Function

    ''' <summary>
    ''' Returns Nothing after a failure, which differs from the empty list returned for a driver
    ''' without records.
    ''' </summary>
    Public Overloads Function GetListBydriverID(dbStr As String, driverID As Integer) As List(Of ClassFeeViolation)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists one driver's records of every act type. The inner joins leave out records whose
    ''' driver, vehicle or _Grouping row is missing. A vehicle listed in several _Grouping rows
    ''' makes each of its records appear once per row.
    ''' </summary>
    Public Overloads Function GetListBydriverID(sqlCon As IDbConnection, driverID As Integer) As List(Of ClassFeeViolation)
        Try

            Dim strSql As String
            strSql = $"SELECT   feeViolation.*, Driver.*, Vehicle.* 
FROM      feeViolation INNER JOIN
                Driver ON feeViolation.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeViolation.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN  
WHERE   (feeViolation.driverID = {driverID})"

            Dim ts As New List(Of ClassFeeViolation)

            ' Rows that GetClassFromReader cannot map come back as Nothing and are skipped, so the
            ' list can be shorter than the query result without any error reaching the caller.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassFeeViolationManager_ GetListBydriverID")
                While r.Read
                    Dim t As ClassFeeViolation = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        ' Display fields come from the joined Driver and Vehicle columns of the
                        ' same row. vehicleSn is read again after GetClassFromReader has already
                        ' set it.
                        t.driverName = CStr(r("driverName"))
                        t.vehicleSn = CInt(r("vehicleSn"))
                        t.vehicleNo = CStr(r("vehicleNo"))
                        t.driverZhengShu = CStr(r("DriverZhengShu"))
                        ts.Add(t)
                    End If
                End While
            End Using
            Return ts
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface GetListByFlag for connection strings. The integer flag is a center number, matched
    ''' against _Grouping.CenterSN.
    ''' </summary>
    Public Overloads Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeViolation) Implements InterfaceSqlCommon(Of ClassFeeViolation).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists records of all act types for vehicles grouped under one center. Unlike GetListBy, -1
    ''' has no special meaning here and only matches CenterSN = -1.
    ''' </summary>
    Public Overloads Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeViolation)
        Try
            Dim strSql As String
            strSql = $"SELECT   feeViolation.*, Driver.*, Vehicle.* 
FROM      feeViolation INNER JOIN
                Driver ON feeViolation.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeViolation.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN   
WHERE   (_Grouping.CenterSN = {centersn})"

            Dim ts As New List(Of ClassFeeViolation)

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassFeeViolationManager_ GetListByCentersn")
                While r.Read
                    Dim t As ClassFeeViolation = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        t.driverName = CStr(r("driverName"))
                        t.vehicleSn = CInt(r("vehicleSn"))
                        t.vehicleNo = CStr(r("vehicleNo"))
                        t.driverZhengShu = CStr(r("DriverZhengShu"))
                        ts.Add(t)
                    End If
                End While
            End Using
            Return ts
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection overload of GetListByFlag, using the same center filter.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeViolation) Implements InterfaceSqlCommon(Of ClassFeeViolation).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    ''' <summary>
    ''' Opens a connection and runs the filtered query. Returns Nothing after a failure.
    ''' </summary>
    Public Overloads Function GetListBy(dbStr As String, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, violationActType As EnumViolationActType, vehicleNO As String, violationType As String, violationAddr As String, currentTask As String, bxNo As String) As List(Of ClassFeeViolation)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, driverName, violationActType, vehicleNO, violationType, violationAddr, currentTask, bxNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the filtered query used for lists and exports. Each supplied filter adds one clause,
    ''' the clauses are joined with " and ", and text filters match anywhere in their column through
    ''' LIKE '%...%'.
    ''' </summary>
    Public Overloads Function GetListBy(sqlCon As IDbConnection, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, violationActType As EnumViolationActType, vehicleNO As String, violationType As String, violationAddr As String, currentTask As String, bxNo As String) As List(Of ClassFeeViolation)
        Try
            Dim strSql As String
            strSql = $"SELECT   feeViolation.*, Driver.*, Vehicle.* 
FROM      feeViolation INNER JOIN
                Driver ON feeViolation.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeViolation.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN  "

            Dim strWeight As New List(Of String)

            ' The date clause is added only when beginDate is strictly earlier than endDate, so
            ' equal dates switch it off. BETWEEN includes both ends, so an endDate at midnight
            ' keeps only that exact moment of its day.
            If beginDate < endDate Then
                strWeight.Add($" feeViolation.violationDate between '{beginDate}' and '{endDate}' ")
            End If
            ' Trim turns Nothing into "", so a filter passed as Nothing behaves like an empty one
            ' and is skipped below.
            driverName = Trim(driverName)
            vehicleNO = Trim(vehicleNO)
            violationType = Trim(violationType)
            violationAddr = Trim(violationAddr)
            currentTask = Trim(currentTask)
            bxNo = Trim(bxNo)
            ' -1 means no center restriction.
            If Not centersn = -1 Then
                strWeight.Add($" _Grouping.CenterSN={centersn} ")
            End If
            ' The act type clause is added unconditionally, so every result is limited to one act
            ' type and the WHERE part is never empty.
            Dim vat As Integer = CByte(violationActType)
            strWeight.Add($" feeViolation.violationActType={vat} ")
            If driverName.Length > 0 Then
                ' Single quotes are doubled so the text stays inside the SQL literal; a vehicle
                ' filter A'1, for example, becomes like '%A''1%'. % and _ keep their LIKE meaning,
                ' so an _ in a filter matches any single character.
                strWeight.Add($" driver.driverName like '%{driverName.Replace("'", "''")}%' ")
            End If
            If vehicleNO.Length > 0 Then
                strWeight.Add($" Vehicle.vehicleNO like '%{vehicleNO.Replace("'", "''")}%' ")
            End If
            If violationType.Length > 0 Then
                strWeight.Add($" feeViolation.violationType like '%{violationType.Replace("'", "''")}%' ")
            End If
            If violationAddr.Length > 0 Then
                strWeight.Add($" feeViolation.violationAddr like '%{violationAddr.Replace("'", "''")}%' ")
            End If
            If currentTask.Length > 0 Then
                strWeight.Add($" feeViolation.currentTask like '%{currentTask.Replace("'", "''")}%' ")
            End If
            If bxNo.Length > 0 Then
                strWeight.Add($" feeViolation.bxNo like '%{bxNo.Replace("'", "''")}%' ")
            End If
            Dim strLimit As String = String.Join(" and ", strWeight)
            If strLimit.Length > 0 Then
                strSql = $"{strSql} where {strLimit}"
            End If

            Dim ts As New List(Of ClassFeeViolation)

            ' Rows are mapped the same way as in the other list readers, and unmappable rows are
            ' skipped.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassFeeViolationManager_ GetListBy")
                While r.Read
                    Dim t As ClassFeeViolation = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        t.driverName = CStr(r("driverName"))
                        t.vehicleSn = CInt(r("vehicleSn"))
                        t.vehicleNo = CStr(r("vehicleNo"))
                        t.driverZhengShu = CStr(r("DriverZhengShu"))
                        ts.Add(t)
                    End If
                End While
            End Using
            Return ts
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The string-flag overloads of GetListByFlag forward to GetListByProviderNotUse.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(dbStr As String, provider As String) As List(Of ClassFeeViolation) Implements InterfaceSqlCommon(Of ClassFeeViolation).GetListByFlag
        Return GetListByProviderNotUse(dbStr, provider)
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeViolation) Implements InterfaceSqlCommon(Of ClassFeeViolation).GetListByFlag
        Return GetListByProviderNotUse(sqlCon, provider)
    End Function

    ''' <summary>
    ''' The string-flag overload of GetClassByFlag forwards to GetClassByFlagNotUse.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function

    ''' <summary>
    ''' Opens a connection and returns the driver's most recently created record. Returns Nothing
    ''' when there is none or after a failure.
    ''' </summary>
    Public Overloads Function GetLastBydriverID(dbStr As String, driverID As Integer) As ClassFeeViolation
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface GetClassByFlag with an integer flag, mapped to the driver's latest record.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(dbStr As String, driverID As Integer) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassByFlag
        Return GetLastBydriverID(dbStr, driverID)
    End Function

    ''' <summary>
    ''' TOP 1 with ORDER BY createDate DESC picks the newest record; ties on createDate are settled
    ''' by the database. The driver name is read from the oriDriverName alias.
    ''' </summary>
    Public Overloads Function GetLastBydriverID(sqlCon As IDbConnection, driverID As Integer) As ClassFeeViolation
        Try
            Dim strSql As String
            strSql = $"SELECT top 1  feeViolation.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeViolation INNER JOIN
                Driver ON feeViolation.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeViolation.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
 WHERE   feeViolation.driverID = {driverID} order by feeViolation.createDate desc "

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassFeeViolationManager_ GetLastBydriverID")
                ' The loop body returns on the first row, so at most one row is read. With no rows
                ' the loop is skipped and the method ends with Nothing, which is also the result
                ' when GetClassFromReader fails on that row.
                While r.Read
                    Dim t As ClassFeeViolation = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        t.driverName = CStr(r("oriDriverName"))
                        t.vehicleSn = CInt(r("vehicleSn"))
                        t.vehicleNo = CStr(r("vehicleNo"))
                        t.driverZhengShu = CStr(r("DriverZhengShu"))
                    End If
                    Return t
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection overload of the integer-flag GetClassByFlag, returning the driver's latest
    ''' record.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, driverID As Integer) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassByFlag
        Return GetLastBydriverID(sqlCon, driverID)
    End Function

    ''' <summary>
    ''' Opens a connection and looks up one record by sn. Returns Nothing when none is found or
    ''' after a failure.
    ''' </summary>
    Public Overloads Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeViolation
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' ImportFromExcel relies on a Nothing result here to choose Insert. Because of the inner
    ''' joins, a record whose driver, vehicle or _Grouping row is missing also counts as not found.
    ''' </summary>
    Public Overloads Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeViolation
        Try
            Dim strSql As String
            strSql = $"SELECT   feeViolation.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName 
FROM      feeViolation INNER JOIN
                Driver ON feeViolation.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeViolation.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
 WHERE   (feeViolation.sn = {sn} )"

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassFeeViolationManager_ GetClassBySn")
                While r.Read
                    Dim t As ClassFeeViolation = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        t.driverName = CStr(r("oriDriverName"))
                        t.vehicleSn = CInt(r("vehicleSn"))

                        t.vehicleNo = CStr(r("vehicleNo"))
                        t.driverZhengShu = CStr(r("DriverZhengShu"))
                    End If
                    ' Returns after the first row, so duplicate rows caused by several _Grouping
                    ' entries for the vehicle are ignored.
                    Return t
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeViolationManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

End Class
