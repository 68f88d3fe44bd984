' Imports vehicle annual-inspection fee records from an Excel workbook and exports them to one,
' and reads and writes the feeNianJian table. ImportFromExcel and ExportToExcel share a
' nine-column layout: plate number, inspection date, inspection company, inspection fee, other
' fees, report, handler, memo and stored sequence number. Import parses every row first, then uses
' GetClassBySn to choose between Insert and Update for each parsed record. Most public operations
' come in pairs: a connection-string overload opens a connection, delegates to the IDbConnection
' overload and disposes it. Failures are logged and reported as -1, Nothing or an empty string
' rather than thrown.
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleExcel
Imports CommonDll
Imports ClosedXML.Excel

''' <summary>
''' Data access for inspection fee records through InterfaceSqlCommon(Of ClassFeeNianJian); some
''' interface members map to vehicle or center filters.
''' </summary>
Public Class ClassFeeNianJianManager
    Implements InterfaceSqlCommon(Of ClassFeeNianJian)

    ''' <summary>
    ''' Reads every worksheet of the workbook in sr and saves each usable row. It returns an empty
    ''' string when no problem was recorded; otherwise it returns the collected messages behind a
    ''' fixed prefix. The centersn argument is stored as each record's creator. Row messages are
    ''' appended without separators, so several problems run together in one string.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As System.IO.MemoryStream,
                                    ByVal sqlCon As IDbConnection,
                                    ByVal centersn As Integer) As String

        Try
            Dim m2 As New ClassVehicleInfoManager
            Dim sb As New System.Text.StringBuilder
            ' The workbook is read from the memory stream, and all of its worksheets are processed
            ' in order with the same column layout.
            Dim xlBook = New ClosedXML.Excel.XLWorkbook(sr)
            Dim infoplist As New List(Of ClassFeeNianJian)
            For Each xlSheet As ClosedXML.Excel.IXLWorksheet In xlBook.Worksheets
                xlSheet.ColumnCount()
                ' intRow is the 1-based sheet row used in messages. Row 1 is treated as the header
                ' and skipped, matching the header row that ExportToExcel writes.
                Dim intRow As Integer = 1
                For Each xlR As ClosedXML.Excel.IXLRow In xlSheet.Rows()
                    ' intC is a column cursor reset to 1 for each row. It steps through the same
                    ' nine columns, in the same order, that ExportToExcel writes.
                    Dim intC As Integer = 1
                    If intRow > 1 Then
                        Try
                            Dim m As New ClassFeeNianJian
                            With m
                                .createMan = centersn

                                .vehicleNo = Trim(xlR.Cell(intC).Value)
                                ' A row with a blank first cell is skipped without a message.
                                ' intRow is advanced here because Continue For jumps past the
                                ' increment at the end of the loop body.
                                If .vehicleNo.Length = 0 Then
                                    intRow += 1
                                    Continue For
                                End If
                                ' Each plate number is looked up in the vehicle data on the same
                                ' connection, and the found vehicle's number becomes the record's
                                ' vehicleSn.
                                Dim vehicleInfo As ClassVehicleInfo =
                                    m2.GetVehicleInfoByVno(.vehicleNo, sqlCon, False, False, -1)
                                ' An unknown plate adds a message with the row number and the
                                ' plate, and the row is not kept. This also applies to the note
                                ' row that ExportToExcel writes after the data if it was not
                                ' deleted, because its text is read as a plate number.
                                If vehicleInfo Is Nothing Then
                                    sb.AppendFormat("第{0}行,{1}", intRow, .vehicleNo + "不存在")
                                    intRow += 1
                                    Continue For
                                Else
                                    m.vehicleSn = vehicleInfo.vehiclesn
                                End If
                                intC += 1

                                ' Cell text is trimmed and assigned directly. Any exception raised
                                ' while filling the record is caught below, and that row is
                                ' reported instead of saved.
                                .njDate = Trim(xlR.Cell(intC).Value)
                                intC += 1

                                .njCompany = Trim(xlR.Cell(intC).Value)
                                intC += 1

                                .njFee = Trim(xlR.Cell(intC).Value)
                                intC += 1
                                .otherFee = Trim(xlR.Cell(intC).Value)
                                intC += 1
                                .njReport = Trim(xlR.Cell(intC).Value)
                                intC += 1
                                .batchMan = Trim(xlR.Cell(intC).Value)
                                intC += 1
                                .memo = Trim(xlR.Cell(intC).Value)
                                intC += 1
                                ' The last column carries the record's existing sequence number. A
                                ' blank or non-numeric cell gives -1, so the record is treated as
                                ' new unless a record with sn -1 exists. For example, "15" gives
                                ' sn 15, and the save phase then updates record 15 if it exists.
                                Dim sn As String = Trim(xlR.Cell(intC).Value)
                                If sn.Length = 0 Then
                                    .sn = -1
                                ElseIf IsNumeric(sn) Then
                                    .sn = sn
                                Else
                                    .sn = -1
                                End If
                                intC += 1
                            End With
                            ' The record is added only after every column was read without an
                            ' exception, so a partly filled record is never saved.
                            infoplist.Add(m)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_  ImportFromExcel")
                            ' The failing row's number and the exception message are added to the
                            ' result. The loop then continues with the next row.
                            sb.AppendFormat("第{0}行,{1}", intRow, ex.Message)
                        End Try
                    End If
                    ' Each row that is not skipped by Continue For is counted here exactly once,
                    ' so the row numbers in messages match the sheet's rows.
                    intRow += 1
                Next
            Next
            If Not (infoplist Is Nothing) Then
                If infoplist.Count > 0 Then
                    ' Nothing is written until every sheet has been read. Insert and Update catch
                    ' and log their own failures and return -1, and such a row is named in the
                    ' returned message.
                    For Each m As ClassFeeNianJian In infoplist
                        ' A numeric sequence number that matches an existing record leads to an
                        ' Update of that record. Otherwise the record is inserted, and Insert does
                        ' not write the sheet's number, because sn is not in its column list.
                        Dim m0 As ClassFeeNianJian = GetClassBySn(sqlCon, m.sn)
                        If m0 Is Nothing Then
                            If Insert(sqlCon, m) < 0 Then sb.AppendFormat("{0},{1}", m.vehicleNo, "保存失败")
                        Else
                            If Update(sqlCon, m) < 0 Then sb.AppendFormat("{0},{1}", m.vehicleNo, "保存失败")
                        End If
                    Next

                End If
            End If
            ' An empty builder means every row was either saved or silently skipped for a blank
            ' plate.
            Dim allErr As String = sb.ToString
            If allErr.Length > 0 Then
                allErr = "存在错误：" + allErr
            End If
            Return allErr
        Catch ex As Exception
            ' Failures outside the per-row handler, such as a workbook that cannot be opened or an
            ' error during the save loop, return only the exception text without the prefix.
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens its own connection from dbStr and delegates to the connection overload. An empty
    ''' string is returned when either level fails.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String,
                                  ByVal pageHeader As String,
                                  ByVal dirSaveTo As String,
                                  ByVal fileName As String,
                                  ByVal centersn As Integer,
                                  ByVal njBeginDate As Date,
                                  ByVal njEndDate As Date,
                                  ByVal njCompany As String,
                                  ByVal vehicleNo As String) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader,
                              dirSaveTo, fileName, centersn, njBeginDate, njEndDate, njCompany, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Writes a header row, one row per record from GetListBy and a closing note row, then saves
    ''' the workbook. It returns the full saved path, or an empty string when an exception was
    ''' logged.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection,
                                  ByVal pageHeader As String,
                                  ByVal dirSaveTo As String,
                                  ByVal fileName As String,
                                  ByVal centersn As Integer,
                                  ByVal njBeginDate As Date,
                                  ByVal njEndDate As Date, ByVal njCompany As String, ByVal vehicleNo As String) As String
        Try
            Dim dt As Date = Now
            Dim xlBook As New ClosedXML.Excel.XLWorkbook
            ' The worksheet is named from pageHeader, so that text must be a valid sheet name or
            ' the export fails into the catch.
            Dim xlSheet As ClosedXML.Excel.IXLWorksheet = xlBook.Worksheets.Add(pageHeader)
            xlSheet.Name = pageHeader
            Dim cR As Integer = 0
            Dim rR As Integer = 1
            ' The header row is row 1, and its nine titles are written into columns 1 to 9 in the
            ' order that ImportFromExcel reads them.
            cR = 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "车牌号", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "年检日期", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "年检单位", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "年检费", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "其它费用", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "检测报告", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "经办人", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "备注", 10, True, "")
            cR += 1
            ExcelMergeESheet(xlSheet, rR, cR, rR, cR, "存储序号", 10, True, "")
            cR += 1

            ' All nine columns get the same width of 20.
            cR = 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1
            xlSheet.Columns(cR, cR).Width = 20
            cR += 1

            ' Data starts on row 2, directly below the header.
            rR += 1

            ' The filters follow GetListBy's rules: centersn -1, blank text or a begin date that
            ' is not earlier than the end date switch the matching filter off.
            Dim reports = GetListBy(sqlCon, centersn, njBeginDate, njEndDate, njCompany, vehicleNo)
            If Not (reports Is Nothing) Then
                For Each r As ClassFeeNianJian In reports
                    cR = 1
                    ' Each record fills columns 1 to 9 in import order. The last column holds sn,
                    ' which lets a re-import update the same record instead of inserting a new
                    ' one.
                    xlSheet.Cell(rR, cR).Value = Trim(r.vehicleNo)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = Trim(r.njDate)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = Trim(r.njCompany)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = "'" + Trim(r.njFee)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = "'" + Trim(r.otherFee)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = Trim(r.njReport)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = Trim(r.batchMan)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = Trim(r.memo)
                    cR += 1
                    xlSheet.Cell(rR, cR).Value = "'" + Trim(r.sn)
                    cR += 1

                    rR += 1

                Next
            End If

            ' After the loop rR points one row past the last record, so the instruction note lands
            ' directly under the data, or on row 2 when nothing was found.
            xlSheet.Cell(rR, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
            ' The used range covers the header, the data and the note row, so all of them get the
            ' thick outside border and the thin inside borders.
            xlSheet.RangeUsed.Style.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thick
            xlSheet.RangeUsed.Style.Border.InsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(xlSheet, 1, 1, 1, 2, ClosedXML.Excel.XLColor.Periwinkle)

            ' The path is dirSaveTo and fileName joined with a backslash. The same string is
            ' returned so the caller can locate the file.
            Dim resultFileName As String = dirSaveTo + "\" + fileName
            xlBook.SaveAs(resultFileName)
            Return resultFileName

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Adds a named parameter to cmd. A Nothing value is stored as DBNull. Strings passed through
    ''' Trim are never Nothing, because VB's Trim turns Nothing into an empty string.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Maps one reader row to a record by column name. If any column is missing or cannot be
    ''' converted, for example a NULL read through CStr or CDate, the error is logged and Nothing is
    ''' returned. The list readers then drop that row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeNianJian _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetClassFromReader
        Try

            Dim m As New ClassFeeNianJian()
            With m
                .njCompany = CStr(r("njCompany"))
                .njDate = CDate(r("njDate"))
                .memo = CStr(r("memo"))
                .otherFee = CDec(r("otherFee"))

                ' vehicleNo is not read here; callers fill it from the joined Vehicle column.
                .sn = CInt(r("sn"))
                .createMan = CInt(r("createMan"))
                .createDate = CDate(r("createDate"))
                .vehicleSn = CInt(r("vehiclesn"))
                .batchMan = CStr(r("batchMan"))
                .njFee = CDec(r("njFee"))
                .njReport = CStr(r("njReport"))

            End With
            Return m
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts one record and returns the affected row count from ExecuteNonQuery, or -1 after
    ''' logging an exception.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeNianJian) As Integer _
        implements Interfacesqlcommon(of classfeenianjian).insert
        Try


            Dim m As classfeenianjian = t

            ' sn is not among the inserted columns, so the record's sn value plays no part in an
            ' insert.
            Dim sqlStr As String = "INSERT INTO feeNianJian
                (vehicleSn, njDate, njCompany, njFee, otherFee, 
 njReport, createDate, createMan, batchMan, memo)
 VALUES   (@vehicleSn,@njDate,@njCompany,@njFee,@otherFee,
 @njReport,@createDate,@createMan,@batchMan,@memo)"

            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlStr
                AddParameter(cmd, "@vehicleSn", m.vehicleSn)
                AddParameter(cmd, "@njDate", m.njDate)
                AddParameter(cmd, "@njCompany", Trim(m.njCompany))
                AddParameter(cmd, "@njFee", m.njFee)
                AddParameter(cmd, "@otherFee", m.otherFee)
                AddParameter(cmd, "@njReport", Trim(m.njReport))
                ' createDate always takes the current time rather than the record's own value.
                AddParameter(cmd, "@createDate", Now)
                AddParameter(cmd, "@createMan", m.createMan)
                AddParameter(cmd, "@batchMan", Trim(m.batchMan))
                AddParameter(cmd, "@memo", Trim(m.memo))
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Connection-string form: opens a connection, calls the connection overload and disposes the
    ''' connection. Connection failures also yield -1.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassFeeNianJian) As Integer _
  Implements InterfaceSqlCommon(Of ClassFeeNianJian).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every stored column of the record whose sn matches. It returns the affected row
    ''' count, which is 0 when no record has that sn, or -1 after logging an exception.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeNianJian) As Integer _
        implements Interfacesqlcommon(of classfeenianjian).update
        Try


            Dim m As classfeenianjian = t

            Dim sqlStr As String = "UPDATE  feeNianJian
 SET         vehicleSn =@vehicleSn, njDate =@njDate, njCompany =@njCompany, njFee =@njFee, otherFee =@otherFee, 
 njReport =@njReport, createDate =@createDate, createMan =@createMan, batchMan =@batchMan, memo =@memo where sn=@sn"


            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlStr
                AddParameter(cmd, "@vehicleSn", m.vehicleSn)
                AddParameter(cmd, "@njDate", m.njDate)
                AddParameter(cmd, "@njCompany", Trim(m.njCompany))
                AddParameter(cmd, "@njFee", m.njFee)
                AddParameter(cmd, "@otherFee", m.otherFee)
                AddParameter(cmd, "@njReport", Trim(m.njReport))
                ' createDate is set to the current time here too, so after an update it holds the
                ' time of the last save.
                AddParameter(cmd, "@createDate", Now)
                AddParameter(cmd, "@createMan", m.createMan)
                AddParameter(cmd, "@batchMan", Trim(m.batchMan))
                AddParameter(cmd, "@memo", Trim(m.memo))
                AddParameter(cmd, "@sn", m.sn)
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassFeeNianJian) As Integer _
Implements InterfaceSqlCommon(Of ClassFeeNianJian).Update

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Deletes the single record with the given sn and returns SqlExecuteNonQuery's result, or -1
    ''' after logging an exception.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeNianJian) As Integer _
        implements Interfacesqlcommon(of classfeenianjian).delete


        Try

            Dim m As ClassFeeNianJian = t

            Dim sqlStr As String = String.Format("delete from feeNianJian where sn ={0}",
                                                  m.sn)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of Delete, with the same -1 result on any failure.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassFeeNianJian) As Integer _
Implements InterfaceSqlCommon(Of ClassFeeNianJian).Delete

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes every inspection record of the given vehicle, through DeleteByVehicleSn on a newly
    ''' opened connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, vehiclesn As Integer) As Integer _
