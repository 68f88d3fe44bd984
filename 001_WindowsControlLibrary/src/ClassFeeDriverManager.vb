' Manages driver fee records in the feeDriver table: it reads them joined with their driver,
' writes and deletes them, and moves them to and from Excel workbooks with ClosedXML. Most
' operations come in pairs. The overload taking a connection string opens its own connection and
' delegates to the overload taking an open IDbConnection; it turns any exception into a log entry
' plus -1, Nothing or an empty string. Every read builds a ClassFeeDriver through
' GetClassFromReader and then replaces driverName with the joined driver's name. Export writes a
' header row, the rows from GetListBy and a closing note row in twelve columns. Import reads the
' same twelve-column layout by position, validates each row, and then uses GetClassBySn to choose
' between Insert and Update.
Imports System.Data.SqlClient
Imports System.Text
Imports ClosedXML.Excel
Imports NetLibrary
Imports CommonDll
Partial Public Class ClassFeeDriverManager
    Implements InterfaceSqlCommon(Of ClassFeeDriver)

    ''' <summary>
    ''' Parses every worksheet in the stream and skips row 1 of each as a header. It expects the
    ''' columns ExportToExcel writes: name, licence number, fee date, six fee amounts, creator, memo
    ''' and stored sequence number. Rows that fail validation are reported and left out; the rest
    ''' are saved only after all sheets are parsed. Returns an empty string when nothing failed, the
    ''' collected messages behind a fixed prefix otherwise, or a bare exception message if the
    ''' workbook cannot be processed at all.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            ' Used only to look up drivers by licence number, so each accepted row must name a
            ' licence that already exists in the database behind sqlCon.
            Dim managerDriver As New ClassDriverManager()
            Dim errStr As New StringBuilder
            Dim lst As New List(Of ClassFeeDriver)
            Using wb = New XLWorkbook(sr)

                For Each ws In wb.Worksheets '对于每一个工作表
                    ws.ColumnCount()
                    ' rowIndex counts rows of the current sheet from 1 and restarts for each
                    ' sheet; it is also the row number written into every error message.
                    Dim rowIndex = 1
                    For Each row In ws.Rows '对于工作表的每一行
                        ' columnIndex restarts at 1 for each row and is advanced after every
                        ' field, so the order of the reads below fixes which column feeds which
                        ' field.
                        Dim columnIndex = 1
                        If rowIndex > 1 Then
                            Try
                                Dim nt As ClassFeeDriver = New ClassFeeDriver()
                                With nt
                                    .driverName = Trim(row.Cell(columnIndex).Value)
                                    ' Each rejection increments rowIndex itself before Continue
                                    ' For, because Continue For skips the shared increment at the
                                    ' end of the loop; without it, every later message in the
                                    ' sheet would name the wrong row.
                                    If .driverName.Length = 0 Then
                                        errStr.AppendFormat("第{0}行姓名不能为空", rowIndex)
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    columnIndex += 1

                                    Dim driverZS = Trim(row.Cell(columnIndex).Value)
                                    If driverZS.Length = 0 Then
                                        ' The note row that ExportToExcel writes under the data
                                        ' has text in column 1 and nothing in column 2, so if it
                                        ' is left in the file it is rejected here rather than
                                        ' imported.
                                        errStr.AppendFormat("第{0}行驾驶证不能为空", rowIndex)
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    ' The licence number is only used for this lookup; only the
                                    ' driver's ID is kept on the record.
                                    Dim tmpDriver = managerDriver.GetDriverByDriverZhengShu(driverZS, sqlCon)
                                    If tmpDriver Is Nothing Then
                                        errStr.AppendFormat("第{0}行驾驶证不存在", rowIndex)
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    .driverID = tmpDriver.DriverID
                                    columnIndex += 1


                                    Dim strFeeDate As String = Trim(row.Cell(columnIndex).Value)
                                    If strFeeDate.Length = 0 Then
                                        errStr.AppendFormat("第{0}行日期不能为空", rowIndex)
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    ' IsDate follows the current culture's date rules, so the same
                                    ' text can pass or fail depending on the machine's regional
                                    ' settings.
                                    If Not IsDate(strFeeDate) Then
                                        errStr.AppendFormat("第{0}行日期格式不对", rowIndex)
                                        rowIndex += 1
                                        Continue For
                                    End If
                                    .feeDate = strFeeDate
                                    columnIndex += 1

                                    ' The fee amounts are not validated: the trimmed text is
                                    ' assigned as it stands, and if an assignment throws, the
                                    ' Catch below records the row with the exception message.
                                    .salary = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    .travelFee = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    .phoneFee = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    .bxFee = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    .bonus = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    .otherFee = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    ' The creator column (column 10) is never read; createMan
                                    ' always comes from the centersn argument. columnIndex is
                                    ' still advanced so that memo and sequence number stay at
                                    ' columns 11 and 12.
                                    .createMan = centersn
                                    columnIndex += 1

                                    .memo = Trim(row.Cell(columnIndex).Value)
                                    columnIndex += 1

                                    ' The sequence number later decides between update and insert.
                                    ' Empty or non-numeric text becomes -1. For example, a row
                                    ' exported with sn 57 keeps "57" and later overwrites record
                                    ' 57, while a newly typed row left blank gets -1 and is
                                    ' inserted unless a record with sn -1 is found.
                                    Dim strSn As String = Trim(row.Cell(columnIndex).Value)
                                    If strSn.Length = 0 Then
                                        .sn = -1
                                    Else
                                        If IsNumeric(strSn) Then
                                            .sn = strSn
                                        Else
                                            .sn = -1
                                        End If
                                    End If
                                    columnIndex += 1

                                End With
                                lst.Add(nt)
                            Catch ex As Exception
                                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_  ImportFromExcel")
                                errStr.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)
                            End Try
                        End If
                        rowIndex += 1
                    Next
                Next
            End Using
            ' Writes start only after every sheet is parsed. Insert and Update log their own
            ' failures and return -1. Such a failed write is added to the returned message.
            If Not lst Is Nothing AndAlso lst.Count > 0 Then
                For Each t In lst
                    Dim ret As Integer
                    ' GetClassBySn returns Nothing for sn -1 and for any sn with no fee row joined
                    ' to a driver, and the record is then inserted as new. Otherwise every column
                    ' of the existing record is overwritten.
                    If GetClassBySn(sqlCon, t.sn) Is Nothing Then
                        ret = Insert(sqlCon, t)
                    Else
                        ret = Update(sqlCon, t)
                    End If
                    ' Insert and Update return the affected row count, so 0 (Update matched no
                    ' row) counts as a failure just like -1.
                    If ret <= 0 Then
                        errStr.AppendFormat("{0}({1})保存失败", t.driverName, t.feeDate)
                    End If
                Next
            End If
            Dim msg = errStr.ToString
            If msg.Length > 0 Then
                msg = "存在错误：" & msg
            End If
            Return msg
        Catch ex As Exception
            ' Reached when the stream cannot be opened as a workbook or the loop fails outside the
            ' per-row handler; the row messages gathered so far are dropped.
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; returns the saved file path, or an empty string
    ''' after logging a failure.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, BeginDate As DateTime, EndDate As DateTime, driverName As String, orgCode As String) As String
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return ExportToExcel(sqlConnect, pageHeader, dirSaveTo, fileName, centersn, BeginDate, EndDate, driverName, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds one sheet named pageHeader, fills it from GetListBy with the same filters, adds a
    ''' note row and saves to dirSaveTo\fileName, returning that path or an empty string on failure.
    ''' ImportFromExcel reads by position, so the column order here must stay in step with it.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, BeginDate As DateTime, EndDate As DateTime, driverName As String, orgCode As String) As String
        Try
            Using wb = New XLWorkbook()
                Dim ws As IXLWorksheet
                ws = wb.Worksheets.Add(pageHeader)
                ws.Name = pageHeader
                Dim columnIndex As Integer = 0
                Dim RowIndex As Integer = 1
                '构建表头
                columnIndex = 1
                ' Each header is written as a range whose start and end are the same cell, in row
                ' 1.
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "姓名", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "驾驶证", 10)
                columnIndex += 1

                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "费用日期", 10)
                columnIndex += 1

                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "工资", 10)
                columnIndex += 1

                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "出差补助", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "通信补助", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "保险", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "奖金", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "其它费用", 10)
                columnIndex += 1
                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "创建人", 10)
                columnIndex += 1

                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "备注", 10)
                columnIndex += 1

                ExcelMergeESheet(ws, RowIndex, columnIndex, RowIndex, columnIndex, "存储序号", 10)
                columnIndex += 1

                ' Sets all twelve data columns to width 20; columnIndex restarts at 1 for this
                ' pass.
                columnIndex = 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1
                ws.Columns(columnIndex, columnIndex).Width = 20
                columnIndex += 1

                ' Data starts at row 2, the first row ImportFromExcel treats as data.
                RowIndex += 1
                '/////////构建数据表
                Dim lst = GetListBy(sqlCon, centersn, BeginDate, EndDate, driverName, orgCode)
                ' GetListBy returns Nothing on error and an empty list when no record matches; in
                ' both cases the sheet holds only the header and the note row.
                If Not lst Is Nothing Then
                    For Each t In lst
                        columnIndex = 1

                        ws.Cell(RowIndex, columnIndex).Value = Trim(t.driverName)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = Trim(t.driverZhengShu)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = Trim(t.feeDate)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.salary)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.travelFee)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.phoneFee)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.bxFee)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.bonus)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.otherFee)
                        columnIndex += 1
                        ' Written for reference only; ImportFromExcel skips this column and sets
                        ' createMan from its own argument.
                        ws.Cell(RowIndex, columnIndex).Value = Trim(t.createMan)
                        columnIndex += 1
                        ws.Cell(RowIndex, columnIndex).Value = Trim(t.memo)
                        columnIndex += 1

                        ' Exporting the sequence number lets a re-import find the same record
                        ' through GetClassBySn and update it instead of inserting a copy.
                        ws.Cell(RowIndex, columnIndex).Value = "'" & Trim(t.sn)

                        columnIndex += 1

                        RowIndex += 1
                    Next
                End If

                ' Placed directly under the last data row; it warns that stored sequence numbers
                ' must not be changed, must be kept when editing and left blank when adding, and
                ' that this row must be deleted before importing.
                ws.Cell(RowIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

                ' RangeUsed is taken after the note row is written, so the borders cover the
                ' header, the data and the note.
                ws.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
                ws.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin

                ' Colours part of the header row with Periwinkle through
                ' ExcelSetCellBackGroundESheet.
                ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)


                Dim savName As String = dirSaveTo & "\" & fileName
                wb.SaveAs(savName)
                Return savName
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Maps columns by name. Any missing column or value that cannot be converted throws, is logged
    ''' and yields Nothing; the list loops skip Nothing and the single-record readers return it. The
    ''' callers select feeDriver.* and driver.* together, so a name such as driverName can occur
    ''' more than once and the reader returns the first match. That is why every caller reassigns
    ''' driverName from the oriDriverName alias.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeDriver Implements InterfaceSqlCommon(Of ClassFeeDriver).GetClassFromReader
        Try
            Return New ClassFeeDriver With {
    .salary = r.Item("salary"),
    .feeDate = r.Item("feeDate"),
    .memo = r.Item("memo"),
    .sn = r.Item("sn"),
    .createDate = r.Item("createDate"),
    .createMan = r.Item("createMan"),
    .travelFee = r.Item("travelFee"),
    .bonus = r.Item("bonus"),
    .bxFee = r.Item("bxFee"),
    .driverID = r.Item("driverID"),
    .driverName = r.Item("driverName"),
    .otherFee = r.Item("otherFee"),
    .phoneFee = r.Item("phoneFee"),
    .driverZhengShu = r.Item("driverZhengShu")
}
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Insert

        Try
            With t
                Dim sql = "INSERT INTO feeDriver
                (driverID, driverName, salary, travelFee, phoneFee, 
bxFee, bonus, otherFee, feeDate, memo, 
createDate, createMan)
VALUES   (@p0,@p1,@p2,@p3,@p4,
@p5,@p6,@p7,@p8,@p9,
@p10,@p11)"


                Return ExecuteWithParameters(sqlCon, sql, .driverID, Trim(.driverName), .salary, .travelFee, .phoneFee, .bxFee, .bonus, .otherFee, .feeDate, Trim(.memo), Now(), .createMan)

            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection for a single insert and closes it when done; -1 covers both
    ''' connection and insert failures.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Insert
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return Insert(sqlConnect, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Update
        Try
            With t


                Dim sql = "UPDATE  feeDriver
 SET driverID =@p0, driverName =@p1, salary =@p2, travelFee =@p3, phoneFee =@p4, 
 bxFee =@p5, bonus =@p6, otherFee =@p7, feeDate =@p8, memo =@p9, 
                createDate =@p10, createMan =@p11 where sn=@p12"


                Return ExecuteWithParameters(sqlCon, sql, .driverID, Trim(.driverName), .salary, .travelFee, .phoneFee, .bxFee, .bonus, .otherFee, .feeDate, Trim(.memo), Now(), .createMan, .sn)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Update")
        End Try
        Return -1
    End Function
    Private Shared Function ExecuteWithParameters(sqlCon As IDbConnection, sql As String, ParamArray values() As Object) As Integer
        Using cmd = sqlCon.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To values.Length - 1
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@p" & i
                p.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(p)
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
    Public Function Update(dbStr As String, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Update
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return Update(sqlConnect, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes the single record with this sn and returns what SqlExecuteNonQuery reports, or -1
    ''' after logging.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Delete
        Try
            Dim sql = String.Format("delete from feeDriver where sn ={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection for a single delete; -1 covers both connection and delete failures.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassFeeDriver) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).Delete
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return Delete(sqlConnect, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' For this type, the interface's DeleteByFlag flag is a driver ID, so this removes every fee
    ''' record of one driver.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).DeleteByFlag
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return DeleteBydriverID(sqlConnect, driverID)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches on driverID alone, so it removes all of that driver's fee records, whatever their
    ''' dates.
    ''' </summary>
    Public Function DeleteBydriverID(sqlCon As IDbConnection, driverID As Integer) As Integer
        Try
            Dim sql = String.Format("delete from feeDriver where driverID ={0}", driverID)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The connection overload of DeleteByFlag is private and reachable only through the interface;
    ''' it has the same effect as DeleteBydriverID.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriver).DeleteByFlag
        Return DeleteBydriverID(sqlCon, driverID)
    End Function
    Public Function GetListBydriverID(dbStr As String, driverID As Integer) As List(Of ClassFeeDriver)
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return GetListBydriverID(sqlConnect, driverID)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The inner join leaves out fee rows whose driverID has no driver row. Returns an empty list
    ''' when nothing matches and Nothing only after an exception.
    ''' </summary>
    Public Function GetListBydriverID(sqlCon As IDbConnection, driverID As Integer) As List(Of ClassFeeDriver)
        Try
            Dim sql = String.Format("SELECT feeDriver.*,driver.driverName as oriDriverName,driver.*  
FROM      feeDriver INNER JOIN
                driver ON feeDriver.driverID = driver.driverID 
WHERE   (feeDriver.driverID = {0})", driverID)
            Dim lst As New List(Of ClassFeeDriver)
            Using reader = SqlGetReader(sqlCon, sql, "ClassFeeDriverManager_ GetListBydriverID")
                While reader.Read
                    Dim nc = GetClassFromReader(reader)
                    If Not nc Is Nothing Then
                        nc.driverName = reader.Item("oriDriverName")
                        lst.Add(nc)
                    End If
                End While
            End Using
            Return lst
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' For this type, the interface's GetListByFlag flag is a center number, matched against the
    ''' driver's CenterSN.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeDriver) Implements InterfaceSqlCommon(Of ClassFeeDriver).GetListByFlag
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return GetListByCentersn(sqlConnect, centersn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters by the driver's CenterSN, not by the record's createMan, so records of that center's
    ''' drivers are returned whoever created them.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeDriver)
        Try
            Dim sql = String.Format("SELECT   feeDriver.*,driver.driverName as oriDriverName,driver.*  
FROM      feeDriver INNER JOIN
                driver ON feeDriver.driverID = driver.driverID 
WHERE   (driver.CenterSN = {0})", centersn)
            Dim lst As New List(Of ClassFeeDriver)
            Using reader = SqlGetReader(sqlCon, sql, "ClassFeeDriverManager_ GetListByCentersn")
                While reader.Read
                    Dim nc = GetClassFromReader(reader)
                    If Not nc Is Nothing Then
                        nc.driverName = reader.Item("oriDriverName")
                        lst.Add(nc)
                    End If
                End While
            End Using
            Return lst
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reachable only through the interface; same result as GetListByCentersn.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeDriver) Implements InterfaceSqlCommon(Of ClassFeeDriver).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    Public Function GetListBy(dbStr As String, centersn As Integer, BeginDate As DateTime, EndDate As DateTime, driverName As String, orgCode As String) As List(Of ClassFeeDriver)
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return GetListBy(sqlConnect, centersn, BeginDate, EndDate, driverName, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The orgCode condition is always applied, with single quotes doubled, and optional conditions
    ''' are appended after it. The UserInfo join yields one result row for each UserInfo row whose
    ''' Centersn and orgCode match. Returns an empty list when nothing matches and Nothing after an
    ''' exception.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, BeginDate As DateTime, EndDate As DateTime, driverName As String, orgCode As String) As List(Of ClassFeeDriver)
        Try
            Dim sql = String.Format("SELECT   feeDriver.*,driver.driverName as oriDriverName,driver.*  
FROM      feeDriver INNER JOIN
                driver ON feeDriver.driverID = driver.driverID  INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn
 where UserInfo.orgCode='{0}' ", Replace(orgCode, "'", "''"))
            Dim lstwhere As New List(Of String)
            ' The date range applies only when BeginDate is strictly earlier than EndDate; equal
            ' or reversed dates leave dates unrestricted. BETWEEN includes both ends, and the
            ' dates are formatted with the current culture.
            If BeginDate < EndDate Then
                lstwhere.Add(String.Format(" feeDriver.feeDate between '{0}' and '{1}' ", BeginDate, EndDate))
            End If

            ' VB's Trim turns Nothing into an empty string, so a Nothing name simply adds no name
            ' filter.
            driverName = Trim(driverName)
            ' -1 means every center.
            If centersn <> -1 Then
                lstwhere.Add(String.Format(" driver.CenterSN={0} ", centersn))
            End If

            If driverName.Length > 0 Then
                lstwhere.Add(String.Format(" driver.driverName like '%{0}%' ", Replace(driverName, "'", "''")))
            End If

            ' Example: centersn 3 and name "Li" with no date range give "... where
            ' UserInfo.orgCode='X'  and  driver.CenterSN=3  and  driver.driverName like '%Li%' ".
            Dim strWhere As String = String.Join(" and ", lstwhere)
            If strWhere.Length > 0 Then
                sql = String.Format("{0} and {1}", sql, strWhere)
            End If

            Dim lst As New List(Of ClassFeeDriver)

            Using reader = SqlGetReader(sqlCon, sql, "ClassFeeDriverManager_ GetListBy")
                While reader.Read
                    Dim nc = GetClassFromReader(reader)
                    If Not nc Is Nothing Then
                        nc.driverName = reader.Item("oriDriverName")
                        lst.Add(nc)
                    End If
                End While
            End Using
            Return lst
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetLastBydriverID(dbStr As String, driverID As Integer) As ClassFeeDriver Implements InterfaceSqlCommon(Of ClassFeeDriver).GetClassByFlag
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return GetLastBydriverID(sqlConnect, driverID)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Takes the record with the newest createDate. Because Update also restamps createDate, this
    ''' is the most recently inserted or updated record, not necessarily the newest fee date.
    ''' Returns from inside the loop on the first row, or Nothing when there is none.
    ''' </summary>
    Public Function GetLastBydriverID(sqlCon As IDbConnection, driverID As Integer) As ClassFeeDriver Implements InterfaceSqlCommon(Of ClassFeeDriver).GetClassByFlag
        Try
            Dim sql = String.Format("SELECT top 1   feeDriver.*,driver.driverName as oriDriverName ,driver.*  
FROM      feeDriver INNER JOIN
                driver ON feeDriver.driverID = driver.driverID
 WHERE   feeDriver.driverID = {0} order by feeDriver.createDate desc ", driverID)
            Using reader = SqlGetReader(sqlCon, sql, "ClassFeeDriverManager_ GetLastBydriverID")
                While reader.Read
                    Dim nc = GetClassFromReader(reader)
                    If Not nc Is Nothing Then
                        nc.driverName = reader.Item("oriDriverName")
                    End If
                    Return nc
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeDriver
        Try
            Using sqlConnect = GetIDbConntion(dbStr)
                sqlConnect.Open()
                Return GetClassBySn(sqlConnect, sn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' ImportFromExcel uses this to choose between update and insert. A fee row whose driver row is
    ''' gone is excluded by the inner join and also gives Nothing. Only the first row read is used.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeDriver
        Try
            Dim sql = String.Format("SELECT feeDriver.*,driver.driverName as oriDriverName,driver.*    
FROM      feeDriver INNER JOIN
                driver ON feeDriver.driverID = driver.driverID
 WHERE   (feeDriver.sn = {0} )", sn)

            Using reader = SqlGetReader(sqlCon, sql, "ClassFeeDriverManager_ GetClassBySn")
                While reader.Read
                    Dim nc = GetClassFromReader(reader)
                    If Not nc Is Nothing Then
                        nc.driverName = reader.Item("oriDriverName")
                    End If
                    Return nc
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

End Class
