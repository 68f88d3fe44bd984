' Stores and reads the rows of the feeYingYunZheng table, where each row ties a vehicle (by
' vehicleSn) to a receipt date, a yyz number, a period in months, a handler and a memo, and moves
' those rows to and from Excel with ClosedXML. ImportFromExcel resolves each sheet row's plate to
' a vehicle through ClassVehicleInfoManager, then saves it as an insert or an update, chosen by
' its sn column. ExportToExcel writes the same seven columns in the same order, sn included, so an
' exported sheet can be edited and imported again. Most operations come in pairs: the dbStr
' overload opens and disposes a connection and delegates to the IDbConnection overload, which
' builds the SQL text and runs it through ModuleSql. Query methods map rows with
' GetClassFromReader and copy in the plate from the joined Vehicle table, and GetEndServiceList
' filters a center's rows by computed end date. Exceptions are logged with ClassMyLog and become
' -1, Nothing or a string result rather than propagating.
Imports System.Text
Imports ClosedXML.Excel
Imports NetLibrary
Imports CommonDll

Partial Public Class ClassFeeYingYunZhengManager
    Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng)

#Region "导出到Excel"
    '加载Excel 文件到类列表，记录错误信息，并保存入库
    Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim vmanager As New ClassVehicleInfoManager
            Dim errStr As New System.Text.StringBuilder
            ' The stream must hold a workbook ClosedXML can open, otherwise the outer catch
            ' returns the exception message. Every worksheet is read, not just the first, and rows
            ' from all sheets go into one list before anything is saved.
            Dim wordbook As New XLWorkbook(sr)
            Dim infoList As New List(Of ClassFeeYingYunZheng)
            For Each ws As IXLWorksheet In wordbook.Worksheets
                ws.ColumnCount()
                ' i is the 1-based row counter used both to skip row 1 as the header and as the
                ' row number in error messages. It restarts at 1 for each worksheet, so messages
                ' from different sheets can repeat the same numbers.
                Dim i As Integer = 1
                For Each row As IXLRow In ws.Rows
                    ' exceli is the column cursor and starts at 1 on every row. Each field read
                    ' advances it by one, giving the column order plate, date, yyz number, period,
                    ' handler, memo, sn, which is the order ExportToExcel writes.
                    Dim exceli As Integer = 1
                    If i > 1 Then
                        Try
                            Dim info As New ClassFeeYingYunZheng
                            With info
                                .vehicleNo = Trim(row.Cell(exceli).Value)
                                ' A blank plate cell drops the row silently, with no message. The
                                ' explicit i += 1 is needed because Continue For skips the
                                ' increment at the end of the loop body, and the row numbers in
                                ' later messages would otherwise drift. The note row that
                                ' ExportToExcel writes has text in column 1, so it is not skipped
                                ' here; if it is left in, it reaches the lookup below and is
                                ' reported as an unknown plate.
                                If .vehicleNo.Length = 0 Then
                                    i += 1
                                    Continue For
                                End If

                                ' A plate with no matching vehicle is reported with its row number
                                ' and the row is dropped. The vehicle's serial number, not
                                ' anything in the sheet, is what links the saved record to a
                                ' vehicle.
                                Dim vinfo = vmanager.GetVehicleInfoByVno(.vehicleNo, sqlCon, False, False, -1)
                                If vinfo Is Nothing Then
                                    errStr.AppendFormat("第{0}行,{1}", i, .vehicleNo + "不存在")
                                    i += 1
                                    Continue For
                                End If

                                info.vehicleSn = vinfo.vehiclesn

                                exceli += 1
                                ' CDate and CInt throw on text they cannot convert, for example a
                                ' period cell holding "abc". The catch below then logs the error,
                                ' records the row number with the exception message and drops only
                                ' that row, so the rest of the sheet is still read.
                                .receiptDate = CDate(Trim(row.Cell(exceli).Value))

                                exceli += 1
                                .yyzNo = Trim(row.Cell(exceli).Value)

                                exceli += 1
                                ' CInt rounds a fractional text value to the nearest even integer,
                                ' so "12.5" becomes 12 and "13.5" becomes 14.
                                .receiptPeriod = CInt(Trim(row.Cell(exceli).Value))

                                exceli += 1
                                .batchMan = Trim(row.Cell(exceli).Value)

                                exceli += 1
                                .memo = Trim(row.Cell(exceli).Value)

                                exceli += 1
                                ' The sn cell selects the save path used later. Empty or
                                ' non-numeric text becomes -1, while "37" becomes 37; GetClassBySn
                                ' is then asked for that sn, and the row is updated if one is
                                ' found and inserted otherwise.
                                Dim snStr As String = Trim(row.Cell(exceli).Value)
                                If snStr.Length = 0 Then
                                    .sn = -1
                                ElseIf IsNumeric(snStr) Then
                                    .sn = CInt(snStr)
                                Else
                                    .sn = -1
                                End If
                                exceli += 1
                            End With
                            ' The record is added only when every cell converted without an
                            ' exception.
                            infoList.Add(info)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_  ImportFromExcel")
                            ' Messages are appended back to back with no separator between them,
                            ' each in the form 第n行 followed by the text.
                            errStr.AppendFormat("第{0}行,{1}", i, ex.Message)
                        End Try
                    End If
                    ' This advances the counter for the header row and for rows that were accepted
                    ' or failed in the catch; the early Continue For paths do their own increment.
                    i += 1
                Next
            Next

            ' Saving starts only after every sheet is parsed. Rows that failed are left out, but
            ' the valid rows are still saved, and a failed Insert or Update is reported with its
            ' plate.
            If Not infoList Is Nothing AndAlso infoList.Count > 0 Then
                For Each info In infoList
                    Dim ret As Integer
                    ' GetClassBySn returns Nothing when no row has the sn, when the joined vehicle
                    ' is missing, or when the lookup throws, and each of these cases leads to an
                    ' Insert. Insert does not write sn, so a new row never takes the sn value from
                    ' the sheet.
                    If GetClassBySn(sqlCon, info.sn) Is Nothing Then
                        ret = Insert(sqlCon, info)
                    Else
                        ret = Update(sqlCon, info)
                    End If
                    ' Only -1, which Insert and Update return when they catch an exception, counts
                    ' as a failure; any other return value is treated as saved.
                    If ret = -1 Then
                        errStr.AppendFormat("{0},{1}", info.vehicleNo, "保存失败")
                    End If
                Next
            End If
            ' An empty string means every row was accepted. Otherwise the row messages, each
            ' starting with its sheet row number or, for a failed save, its plate, follow the
            ' prefix. A failure outside the row
            ' loop returns the bare exception message.
            Dim err As String = errStr.ToString
            If err.Length > 0 Then
                err = "存在错误：" + err
            End If
            Return err
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    '导出类的列表到Excel
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, _
                                   centersn As Integer, _
                yyzBeginDate As Date, ByVal yyzEndDate As Date, yyzNo As String, vehicleNo As String) As String
        Try
            ' This overload owns the connection: it opens it, passes it on, and the Using block
            ' disposes it after the inner overload returns. An empty string is the only failure
            ' signal, both from here and from the inner overload.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, _
                                     centersn, _
                                     yyzBeginDate, yyzEndDate, yyzNo, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    '导出类的列表到Excel
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, _
                                   centersn As Integer, _
                yyzBeginDate As Date, ByVal yyzEndDate As Date, yyzNo As String, vehicleNo As String) As String
        Try
            Dim nowTime As Date = Now()
            Dim workbook As New XLWorkbook
            ' The sheet takes the pageHeader text as its name. A name ClosedXML rejects makes Add
            ' throw, which ends in the catch and returns an empty string.
            Dim worksheet = workbook.Worksheets.Add(pageHeader)
            worksheet.Name = pageHeader

            Dim cellj As Integer = 0
            Dim celli As Integer = 1
            cellj = 1
            ' Row 1 gets the seven captions, each placed through ExcelMergeESheet over a one-cell
            ' range whose start and end are the same cell. Their order must stay in step with the
            ' column order ImportFromExcel reads.
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "车牌号", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "营运证核准日期", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "营运证号", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "营运证核查周期", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "经办人", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "备注", 10, True, "")
            cellj += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(worksheet, celli, cellj, celli, cellj, "存储序号", 10, True, "")
            cellj += 1

            Dim cellColumn As Integer = 1
            ' Each of the seven columns is set to width 20, one column at a time.
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            worksheet.Columns(cellColumn, cellColumn).Width = 20
            cellColumn += 1
            ' Data starts on row 2, directly under the header row.
            celli += 1


            ' The same filters as GetListBy apply here. If the query fails and returns Nothing,
            ' the sheet still gets its header row and the note row and is saved.
            Dim tList As List(Of ClassFeeYingYunZheng) = GetListBy(sqlCon, centersn, yyzBeginDate, yyzEndDate, yyzNo, vehicleNo)
            If Not tList Is Nothing Then
                For Each tinfo As ClassFeeYingYunZheng In tList
                    cellj = 1
                    worksheet.Cell(celli, cellj).Value = Trim(tinfo.vehicleNo)
                    cellj += 1
                    ' Passing a Date to Trim converts it to text using the current culture, so the
                    ' date is written as a string, and ImportFromExcel parses it back with CDate.
                    worksheet.Cell(celli, cellj).Value = Trim(tinfo.receiptDate)
                    cellj += 1
                    worksheet.Cell(celli, cellj).Value = Trim(tinfo.yyzNo)
                    cellj += 1
                    worksheet.Cell(celli, cellj).Value = "'" + Trim(tinfo.receiptPeriod)
                    cellj += 1
                    worksheet.Cell(celli, cellj).Value = Trim(tinfo.batchMan)
                    cellj += 1
                    worksheet.Cell(celli, cellj).Value = Trim(tinfo.memo)
                    cellj += 1
                    ' The stored sn goes in the last column; ImportFromExcel reads it back to
                    ' decide between updating the existing row and inserting a new one.
                    worksheet.Cell(celli, cellj).Value = "'" + Trim(tinfo.sn)
                    cellj += 1
                    celli += 1
                Next
            End If
            ' The note goes in column 1 of the row after the last record. It tells users to keep
            ' existing sn values, leave sn empty for new rows, and delete this row before
            ' importing.
            worksheet.Cell(celli, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

            ' RangeUsed spans the header, the data and the note row, so the thick outer and thin
            ' inner borders cover all of them.
            worksheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            worksheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(worksheet, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The file name is joined to dirSaveTo with a backslash, and the full path is returned
            ' so the caller can find the saved file.
            Dim fileNameFull As String = dirSaveTo + "\" + fileName
            workbook.SaveAs(fileNameFull)
            Return fileNameFull
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_  ExportToExcel")
        End Try
        Return ""

    End Function
#End Region
#Region "数据库相关操作"
    ''' <summary>
    ''' The table has no plate column, so vehicleNo is left unset here and each query method fills
    ''' it from its joined Vehicle column. A missing column, or a DBNull that the property cannot
    ''' take, makes this throw; the row is then logged and Nothing is returned, and the list readers
    ''' skip Nothing results.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassFromReader
        Try
            Return New ClassFeeYingYunZheng With {
                        .yyzNo = r("yyzNo"),
                        .receiptDate = r("receiptDate"),
                        .memo = r("memo"),
                        .sn = r("sn"),
                        .createMan = r("createMan"),
                        .createDate = r("createDate"),
                        .vehicleSn = r("vehiclesn"),
                        .batchMan = r("batchMan"),
                        .receiptPeriod = r("receiptPeriod")
                        }

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetClassFromReader")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Text fields are trimmed and have single quotes doubled before they are formatted into the
    ''' SQL text; Trim turns Nothing into an empty string. vehicleSn, receiptPeriod and createMan
    ''' are written as bare numbers. createDate is set to the current time, and any value already in
    ''' t is ignored. Dates are formatted as text in the current culture, and the database must be
    ''' able to parse that text.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Insert
        Try
            With t
                Dim sqlStr As String = String.Format("INSERT INTO feeYingYunZheng
                (vehicleSn,  receiptDate,yyzNo, receiptPeriod, batchMan, memo, createDate, createMan)
 VALUES   ({0},'{1}','{2}',{3},'{4}', '{5}','{6}',{7})", _
                .vehicleSn, .receiptDate, Trim(.yyzNo).Replace("'", "''"), .receiptPeriod, Trim(.batchMan).Replace("'", "''"), Trim(.memo).Replace("'", "''"), Now, .createMan)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection for one Insert and returns -1 if the connection cannot be opened or
    ''' the insert fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Every column is rewritten for the row whose sn matches t.sn, and createDate is reset to the
    ''' current time on each save. If t.sn matches no row, nothing changes.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Update
        Try
            With t
                Dim sqlStr As String = String.Format("UPDATE  feeYingYunZheng
 SET         vehicleSn ={0}, receiptDate ='{1}', yyzNo ='{2}', receiptPeriod ={3}, createDate ='{4}', createMan ={5}, batchMan ='{6}',
memo ='{7}' where sn={8}", _
                .vehicleSn, .receiptDate, Trim(.yyzNo).Replace("'", "''"), .receiptPeriod, Now, .createMan, Trim(.batchMan).Replace("'", "''"), Trim(.memo).Replace("'", "''"), .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only t.sn is used; the other fields of t play no part in which row is deleted.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Delete
        Try
            Dim sqlStr As String = String.Format("delete from feeYingYunZheng where sn ={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Delete(dbStr As String, t As ClassFeeYingYunZheng) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ Delete")
        End Try
        Return -1
    End Function

    '删除车辆信息的同时需要删除其下的所有待删除项目
    Public Function DeleteByFlag(dbStr As String, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' One statement deletes all of the vehicle's records; the delete does not depend on group
    ''' membership.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).DeleteByFlag
        Try
            Dim sqlStr As String = String.Format("delete from feeYingYunZheng where vehiclesn ={0}", vehiclesn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    '根据VEHICLESN查找所有信息
    Public Function GetListByVehiclesn(dbStr As String, _
                                      vehiclesn As Integer) As List(Of ClassFeeYingYunZheng)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehiclesn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListByVehiclesn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByVehiclesn(sqlCon As IDbConnection, _
                        vehiclesn As Integer) As List(Of ClassFeeYingYunZheng)
        Try
            ' The inner joins return only records whose vehicle exists in Vehicle and has a
            ' _Grouping row. A vehicle with several _Grouping rows returns each record once per
            ' such row.
            Dim sqlStr As String = String.Format("SELECT   feeYingYunZheng.*,vehicle.VehicleNO 
FROM      feeYingYunZheng INNER JOIN
                Vehicle ON feeYingYunZheng.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeYingYunZheng.vehiclesn = {0})", vehiclesn)
            Dim tList As New List(Of ClassFeeYingYunZheng)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassFeeYingYunZhengManager_ GetListByVehiclesn")
                While r.Read
                    Dim tinfo As ClassFeeYingYunZheng = GetClassFromReader(r)
                    If Not tinfo Is Nothing Then
                        tinfo.vehicleNo = r("vehicleNo")
                        tList.Add(tinfo)
                    End If
                End While
            End Using
            Return tList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListByVehiclesn")
        End Try
        Return Nothing
    End Function

    '根据centersn查找所有信息
    Public Function GetListByFlag(dbStr As String, _
                                      centersn As Integer) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(sqlCon As IDbConnection, _
                                      centersn As Integer) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Try
            ' The center filter goes through _Grouping, so a record belongs to a center through
            ' its vehicle's group row, and a vehicle with no group row is never returned here.
            Dim sqlStr As String = String.Format("SELECT   feeYingYunZheng.*,vehicle.VehicleNO 
FROM      feeYingYunZheng INNER JOIN
                Vehicle ON feeYingYunZheng.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim tList As New List(Of ClassFeeYingYunZheng)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassFeeYingYunZhengManager_ GetListByCentersn")
                While r.Read
                    Dim tinfo As ClassFeeYingYunZheng = GetClassFromReader(r)
                    If Not tinfo Is Nothing Then
                        tinfo.vehicleNo = r("vehicleNo")
                        tList.Add(tinfo)
                    End If
                End While
            End Using
            Return tList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    '根据centersn,营运证日期,营运证号,车牌号 列出列表
    Public Function GetListBy(dbStr As String, _
                              centersn As Integer, yyzBeginDate As Date, ByVal yyzEndDate As Date, yyzNo As String, vehicleNo As String) As List(Of ClassFeeYingYunZheng)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, yyzBeginDate, yyzEndDate, yyzNo, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    '根据centersn,营运证日期,营运证号,车牌号 列出列表
    Public Function GetListBy(sqlCon As IDbConnection, _
                              centersn As Integer, yyzBeginDate As Date, ByVal yyzEndDate As Date, yyzNo As String, vehicleNo As String) As List(Of ClassFeeYingYunZheng)
        Try
            ' The WHERE clause is built from optional filters, joined with " and ", and added only
            ' if at least one filter is active. For example, centersn 5, yyzNo "A1", equal dates
            ' and an empty plate give the base query plus where  _Grouping.CenterSN=5  and
            ' feeYingYunZheng.yyzNo like '%A1%'.
            Dim sqlStr As String = String.Format("SELECT   feeYingYunZheng.*,vehicle.vehicleno 
FROM      feeYingYunZheng INNER JOIN
                Vehicle ON feeYingYunZheng.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")
            Dim selectList As New List(Of String)
            ' The date filter applies only when the begin date is strictly earlier than the end
            ' date; equal dates turn it off rather than selecting one day. BETWEEN includes both
            ' ends, and the dates are written as text in the current culture, including their time
            ' part.
            If yyzBeginDate < yyzEndDate Then
                selectList.Add(String.Format(" feeYingYunZheng.receiptDate between '{0}' and '{1}' ", yyzBeginDate, yyzEndDate))
            End If
            yyzNo = Trim(yyzNo)
            vehicleNo = Trim(vehicleNo)
            ' Passing -1 for centersn means no center filter.
            If centersn <> -1 Then
                selectList.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            End If
            If yyzNo.Length > 0 Then
                ' This is a substring match with single quotes doubled; % and _ typed by the user
                ' act as LIKE wildcards.
                selectList.Add(String.Format(" feeYingYunZheng.yyzNo like '%{0}%' ", yyzNo.Replace("'", "''")))
            End If
            If vehicleNo.Length > 0 Then
                selectList.Add(String.Format(" vehicle.VehicleNO like '%{0}%' ", vehicleNo.Replace("'", "''")))
            End If
            Dim selectStr = String.Join(" and ", selectList)
            If selectStr.Length > 0 Then
                sqlStr = String.Format("{0} where {1}", sqlStr, selectStr)
            End If
            Dim tList As New List(Of ClassFeeYingYunZheng)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassFeeYingYunZhengManager_ GetListBy")
                While r.Read
                    Dim tinfo As ClassFeeYingYunZheng = GetClassFromReader(r)
                    If Not tinfo Is Nothing Then
                        tinfo.vehicleNo = r("vehicleNo")
                        tList.Add(tinfo)
                    End If
                End While
            End Using
            Return tList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    '根据vehicleSn查找最近一条信息
    Public Function GetLastByVehicleSn(dbStr As String, vehicleSn As Integer) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Ordering by receiptDate descending with top 1 gives the record with the latest receipt date,
    ''' and the loop returns on the first row read. With no rows the method falls through to
    ''' Nothing; when two records share the latest date, either one may come back. Only Vehicle is
    ''' joined, so vehicles with no group row are still found.
    ''' </summary>
    Public Function GetLastByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Try
            Dim sqlStr As String = String.Format("SELECT top 1   feeYingYunZheng.*,Vehicle.VehicleNO 
FROM      feeYingYunZheng INNER JOIN
                Vehicle ON feeYingYunZheng.vehiclesn = Vehicle.VehicleSN
 WHERE   feeYingYunZheng.vehiclesn = {0} order by feeYingYunZheng.receiptDate desc ", vehicleSn)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassFeeYingYunZhengManager_ GetLastByVehicleSn")
                While r.Read
                    Dim tinfo As ClassFeeYingYunZheng = GetClassFromReader(r)
                    If Not tinfo Is Nothing Then
                        tinfo.vehicleNo = r("vehicleNo")
                    End If
                    Return tinfo
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    '根据sn 查找信息
    Public Function GetClassBySn(dbStr As String, _
                           sn As Integer) As ClassFeeYingYunZheng
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The loop returns the first row read, so at most one record comes back. A record whose
    ''' vehicle is missing from Vehicle is filtered out by the join and gives Nothing, just as an
    ''' unknown sn does.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, _
                           sn As Integer) As ClassFeeYingYunZheng
        Try
            Dim sqlstr As String = String.Format("SELECT feeYingYunZheng.*,Vehicle.VehicleNO 
FROM      feeYingYunZheng INNER JOIN
                Vehicle ON feeYingYunZheng.vehiclesn = Vehicle.VehicleSN
 WHERE   (feeYingYunZheng.sn = {0} )", sn)

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeYingYunZhengManager_ GetClassBySn")
                While r.Read
                    Dim feeinfo As ClassFeeYingYunZheng = GetClassFromReader(r)
                    If Not feeinfo Is Nothing Then
                        feeinfo.vehicleNo = r("vehicleNo")
                    End If
                    Return feeinfo
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
#End Region
#Region "获取到期提示列表"
    ''' <summary>
    ''' Wraps the connection-based overload in its own connection and returns Nothing on any
    ''' failure.
    ''' </summary>
    Public Function GetEndServiceList(dbStr As String, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeYingYunZheng)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceList(sqlCon, centersn, lastMonth)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function


    '获取营运证到期列表
    Public Function GetEndServiceList(sqlCon As IDbConnection, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeYingYunZheng)
        Try

            ' If GetListByCentersn fails and returns Nothing, the For Each below throws; the catch
            ' logs it and this method returns Nothing as well.
            Dim list As List(Of ClassFeeYingYunZheng) = GetListByCentersn(sqlCon, centersn)
            Dim newList As New List(Of ClassFeeYingYunZheng)
            For Each yyzInfo In list
                Dim endDate As Date
                ' The end date is the receipt date plus receiptPeriod months. DateAdd clamps to
                ' the end of the target month, so a receipt on day 31 plus one month lands on the
                ' last day of a shorter month.
                endDate = DateAdd(DateInterval.Month, yyzInfo.receiptPeriod, yyzInfo.receiptDate)
                ' A record is listed once now is within lastMonth months of its end date, and it
                ' stays listed after that date passes because there is no lower bound. For
                ' example, a period of 12 with lastMonth 2 lists the record from 10 months after
                ' receipt onward, and lastMonth 0 lists only records whose end date is now or in
                ' the past. Each record is judged on its own, so an older record for a vehicle is
                ' listed even when a newer one exists.
                If DateAdd(DateInterval.Month, 0 - lastMonth, endDate) <= Now() Then
                    newList.Add(yyzInfo)
                End If
            Next

            Return newList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunZhengManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function
#End Region
End Class