Implements InterfaceSqlCommon(Of ClassFeeNianJian).DeleteByFlag

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes all records whose vehiclesn matches, so a vehicle with several inspections loses all
    ''' of them in one call.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As Integer _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).DeleteByFlag
        Try

            Dim sqlStr As String = String.Format("delete from feeNianJian where vehiclesn ={0}",
                                        vehiclesn)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of GetListByVehiclesn; Nothing is returned on failure.
    ''' </summary>
    Public Function GetListByVehiclesn(dbStr As String, vehiclesn As Integer) As List(Of ClassFeeNianJian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehiclesn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListByVehiclesn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the vehicle's records with plate numbers filled in. It returns an empty list when
    ''' there are none and Nothing after an exception.
    ''' </summary>
    Public Function GetListByVehiclesn(sqlCon As IDbConnection, vehiclesn As Integer) As List(Of ClassFeeNianJian)
        Try


            ' The inner join with _Grouping keeps only vehicles that have a grouping row. A
            ' vehicle with several grouping rows makes each of its records appear once per
            ' grouping row.
            Dim sqlStr As String = String.Format("SELECT   feeNianJian.*,vehicle.VehicleNO 
FROM      feeNianJian INNER JOIN
                Vehicle ON feeNianJian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (feeNianJian.vehiclesn = {0})",
                                               vehiclesn)
            Dim sl As New List(Of ClassFeeNianJian)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassFeeNianJianManager_ GetListByVehiclesn")
                While r.Read
                    Dim m As ClassFeeNianJian = GetClassFromReader(r)
                    If Not (m Is Nothing) Then
                        ' The plate number comes from the joined Vehicle column, because
                        ' GetClassFromReader does not set it.
                        m.vehicleNo = r("vehicleNo")

                        sl.Add(m)
                    End If
                End While
            End Using
            Return sl
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListByVehiclesn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps the interface's flag lookup to a search by center on a newly opened connection.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeNianJian) _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every record whose vehicle is grouped under the given center, with the same join
    ''' rules as the vehicle-based search.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeNianJian) _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetListByFlag
        Try


            Dim sqlStr As String = String.Format("SELECT   feeNianJian.*,vehicle.VehicleNO 
FROM      feeNianJian INNER JOIN
                Vehicle ON feeNianJian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})",
                                               centersn)
            Dim sl As New List(Of ClassFeeNianJian)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassFeeNianJianManager_ GetListByCentersn")
                While r.Read
                    Dim m As ClassFeeNianJian = GetClassFromReader(r)
                    If Not (m Is Nothing) Then
                        m.vehicleNo = r("vehicleNo")

                        sl.Add(m)
                    End If
                End While
            End Using
            Return sl
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the filtered search used by ExportToExcel.
    ''' </summary>
    Public Function GetListBy(dbStr As String,
                              centersn As Integer,
                              njBeginDate As Date,
                              njEndDate As Date,
                              njCompany As String,
                              vehicleNo As String) As List(Of ClassFeeNianJian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, njBeginDate, njEndDate, njCompany, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the query from optional filters that are combined with "and". All values are passed
    ''' as parameters, and with no filter active every grouped record is returned.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection,
                              centersn As Integer,
                              njBeginDate As Date,
                              njEndDate As Date,
                               njCompany As String,
                              vehicleNo As String) As List(Of ClassFeeNianJian)
        Try
            Dim sqlStr As String = String.Format("SELECT   feeNianJian.*,vehicle.vehicleno 
FROM      feeNianJian INNER JOIN
                Vehicle ON feeNianJian.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")

            Dim whereList As New List(Of String)

            Dim sl As New List(Of ClassFeeNianJian)
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                ' The date range applies only when the begin date is strictly earlier than the end
                ' date, and BETWEEN includes both ends. Equal dates, or reversed ones, switch the
                ' date filter off entirely.
                If njBeginDate < njEndDate Then
                    whereList.Add(" feeNianJian.njDate between @njBeginDate and @njEndDate ")
                    AddParameter(cmd, "@njBeginDate", njBeginDate)
                    AddParameter(cmd, "@njEndDate", njEndDate)
                End If

                ' The texts are trimmed first, so a value made only of spaces counts as empty.
                ' Nothing also becomes empty through Trim.
                njCompany = Trim(njCompany)
                vehicleNo = Trim(vehicleNo)
                ' A center number of -1 means all centers.
                If centersn <> -1 Then
                    whereList.Add(" _Grouping.CenterSN=@centersn ")
                    AddParameter(cmd, "@centersn", centersn)
                End If
                ' The company and plate filters are substring matches. For example, " AB " is
                ' trimmed to "AB" and matches both "XABY" and "AB".
                If njCompany.Length > 0 Then
                    whereList.Add(" feeNianJian.njCompany like '%' + @njCompany + '%' ")
                    AddParameter(cmd, "@njCompany", njCompany)
                End If
                If vehicleNo.Length > 0 Then
                    whereList.Add(" vehicle.VehicleNO like '%' + @vehicleNo + '%' ")
                    AddParameter(cmd, "@vehicleNo", vehicleNo)
                End If
                ' The where clause is only appended when at least one filter was added.
                Dim whereStr As String = String.Join(" and ", whereList)
                If whereStr.Length > 0 Then
                    sqlStr = String.Format("{0} where {1}",
                                   sqlStr,
                                   whereStr)
                End If

                cmd.CommandText = sqlStr
                Using r As IDataReader = cmd.ExecuteReader()
                    While r.Read
                        Dim m As ClassFeeNianJian = GetClassFromReader(r)
                        If Not (m Is Nothing) Then
                            m.vehicleNo = r("vehicleNo")

                            sl.Add(m)
                        End If
                    End While
                End Using
            End Using
            Return sl
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(dbStr As String, provider As String) As List(Of ClassFeeNianJian) _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByProviderNotUse(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeNianJian) _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, provider As String) As ClassFeeNianJian Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassFeeNianJian Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetClassByFlag
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string form of GetLastByVehicleSn; Nothing is returned on failure.
    ''' </summary>
    Public Function GetLastByVehicleSn(ByVal dbStr As String, vehicleSn As Integer) As ClassFeeNianJian _
Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the vehicle's record with the latest inspection date, or Nothing when it has none.
    ''' This query does not join _Grouping, so vehicles without a grouping row are found too.
    ''' </summary>
    Public Function GetLastByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As ClassFeeNianJian _
        Implements InterfaceSqlCommon(Of ClassFeeNianJian).GetClassByFlag
        Try


            Dim sqlStr As String = String.Format("SELECT top 1   feeNianJian.*,Vehicle.VehicleNO 
FROM      feeNianJian INNER JOIN
                Vehicle ON feeNianJian.vehiclesn = Vehicle.VehicleSN
 WHERE   feeNianJian.vehiclesn = {0} order by feeNianJian.njDate desc ",
                                               vehicleSn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassFeeNianJianManager_ GetLastByVehicleSn")
                ' The method returns on the first row, which the descending date order makes the
                ' newest; a row that fails to map yields Nothing.
                While r.Read
                    Dim m As ClassFeeNianJian = GetClassFromReader(r)
                    If Not (m Is Nothing) Then
                        m.vehicleNo = r("vehicleNo")
                    End If
                    Return m
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetLastByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string form of GetClassBySn; Nothing is returned on failure.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, sn As Integer) As ClassFeeNianJian
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up one record by sn, with its plate number filled in. ImportFromExcel uses the result
    ''' to choose between Update and Insert, and Nothing leads to an Insert.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeNianJian
        Try


            Dim sqlStr As String = String.Format("SELECT feeNianJian.*,Vehicle.VehicleNO 
FROM      feeNianJian INNER JOIN
                Vehicle ON feeNianJian.vehiclesn = Vehicle.VehicleSN
 WHERE   (feeNianJian.sn = {0} )",
                          sn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassFeeNianJianManager_ GetClassBySn")
                While r.Read
                    Dim m As ClassFeeNianJian = GetClassFromReader(r)
                    If Not (m Is Nothing) Then
                        m.vehicleNo = r("vehicleNo")
                    End If
                    Return m
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string form of GetEndServiceList; Nothing is returned on failure.
    ''' </summary>
    Public Function GetEndServiceList(ByVal dbStr As String, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeNianJian)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceList(sqlCon, centersn, lastMonth)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the latest inspection of each vehicle in the center whose next inspection falls due
    ''' within lastMonth months, or is already overdue.
    ''' </summary>
    Public Function GetEndServiceList(ByVal sqlCon As IDbConnection, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeNianJian)
        Try
            ' The subquery takes each vehicle's newest njDate across all of its records. Two
            ' records sharing that date both appear. Only centersn is formatted into the text;
            ' lastMonth is applied afterwards in code.
            Dim sqlStr As String = String.Format("SELECT   A.*, Vehicle.VehicleNO 
 FROM      feeNianJian AS A INNER JOIN
                _Grouping ON A.vehiclesn = _Grouping.VehicleSN INNER JOIN
                Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN
 WHERE   (A.njDate =
                    (SELECT   MAX(njDate) 
                     FROM      feeNianJian AS B
                     WHERE   (A.vehiclesn = vehiclesn)) and _Grouping.CenterSN={0})",
                                               centersn)

            Dim sl As New List(Of ClassFeeNianJian)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassFeeNianJianManager_ GetEndServiceList")
                While r.Read
                    Dim m As ClassFeeNianJian = GetClassFromReader(r)
                    If Not (m Is Nothing) Then
                        m.vehicleNo = CStr(r("vehicleNo"))
                        ' The next inspection is taken as due one year after the latest inspection
                        ' date.
                        Dim firstEndDate As Date = DateAdd(DateInterval.Year,
                                                           1,
                                                           m.njDate)
                        Select Case 0
                            Case 0
                                ' A record is listed when the due date minus lastMonth months is
                                ' not later than now. For example, with the last inspection 10
                                ' months ago the due date is in 2 months. lastMonth 3 moves that
                                ' back to 1 month ago, so the record is listed; lastMonth 1 gives
                                ' 1 month ahead, so it is not listed.
                                If DateAdd(DateInterval.Month,
                                           -lastMonth,
                                           firstEndDate) <= Now Then

                                    sl.Add(m)

                                End If
                        End Select


                    End If
                End While


            End Using
            Return sl
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeNianJianManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function



End Class
