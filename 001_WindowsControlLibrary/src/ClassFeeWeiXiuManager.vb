' Moves maintenance cost records of the feeWeiXiu table between the database, ClassFeeWeiXiu
' objects and Excel workbooks. Most database operations come in pairs: the overload taking a
' connection string opens a connection, delegates to the overload taking an open IDbConnection,
' and turns any exception into a logged -1 or Nothing. GetClassFromReader is the shared row mapper
' for every read, and each query copies the vehicle number from the joined Vehicle table onto the
' mapped object afterwards. ExportToExcel writes a twelve-column sheet from GetListBy, and
' ImportFromExcel reads the same column layout back. For each imported row, GetClassBySn looks up
' the stored sn to choose between Update and Insert, and import errors are collected into one
' returned message instead of being thrown.
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports NetLibrary
Imports NetLibrary.ModuleSql
Imports System.Text
Imports ClosedXML
Imports ClosedXML.Excel
Imports NetLibrary.ModuleExcel

''' <summary>
''' Has no fields, so each call depends only on the connection or connection string passed to it,
''' and one instance can serve any number of calls.
''' </summary>
Public Class ClassFeeWeiXiuManager
    Implements InterfaceSqlCommon(Of ClassFeeWeiXiu)

    ''' <summary>
    ''' Adds a named parameter through the provider-neutral IDbCommand interface, so the same code
    ''' works with whatever connection GetIDbConntion returns. Only a Nothing reference becomes
    ''' DBNull. VB's Trim returns an empty string for Nothing, so the trimmed text fields are sent
    ''' as empty strings rather than NULL.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Reads every worksheet in the stream into a list of ClassFeeWeiXiu and only then saves them,
    ''' so a bad row never stops the remaining rows from being read. Returns an empty string when no
    ''' row or save reported a problem; otherwise it returns the collected messages behind a label.
    ''' An exception outside the per-row handling returns only that exception's message. Passing
    ''' EnumWeiXiuType.保养 forces that type onto every row instead of reading it from the sheet.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer, wxType As EnumWeiXiuType) As String

        Try
            Dim cm As New ClassDriverManager
            Dim cvim As New ClassVehicleInfoManager
            Dim sb As New StringBuilder

            Dim book As New XLWorkbook(sr)
            Dim cwd As New List(Of ClassFeeWeiXiu)
            '工作表组
            For Each sheet As IXLWorksheet In book.Worksheets
                '列数
                sheet.ColumnCount()
                ' i is the 1-based row number within the current sheet and restarts at 1 for each
                ' sheet. As a result, the first row of every sheet is skipped as a header, and the
                ' row numbers in messages refer to that sheet.
                Dim i As Integer = 1

                '工作表行
                For Each row As IXLRow In sheet.Rows()
                    ' j walks the columns of one row. It is advanced after every field, including
                    ' the type column when its value is ignored, so all later columns stay aligned
                    ' with the export layout.
                    Dim j As Integer = 1

                    If i > 1 Then
                        '因为第一行是标题
                        Try
                            ' Columns are read in the order ExportToExcel writes them: 1 vehicle
                            ' number, 2 wxDate, 3 wxAddr, 4 wxContent, 5 wxReason, 6 wxFee, 7
                            ' wxType, 8 wxPhoto, 9 currentTask, 10 batchMan, 11 memo, 12 stored
                            ' sn.
                            Dim sp As New ClassFeeWeiXiu
                            With sp
                                Dim vehicleNo As String = Trim(row.Cell(j).Value)
                                ' An empty vehicle number rejects the row. i must be advanced here
                                ' because Continue For jumps past the shared increment at the
                                ' bottom of the loop. Without it, every later row number in the
                                ' messages would be one too small.
                                If vehicleNo.Length = 0 Then
                                    sb.AppendFormat("第{0}行,{1}", i, vehicleNo & "长度不够")
                                    i += 1
                                    Continue For
                                End If
                                ' The vehicle number is resolved to its vehiclesn. An unknown
                                ' number rejects the row with the same row-number handling as an
                                ' empty one.
                                Dim vi As ClassVehicleInfo = cvim.GetVehicleInfoByVno(vehicleNo, sqlCon, False, False, -1)
                                If (vi Is Nothing) Then
                                    sb.AppendFormat("第{0}行,{1}", i, vehicleNo & "不存在")
                                    i += 1
                                    Continue For
                                End If
                                .vehicleSn = vi.vehiclesn
                                j += 1
                                ' Each assignment converts the trimmed cell text to the field's
                                ' type. A value that cannot be converted raises an exception,
                                ' which the Catch below turns into a message for this row, and the
                                ' row is not added to the list.
                                .wxDate = Trim(row.Cell(j).Value)
                                j += 1
                                .wxAddr = Trim(row.Cell(j).Value)
                                j += 1
                                .wxContent = Trim(row.Cell(j).Value)
                                j += 1
                                .wxReason = Trim(row.Cell(j).Value)
                                j += 1

                                .wxFee = Trim(row.Cell(j).Value)
                                j += 1
                                ' When 保养 is requested, column 7 is skipped and every row gets
                                ' that type. Otherwise the cell must hold an enum member name, as
                                ' the export writes it. Enum.Parse throws for any other text,
                                ' which fails only this row.
                                If wxType = EnumWeiXiuType.保养 Then
                                    .wxType = wxType
                                Else
                                    .wxType = Trim(System.Enum.Parse(GetType(EnumWeiXiuType), row.Cell(j).Value))
                                End If
                                j += 1
                                .wxPhoto = Trim(row.Cell(j).Value)
                                j += 1
                                .currentTask = Trim(row.Cell(j).Value)
                                j += 1
                                .batchMan = Trim(row.Cell(j).Value)
                                j += 1
                                .memo = Trim(row.Cell(j).Value)
                                j += 1
                                ' An empty or non-numeric stored sn becomes -1. The save loop
                                ' passes that value to GetClassBySn, and the row is updated only
                                ' when that lookup returns an existing record; otherwise it is
                                ' inserted.
                                Dim xsh As String = Trim(row.Cell(j).Value)
                                If xsh.Length = 0 Then
                                    .sn = -1
                                Else
                                    If IsNumeric(xsh) Then
                                        .sn = xsh
                                    Else
                                        .sn = -1
                                    End If
                                End If
                                j += 1
                            End With
                            cwd.Add(sp)
                        Catch ex As Exception
                            ' A failure while reading one row is logged and reported with its row
                            ' number, and reading continues with the next row. Control then falls
                            ' through to the shared increment, so i is advanced exactly once for
                            ' this row.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_  ImportFromExcel")
                            sb.AppendFormat("第{0}行,{1}", i, ex.Message)
                        End Try


                    End If
                    i += 1

                Next
            Next
            ' Rows are written one at a time. A failure part way through leaves the earlier rows
            ' saved. Insert and Update log their own errors and return -1, and such a row is added
            ' to the returned message by its vehicle's sn.
            If (cwd IsNot Nothing AndAlso cwd.Count > 0) Then
                For Each xx As ClassFeeWeiXiu In cwd
                    Dim ret As Integer
                    ' Insert does not write the sn column. So a numeric sn from the sheet that
                    ' matches no record is not kept, and the record is stored as a new one.
                    If GetClassBySn(sqlCon, xx.sn) Is Nothing Then
                        ret = Insert(sqlCon, xx)
                    Else
                        ret = Update(sqlCon, xx)
                    End If
                    If ret = -1 Then sb.AppendFormat("车辆{0},{1}", xx.vehicleSn, "保存失败")
                Next
            End If
            ' Row and save messages are appended one after another in the order they occurred, and
            ' the label is added only when at least one exists.
            Dim xs As String = sb.ToString()
            If xs.Length > 0 Then
                xs = "存在错误：" & xs
            End If
            Return xs
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Opens a connection from dbStr only for the duration of the export. Returns the saved file
    ''' path, or an empty string after logging any exception, including a failure to connect.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date, wxAddr As String, vehicleNO As String, wxReason As String, currentTask As String, wxType As EnumWeiXiuType) As String
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return ExportToExcel(sqlcon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, wxAddr, vehicleNO, wxReason, currentTask, wxType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds a workbook with one sheet named pageHeader. Row 1 holds twelve headers, the following
    ''' rows hold the records returned by GetListBy for the same filters, and the row after the last
    ''' record holds a fixed note. The column order matches what ImportFromExcel reads, so an
    ''' exported file can be edited and imported again. Returns the full path written, or an empty
    ''' string on failure.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date, wxAddr As String, vehicleNO As String, wxReason As String, currentTask As String, wxType As EnumWeiXiuType) As String
        Try
            Dim d As Date = Now
            Dim sheet As New XLWorkbook
            '一个工作表
            Dim page As IXLWorksheet = sheet.Worksheets.Add(pageHeader)
            page.Name = pageHeader
            '第一列
            Dim firstcoloum As Integer = 0

            Dim currentRowIndex As Integer = 1
            '第一行
            firstcoloum = 1
            ' tmpC is the header prefix for columns 2 to 8. It is 保养 when that type is exported
            ' and stays empty for any other type.
            Dim tmpC As String = ""
            If wxType = EnumWeiXiuType.保养 Then
                tmpC = "保养"
            Else
                tmpC &= ""
            End If
            ' Each header is written with ExcelMergeESheet over a range whose start and end are
            ' the same cell of row 1. firstcoloum moves one column per header and reaches 13 after
            ' the twelfth.
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, "车牌号", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "日期", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "地点", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "内容", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "原因", 10, True, "")
            firstcoloum += 1

            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "费用", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "类型", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, tmpC & "单据", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, "当前任务", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, "经办人", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, "备注", 10, True, "")
            firstcoloum += 1
            ExcelMergeESheet(page, 1, firstcoloum, 1, firstcoloum, "存储序号", 10, True, "")
            firstcoloum += 1
            ' All twelve columns get the same width of 20, one call per column in the same order
            ' as the headers.
            Dim fi As Integer = 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            page.Columns(fi, fi).Width = 20
            fi += 1
            '第二行
            currentRowIndex = 2
            ' GetListBy inner-joins _Grouping, so only records whose vehicle has a _Grouping row
            ' are exported. If the query fails and returns Nothing, the sheet contains just the
            ' headers and the note.
            Dim ls As List(Of ClassFeeWeiXiu) = GetListBy(sqlCon, centersn, beginDate, endDate, vehicleNO, wxAddr, wxReason, currentTask, wxType)
            If ls IsNot Nothing Then
                For Each l As ClassFeeWeiXiu In ls
                    ' firstcoloum is reset for every record, and currentRowIndex is advanced once
                    ' per record. After the loop, currentRowIndex therefore points at the first
                    ' empty row below the data.
                    firstcoloum = 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.vehicleNo)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.wxDate)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.wxAddr)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.wxContent)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.wxReason)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = "'" & Trim(l.wxFee)
                    firstcoloum += 1
                    ' The type is written as its enum member name, which is the form
                    ' ImportFromExcel parses back with Enum.Parse when no forced type is given.
                    page.Cell(currentRowIndex, firstcoloum).Value = System.Enum.GetName(GetType(EnumWeiXiuType), l.wxType)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.wxPhoto)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.currentTask)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.batchMan)
                    firstcoloum += 1
                    page.Cell(currentRowIndex, firstcoloum).Value = Trim(l.memo)
                    firstcoloum += 1
                    ' Column 12 carries the record's sn. ImportFromExcel uses this value to decide
                    ' between updating an existing record and inserting a new one.
                    page.Cell(currentRowIndex, firstcoloum).Value = "'" & Trim(l.sn)
                    firstcoloum += 1
                    currentRowIndex += 1
                Next
            End If
            ' The fixed note goes in column 1 of the row directly after the data. On re-import
            ' this row is read like any data row unless it is removed first.
            page.Cell(currentRowIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行;0正常维修,1事故维修"
            ' RangeUsed covers the headers, the data and the note row, so the thick outer border
            ' also encloses the note.
            page.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            page.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(page, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The file is saved to dirSaveTo and fileName joined by a backslash, and that same
            ' string is returned to the caller.
            Dim filter As String = dirSaveTo & "\" & fileName
            sheet.SaveAs(filter)
            Return filter
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Shared mapper used by every read in this class. Each column is assigned through VB's
    ''' implicit conversion, so a DBNull or unconvertible value in any mapped column throws. That
    ''' exception is logged and Nothing is returned, and the list readers then skip the row.
    ''' vehicleNo and maintenancePeriod are not mapped here; callers fill them in from joined
    ''' columns.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeWeiXiu Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetClassFromReader
        Try
            Dim m As New ClassFeeWeiXiu() With {
.wxAddr = r("wxAddr"),
.batchMan = r("batchMan"),
.createDate = r("createDate"),
.createMan = r("createMan"),
.currentTask = r("currentTask"),
.wxFee = r("wxFee"),
.wxReason = r("wxReason"),
.wxType = r("wxType"),
.memo = r("memo"),
.wxContent = r("wxContent"),
.wxPhoto = r("wxPhoto"),
.sn = r("sn"),
.vehicleSn = r("vehicleSn"),
.wxDate = r("wxDate")
}
            Return m
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes every field except sn, and createDate is always the current time rather than
    ''' t.createDate. Returns the affected-row count from ExecuteNonQuery, or -1 after logging an
    ''' exception. ImportFromExcel reports a row as failed to save only for -1.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Insert
        Try

            With t
                Dim tmpSql As String = "INSERT INTO feeWeiXiu
                (vehicleSn, wxDate, wxAddr, wxContent, wxReason, 
wxFee, wxPhoto, currentTask, wxType, memo, 
batchMan, createMan, createDate)
VALUES   (@vehicleSn,@wxDate,@wxAddr,@wxContent,@wxReason,
@wxFee,@wxPhoto,@currentTask,@wxType,@memo,
@batchMan,@createMan,@createDate)"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = tmpSql
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@wxDate", .wxDate)
                    AddParameter(cmd, "@wxAddr", Trim(.wxAddr))
                    AddParameter(cmd, "@wxContent", Trim(.wxContent))
                    AddParameter(cmd, "@wxReason", Trim(.wxReason))
                    AddParameter(cmd, "@wxFee", .wxFee)
                    AddParameter(cmd, "@wxPhoto", Trim(.wxPhoto))
                    AddParameter(cmd, "@currentTask", Trim(.currentTask))
                    AddParameter(cmd, "@wxType", CInt(.wxType))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    AddParameter(cmd, "@createDate", Now)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The connection is opened and disposed around this single insert, so each call costs one
    ''' connection.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Insert
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return Insert(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches the record by t.sn and rewrites every other column. createDate is set to now again,
    ''' so after an update it holds the update time. Because GetLastByVehicleSn orders by that
    ''' column, an updated record can become its vehicle's latest. When sn matches no record, the
    ''' result is 0 rather than -1.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Update
        Try

            With t
                Dim tmpSql As String = "UPDATE  feeWeiXiu
SET         vehicleSn =@vehicleSn, wxDate =@wxDate, wxAddr =@wxAddr, wxContent =@wxContent, wxReason =@wxReason, 
wxFee =@wxFee, wxPhoto =@wxPhoto, currentTask =@currentTask, wxType =@wxType, memo =@memo, 
                batchMan =@batchMan, createMan =@createMan, createDate =@createDate where sn=@sn"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = tmpSql
                    AddParameter(cmd, "@vehicleSn", .vehicleSn)
                    AddParameter(cmd, "@wxDate", .wxDate)
                    AddParameter(cmd, "@wxAddr", Trim(.wxAddr))
                    AddParameter(cmd, "@wxContent", Trim(.wxContent))
                    AddParameter(cmd, "@wxReason", Trim(.wxReason))
                    AddParameter(cmd, "@wxFee", .wxFee)
                    AddParameter(cmd, "@wxPhoto", Trim(.wxPhoto))
                    AddParameter(cmd, "@currentTask", Trim(.currentTask))
                    AddParameter(cmd, "@wxType", CInt(.wxType))
                    AddParameter(cmd, "@memo", Trim(.memo))
                    AddParameter(cmd, "@batchMan", Trim(.batchMan))
                    AddParameter(cmd, "@createMan", .createMan)
                    AddParameter(cmd, "@createDate", Now)
                    AddParameter(cmd, "@sn", .sn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same open, delegate and dispose pattern as the insert overload. Any exception, including a
    ''' failure to open the connection, gives -1.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Update
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return Update(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Removes the one record whose sn equals t.sn. The sn is formatted into the command text, and
    ''' the result comes from SqlExecuteNonQuery. Any exception gives -1.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Delete
        Try
            With t
                Dim cmdStr As String = String.Format("delete from feeWeiXiu where sn ={0}", .sn)
                Return SqlExecuteNonQuery(sqlCon, cmdStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection for a single delete. -1 means either the connection or the delete
    ''' failed.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassFeeWeiXiu) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).Delete
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return Delete(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Implements the interface's DeleteByFlag by treating the flag as a vehicle sn and deleting
    ''' every record of that vehicle through DeleteByVehicleSn.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).DeleteByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return DeleteByVehicleSn(sqlcon, vehicleSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes all records of vehicleSn in one statement and returns SqlExecuteNonQuery's result,
    ''' or -1 after logging an exception.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).DeleteByFlag
        Try

            Dim cmdStr As String = String.Format("delete from feeWeiXiu where vehicleSn ={0}", vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, cmdStr)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The driverID argument is passed on unchanged as the vehicle sn.
    ''' </summary>
    Public Function GetListByVehicleSn(dbStr As String, driverID As Integer) As List(Of ClassFeeWeiXiu)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return GetListByVehicleSn(sqlcon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The inner joins list a record once for each _Grouping row of its vehicle, and not at all
    ''' when the vehicle has none. vehicleNo is copied from the joined Vehicle columns after
    ''' mapping. Returns an empty list when nothing matches and Nothing only after an exception has
    ''' been logged.
    ''' </summary>
    Public Function GetListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As List(Of ClassFeeWeiXiu)
        Try
            Dim cmdStr As String = String.Format("SELECT   feeWeiXiu.*, Vehicle.* ,_Grouping.* 
FROM      feeWeiXiu INNER JOIN
                Vehicle ON feeWeiXiu.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
WHERE   (feeWeiXiu.vehicleSn = {0})", vehicleSn)
            Dim arrReturn As New List(Of ClassFeeWeiXiu)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassFeeWeiXiuManager_ GetListByVehicleSn")
                While r.Read
                    Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                    If m IsNot Nothing Then
                        m.vehicleNo = r("vehicleNo")
                        arrReturn.Add(m)
                    End If
                End While

            End Using
            Return arrReturn
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Implements GetListByFlag by treating the flag as a center sn and delegating to
    ''' GetListByCentersn.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeWeiXiu) Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetListByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return GetListByCentersn(sqlcon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the records of every vehicle whose _Grouping row names centersn. The mapping rules,
    ''' the empty-list result and the Nothing-on-error rule are the same as in GetListByVehicleSn.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeWeiXiu) Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetListByFlag
        Try
            Dim cmdStr As String = String.Format("SELECT   feeWeiXiu.*, Vehicle.* ,_Grouping.* 
FROM      feeWeiXiu INNER JOIN 
                Vehicle ON feeWeiXiu.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim arrReturn As New List(Of ClassFeeWeiXiu)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassFeeWeiXiuManager_ GetListByCentersn")
                While r.Read
                    Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                    If m IsNot Nothing Then
                        m.vehicleNo = r("vehicleNo")
                        arrReturn.Add(m)
                    End If
                End While

            End Using
            Return arrReturn
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection only for the query and returns Nothing if either opening or querying
    ''' fails.
    ''' </summary>
    Public Function GetListBy(dbStr As String, centersn As Integer, beginDate As Date, endDate As Date, vehicleNO As String, wxAddr As String, wxReason As String, currentTask As String, wxType As EnumWeiXiuType) As List(Of ClassFeeWeiXiu)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListBy(sqlcon, centersn, beginDate, endDate, vehicleNO, wxAddr, wxReason, currentTask, wxType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the WHERE clause from whichever filters are set and joins the conditions with "and".
    ''' Text filters are trimmed and, when non-empty, matched anywhere in the column through LIKE
    ''' with a parameter; a Nothing argument trims to an empty string and adds no condition. The
    ''' dates, centersn and wxType are formatted directly into the SQL text.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, beginDate As Date, endDate As Date, vehicleNO As String, wxAddr As String, wxReason As String, currentTask As String, wxType As EnumWeiXiuType) As List(Of ClassFeeWeiXiu)
        Try
            Dim cmdStr As String = String.Format("SELECT   feeWeiXiu.*, Vehicle.* 
FROM      feeWeiXiu INNER JOIN 
                Vehicle ON feeWeiXiu.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")
            Dim filter As New List(Of String)
            Dim parameters As New Dictionary(Of String, Object)
            ' The date range applies only when beginDate is strictly earlier than endDate, so
            ' passing equal dates turns the date filter off. When it applies, between includes
            ' both ends.
            If beginDate < endDate Then
                filter.Add(String.Format(" feeWeiXiu.wxDate between '{0}' and '{1}' ", beginDate, endDate))
            End If

            wxAddr = Trim(wxAddr)
            vehicleNO = Trim(vehicleNO)
            wxReason = Trim(wxReason)
            currentTask = Trim(currentTask)
            ' -1 means all centers. The inner join with _Grouping still applies, so vehicles
            ' without a grouping are excluded either way.
            If centersn <> -1 Then
                filter.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            End If
            If wxAddr.Length > 0 Then
                filter.Add(" feeWeiXiu.wxAddr like '%' + @wxAddr + '%' ")
                parameters.Add("@wxAddr", wxAddr)
            End If
            If vehicleNO.Length > 0 Then
                filter.Add(" Vehicle.vehicleNO like '%' + @vehicleNO + '%' ")
                parameters.Add("@vehicleNO", vehicleNO)
            End If
            If wxReason.Length > 0 Then
                filter.Add(" feeWeiXiu.wxReason like '%' + @wxReason + '%' ")
                parameters.Add("@wxReason", wxReason)
            End If
            If currentTask.Length > 0 Then
                filter.Add(" feeWeiXiu.currentTask like '%' + @currentTask + '%' ")
                parameters.Add("@currentTask", currentTask)
            End If
            ' A specific type filters on its integer value. EnumWeiXiuType.所有 instead lists every
            ' type except the stored value 2, which is the type GetEndServiceListByCentersn reads.
            ' Example: 所有 with centersn -1, equal dates and empty texts leaves just
            ' feeWeiXiu.wxType<>2 as the whole WHERE clause.
            If wxType <> EnumWeiXiuType.所有 Then
                Dim tmpInt As Integer = wxType
                filter.Add(String.Format(" feeWeiXiu.wxType={0}", tmpInt))
            Else
                Dim tmpInt As Integer = 2
                filter.Add(String.Format(" feeWeiXiu.wxType<>{0}", tmpInt))

            End If

            Dim sqlFilter As String = String.Join(" and ", filter)
            ' The type branch always adds a condition, so this check always finds a non-empty
            ' filter and a WHERE clause is always appended.
            If sqlFilter.Length > 0 Then
                cmdStr = String.Format("{0} where {1}", cmdStr, sqlFilter)
            End If

            Dim arrReturn As New List(Of ClassFeeWeiXiu)
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = cmdStr
                ' Only the text filters become parameters, and their names match the placeholders
                ' added above.
                For Each p As KeyValuePair(Of String, Object) In parameters
                    AddParameter(cmd, p.Key, p.Value)
                Next
                Using r As IDataReader = cmd.ExecuteReader()
                    While r.Read
                        ' Each mapped record gets vehicleNo from the joined Vehicle row. Records
                        ' that fail to map are skipped, so the list may be shorter than the number
                        ' of rows read.
                        Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                        If m IsNot Nothing Then
                            m.vehicleNo = r("vehicleNo")
                            arrReturn.Add(m)
                        End If
                    End While

                End Using
            End Using
            Return arrReturn
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' These interface members are not supported. They always throw NotSupportedException instead
    ''' of returning Nothing, so callers that go through the interface must not reach them.
    ''' </summary>
    Public Function GetListByProviderNotUse(dbStr As String, provider As String) As List(Of ClassFeeWeiXiu) Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetListByFlag
        Throw New NotSupportedException()
    End Function

    Public Function GetListByProviderNotUse(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeWeiXiu) Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetListByFlag
        Throw New NotSupportedException()
    End Function
    Public Function GetClassByFlag(dbStr As String, provider As String) As ClassFeeWeiXiu Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetClassByFlag
        Throw New NotSupportedException()
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassFeeWeiXiu Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetClassByFlag
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Implements GetClassByFlag by returning the vehicle's newest record. The connection is closed
    ''' as soon as the record is read.
    ''' </summary>
    Public Function GetLastByVehicleSn(dbStr As String, vehiclesn As Integer) As ClassFeeWeiXiu Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetClassByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return GetLastByVehicleSn(sqlcon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' TOP (1) with ORDER BY createDate DESC picks the record inserted or updated most recently,
    ''' because Insert and Update both stamp createDate with the current time. The Return inside the
    ''' loop stops after the first row. With no rows the loop never runs and Nothing is returned,
    ''' the same value as on error.
    ''' </summary>
    Public Function GetLastByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As ClassFeeWeiXiu Implements InterfaceSqlCommon(Of ClassFeeWeiXiu).GetClassByFlag
        Try
            Dim cmdStr As String = String.Format("SELECT   TOP (1) feeWeiXiu.*, Vehicle.* 
FROM      feeWeiXiu INNER JOIN 
                Vehicle ON feeWeiXiu.vehicleSn = Vehicle.VehicleSN INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeWeiXiu.vehiclesn = {0}) ORDER BY feeWeiXiu.createDate DESC", vehiclesn)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassFeeWeiXiuManager_ GetLastByVehicleSn")
                While r.Read
                    Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                    If m IsNot Nothing Then
                        m.vehicleNo = r("vehicleNo")
                    End If
                    Return m
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the record with the given sn, or Nothing both when none exists and when the query
    ''' fails.
    ''' </summary>
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeWeiXiu
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return GetClassBySn(sqlcon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the list queries, this one joins only Vehicle, so a record is found even when its
    ''' vehicle has no _Grouping row. ImportFromExcel relies on a Nothing result here to choose
    ''' Insert. Only the first row read is mapped and returned.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeWeiXiu
        Try
            Dim cmdStr As String = String.Format("SELECT  feeWeiXiu.*, Vehicle.* 
FROM      feeWeiXiu INNER JOIN 
                Vehicle ON feeWeiXiu.vehicleSn = Vehicle.VehicleSN   
WHERE   (feeWeiXiu.sn = {0}) ", sn)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassFeeWeiXiuManager_ GetClassBySn")
                While r.Read
                    Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                    If m IsNot Nothing Then
                        m.vehicleNo = r("vehicleNo")
                    End If
                    Return m
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 保养到期提示
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centerSn"></param>
    ''' <returns></returns>
    Public Function GetEndServiceListByCentersn(dbStr As String, centerSn As Integer) As List(Of ClassFeeWeiXiu)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()

                Return GetEndServiceListByCentersn(sqlcon, centerSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetEndServiceListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the records whose service is due. For each vehicle in the center, it takes the
    ''' latest wxType=2 record and keeps it only when the vehicle's maintenancePeriod, counted in
    ''' months, has nearly run out since that record's wxDate. Returns an empty list when nothing is
    ''' due and Nothing after a logged exception.
    ''' </summary>
    Public Function GetEndServiceListByCentersn(sqlCon As IDbConnection, centerSn As Integer) As List(Of ClassFeeWeiXiu)
        Try
            ' The subquery takes each vehicle's latest wxDate among its wxType=2 records, so
            ' later records of other types do not hide it. Two records that share the latest
            ' date are both returned.
            Dim cmdStr As String = String.Format("SELECT   A.*, Vehicle.VehicleNO,vehicle.maintenancePeriod  
 FROM      feeWeiXiu AS A INNER JOIN
                _Grouping ON A.vehiclesn = _Grouping.VehicleSN INNER JOIN
                Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN
 WHERE   (A.wxDate =
                    (SELECT   MAX(wxDate) 
                     FROM      feeWeiXiu AS B
                     WHERE   (A.vehiclesn = vehiclesn) and wxType=2) and _Grouping.CenterSN={0}) and wxType=2 ", centerSn)
            Dim arrReturn As New List(Of ClassFeeWeiXiu)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassFeeWeiXiuManager_ GetEndServiceListByCentersn")
                While r.Read
                    Dim m As ClassFeeWeiXiu = GetClassFromReader(r)
                    If m IsNot Nothing Then
                        m.vehicleNo = r("vehicleNo")
                        ' maintenancePeriod is not part of GetClassFromReader's mapping, so it is
                        ' copied from the Vehicle column selected alongside A.*.
                        m.maintenancePeriod = r("maintenancePeriod")
                        arrReturn.Add(m)
                    End If
                End While
            End Using
            ' The due check adds maintenancePeriod minus one months to wxDate and compares the
            ' result with now, so a record appears one month before the full period ends. Example:
            ' with maintenancePeriod 6, a record is returned once its wxDate is five months or
            ' more in the past. With maintenancePeriod 1, it is returned as soon as its wxDate has
            ' passed.
            Dim lr As New List(Of ClassFeeWeiXiu)
            If arrReturn.Count > 0 Then
                lr = (From baoYao As ClassFeeWeiXiu In arrReturn
                      Where (DateAdd(DateInterval.Month, baoYao.maintenancePeriod - 1, baoYao.wxDate) <= Now)).ToList()
            End If
            Return lr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeWeiXiuManager_ GetEndServiceListByCentersn")
        End Try
        Return Nothing
    End Function
End Class
