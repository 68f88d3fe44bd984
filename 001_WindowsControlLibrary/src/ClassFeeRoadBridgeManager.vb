' Moves fee records (station, date, amount, receipt, task) between a database table and Excel
' workbooks, and also provides the table's insert, update, delete and query operations. The import
' reads every sheet with ClosedXML and turns each row's plate number and driving licence number
' into stored keys. It collects the valid rows, then inserts or updates each one by its storage
' serial. The export runs the GetListBy query and writes a header row, one row per record in the
' column order the import reads, and a closing note row. Most operations come in pairs: the
' overload taking a connection string opens a connection and calls the overload taking an open
' IDbConnection, which builds the SQL text; most failures are logged through WriteException and
' come back as -1, Nothing or an empty string.
Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports ClosedXML
Imports System.Data
Imports CommonDll.ClassMyLog
Imports NetLibrary
Partial Public Class ClassFeeRoadBridgeManager
    Implements InterfaceSqlCommon(Of ClassFeeRoadBridge)
    ''' <summary>
    ''' Returns an empty string when no row produced an error; otherwise it returns the collected
    ''' messages prefixed with 存在错误： (errors exist). Each row message has the form 第N行,text (row N,
    ''' text), so an unknown plate on the fourth enumerated row yields 第4行 followed by the plate and
    ''' 不存在. Rows are read by position in the twelve-column layout that ExportToExcel writes, so an
    ''' exported file can be edited and imported back.
    ''' </summary>
    Public Function ImportFromExcel(
                                   sr As MemoryStream, _
                                   sqlCon As IDbConnection, _
                                   centersn As Integer) As String
        Try
            Dim dm As New ClassDriverManager
            Dim vm As New ClassVehicleInfoManager
            ' Collects every rejected row and every save failure, so the import keeps going after
            ' each one instead of stopping at the first.
            Dim sbError As New Text.StringBuilder
            Dim wb As New XLWorkbook(sr)
            Dim instancelist As New List(Of ClassFeeRoadBridge)
            ' Every worksheet is read with the same column layout. rownum restarts at 1 for each
            ' sheet, so the first row of every sheet is skipped as a header and error row numbers
            ' count within their own sheet.
            For Each sheet As IXLWorksheet In wb.Worksheets
                Dim maxcol As Integer = sheet.ColumnCount
                Dim rownum As Integer = 1
                For Each r As IXLRow In sheet.Rows
                    ' colnum restarts at 1 for each row and advances by one before each field is
                    ' read, which fixes the mapping: 1 plate, 2 driver name, 3 licence number, 4
                    ' station, 5 date, 6 fee, 7 description, 8 receipt, 9 task, 10 handler, 11
                    ' memo, 12 storage serial.
                    Dim colnum As Integer = 1
                    '第一行（表头）跳过
                    If rownum <= 1 Then
                    Else
                        ' An exception anywhere in the row, such as a cell value that can't be
                        ' converted to its property type, is caught below, so only this row is
                        ' lost.
                        Try

                            Dim tpInstance As New ClassFeeRoadBridge
                            With tpInstance
                                '车牌号
                                Dim vNo As String = Trim(r.Cell(colnum).Value)
                                ' Each early rejection increments rownum itself, because Continue
                                ' For jumps past the increment at the end of the loop body;
                                ' without it every later row number would be off by one.
                                If vNo.Length = 0 Then
                                    sbError.AppendFormat("第{0}行,{1}", rownum, vNo & "长度不够")
                                    rownum += 1
                                    Continue For
                                End If
                                ' The plate must match a stored vehicle. Only the vehicle's
                                ' vehicleSn is kept, because Insert and Update write that key, not
                                ' the plate text.
                                Dim vInfo = vm.GetVehicleInfoByVno(vNo, sqlCon, False, False, -1)
                                If vInfo Is Nothing Then
                                    sbError.AppendFormat("第{0}行,{1}", rownum, vNo & "不存在")
                                    rownum += 1
                                    Continue For
                                End If
                                .vehicleSn = vInfo.vehiclesn


                                'driverName
                                colnum += 1
                                ' The driver name is required but is never written to the table by
                                ' Insert or Update; it only gates the row and labels save failures
                                ' in the error text.
                                .driverName = Trim(r.Cell(colnum).Value)
                                If .driverName.Length = 0 Then
                                    sbError.AppendFormat("第{0}行,{1}", rownum, .driverName & "长度不够")
                                    rownum += 1
                                    Continue For
                                End If

                                'driver ZS
                                colnum += 1
                                Dim driverZS As String = Trim(r.Cell(colnum).Value)
                                If driverZS.Length = 0 Then
                                    sbError.AppendFormat("第{0}行,{1}", rownum, driverZS & "长度不够")
                                    rownum += 1
                                    Continue For
                                End If
                                ' The licence number, not the name, chooses the driver: driverId
                                ' comes from this lookup even if the name in column 2 differs from
                                ' the stored driver's name.
                                Dim dInstance = dm.GetDriverByDriverZhengShu(driverZS, sqlCon)
                                If dInstance Is Nothing Then
                                    sbError.AppendFormat("第{0}行,{1}", rownum, "驾驶证不存在")
                                    rownum += 1
                                    Continue For
                                End If
                                .driverId = dInstance.DriverID
                                'feeStation()
                                colnum += 1
                                ' Columns 4 to 11 are trimmed and assigned as they are, with no
                                ' length checks. Any conversion a property needs happens on
                                ' assignment, and a failure lands in this row's Catch.
                                .feeStation = Trim(r.Cell(colnum).Value)


                                colnum += 1
                                .feeDate = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .fee = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .feeDesc = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .feePhoto = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .currentTask = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .batchMan = Trim(r.Cell(colnum).Value)

                                colnum += 1
                                .memo = Trim(r.Cell(colnum).Value)

                                '存储序号
                                colnum += 1
                                ' The storage serial links the row to an existing record. Blank or
                                ' non-numeric text becomes -1, which GetClassBySn below won't find
                                ' unless a stored row has sn -1, so the row is inserted as new. A
                                ' number such as 57 updates record 57 if it exists; otherwise the
                                ' row is inserted as a new record.
                                Dim sns = Trim(r.Cell(colnum).Value)
                                If sns.Length = 0 Then
                                    .sn = -1
                                ElseIf IsNumeric(sns) Then
                                    .sn = sns
                                Else
                                    .sn = -1
                                End If

                                colnum += 1
                            End With
                            ' Only rows that passed every check reach the list.
                            instancelist.Add(tpInstance)

                        Catch ex As Exception
                            ' The failure is both logged and reported back with its row number;
                            ' rownum still advances at the end of the loop body.
                            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_  ImportFromExcel")
                            sbError.AppendFormat("第{0}行,{1}", rownum, ex.Message)
                        End Try
                    End If
                    rownum += 1
                Next
            Next
            If instancelist IsNot Nothing AndAlso instancelist.Count > 0 Then
                ' Nothing is written until every sheet has been parsed. A row that failed parsing
                ' never reaches the database, while the valid rows of the same workbook still do.
                ' Insert and Update log their own failures and return -1; such a row is added to
                ' the returned error text by driver name and fee date.
                For Each item In instancelist
                    ' Each item costs one lookup and one write on the caller's connection, which
                    ' is expected to be open, as the string overloads open it before delegating.
                    Dim existing = GetClassBySn(sqlCon, item.sn)
                    Dim saveRes As Integer
                    If existing Is Nothing Then
                        saveRes = Me.Insert(sqlCon, item)
                    Else
                        ' The sheet has no creator column and Update rewrites createMan, so the
                        ' stored creator is carried over. createDate is not carried over, because
                        ' Update sets it to the current time.
                        item.createMan = existing.createMan
                        saveRes = Me.Update(sqlCon, item)
                    End If
                    ' Save failures are identified by driver name and fee date rather than row
                    ' number, because the row position isn't kept on the item.
                    If saveRes = -1 Then sbError.AppendFormat("{0} {1},{2}", item.driverName, item.feeDate, "保存失败")
                Next
            End If
            Dim okRes = sbError.ToString
            ' An empty result means success, so callers can test the length of the returned
            ' string.
            If okRes.Length > 0 Then okRes = "存在错误：" & okRes
            Return okRes
        Catch ex As Exception
            ' Reached for errors outside the per-row handling, such as a stream ClosedXML can't
            ' open as a workbook. The bare message is returned without the prefix, and if the
            ' error came before the save loop, nothing has been written.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection for the export and disposes it afterwards. Any failure, including a
    ''' failure to open, is logged and yields an empty string instead of a path.
    ''' </summary>
    Public Function ExportToExcel(
                                 dbStr As String, _
                                 pageHeader As String, _
                                 dirSaveTo As String, _
                                 fileName As String, _
                                 centersn As Integer,
                                               beginDate As Date,
                               endDate As Date,
                               driverName As String,
                               vehicleNO As String,
                               feeStation As String,
                               currentTask As String,
                                 orgCode As String) As String
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate,
                              driverName, vehicleNO, feeStation, currentTask, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds a new workbook with one sheet named pageHeader, saves it as dirSaveTo\fileName and
    ''' returns that full path; after logging any failure it returns an empty string. The filters
    ''' are passed unchanged to GetListBy, so the exported rows are exactly the rows that query
    ''' returns.
    ''' </summary>
    Public Function ExportToExcel(
                                sqlCon As IDbConnection, _
                                 pageHeader As String, _
                                 dirSaveTo As String, _
                                 fileName As String, _
                                 centersn As Integer,
                                               beginDate As Date,
                               endDate As Date,
                               driverName As String,
                               vehicleNO As String,
                               feeStation As String,
                               currentTask As String,
                                    orgCode As String) As String
        Try
            Dim dt = Now
            Dim wb As New XLWorkbook
            Dim workSheet As IXLWorksheet = wb.Worksheets.Add(pageHeader)
            workSheet.Name = pageHeader
            Dim colNum As Integer = 0
            Dim rowIndex As Integer = 1
            colNum = 1
            ' Each call's start and end coordinates are the same cell, so every header fills one
            ' cell of row 1. In order the twelve headers are plate, driver, licence, station,
            ' date, fee, description, receipt, task, handler, memo and storage serial, matching
            ' the columns ImportFromExcel reads.
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "车牌号", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "驾驶员", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "驾驶证", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "缴费站", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "缴费日期", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "费用", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "费用说明", 10, True, "")
            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "缴费单据", 10, True, "")

            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "当前任务", 10, True, "")

            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "经办人", 10, True, "")

            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "备注", 10, True, "")

            colNum += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(workSheet, rowIndex, colNum, rowIndex, colNum, "存储序号", 10, True, "")

            colNum += 1
            ' Columns 1 through 12 each get width 20, one for each header written above.
            Dim tpitem As Integer = 1
            '设置合适的宽度
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20


            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1
            workSheet.Columns(tpitem, tpitem).Width = 20
            tpitem += 1

            ' Data starts on row 2, below the header that ImportFromExcel skips when reading the
            ' file back.
            rowIndex += 1
            Dim ilist = GetListBy(sqlCon, centersn, beginDate, endDate,
                         driverName, vehicleNO, feeStation, currentTask, orgCode)
            ' A failed query returns Nothing, and then only the header and the note row are
            ' written. An exported file with no data rows can therefore mean either no matches or
            ' a logged query error.
            If ilist IsNot Nothing Then
                For Each i As ClassFeeRoadBridge In ilist
                    colNum = 1
                    ' Values are written in header order. vehicleNo and driverZhengShu come from
                    ' the joined Vehicle and Driver tables, which GetListBy fills in after
                    ' GetClassFromReader.
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.vehicleNo)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.driverName)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.driverZhengShu)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.feeStation)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.feeDate)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.fee)
                    colNum += 1
                    ' Description, receipt and storage serial get a leading apostrophe. On
                    ' re-import the serial column goes through IsNumeric, so whether that
                    ' apostrophe comes back in the cell text decides whether the row updates or
                    ' inserts.
                    workSheet.Cell(rowIndex, colNum).Value = "'" & Trim(i.feeDesc)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = "'" & Trim(i.feePhoto)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.currentTask)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.batchMan)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = Trim(i.memo)
                    colNum += 1
                    workSheet.Cell(rowIndex, colNum).Value = "'" & Trim(i.sn)
                    colNum += 1
                    rowIndex += 1
                Next
            End If
            ' The note says: the storage serial must not be changed freely; keep the original
            ' serial when editing, leave it blank when adding, and delete this row before
            ' importing. If the row is left in, ImportFromExcel treats its first cell as a plate
            ' number.
            Dim remarkTitle = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
            workSheet.Cell(rowIndex, 1).Value = remarkTitle
            ' RangeUsed spans the header, data and note rows, so the thick outline and the thin
            ' inner grid cover the note row too.
            workSheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            workSheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(workSheet, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The saved file's full path is also the return value, which lets callers tell success
            ' from the empty string returned on failure.
            Dim se = dirSaveTo & "\" & fileName
            wb.SaveAs(se)
            Return se
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Copies the feeRoadBridge columns of the current reader row into a new object. It does not
    ''' set driverName, vehicleNo or driverZhengShu, which the query methods fill from joined
    ''' columns. Any read or conversion error, such as a missing column or a database NULL in a
    ''' typed property, is logged and gives Nothing; list callers then skip that row, and
    ''' single-record callers return Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassFromReader
        Try
            Dim instance As New ClassFeeRoadBridge
            With instance
                .feeDate = r("feeDate")
                .memo = r("memo")
                .sn = r("sn")
                .createMan = r("createMan")
                .createDate = r("createDate")
                ' With Driver.* and Vehicle.* in the same result, names such as driverID and
                ' vehicleSn appear more than once. A lookup by name returns one of them, and the
                ' join conditions make those values equal.
                .driverId = r("driverID")
                .batchMan = r("batchMan")
                .feePhoto = r("feePhoto")
                .fee = r("fee")
                .currentTask = r("currentTask")

                .vehicleSn = r("vehicleSn")
                .feeDesc = r("feeDesc")
                .feeStation = r("feeStation")

            End With
            Return instance
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes every column except sn. Text values are trimmed and each single quote is doubled so
    ''' it stays inside its SQL literal; for example, it's becomes 'it''s'. Numeric keys are inlined
    ''' bare, fee goes through CDec, createMan is taken from the item as it is, and createDate is
    ''' the current time formatted by the current culture. Returns SqlExecuteNonQuery's result, or
    ''' -1 after logging.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Insert
        Try
            With t

                Dim sqlstr = String.Format("INSERT INTO feeRoadBridge
                ( vehicleSn, driverId, feeStation, feeDate, fee, 
 feeDesc, feePhoto, currentTask, batchMan, createMan, memo, 
                createDate) 
VALUES   ({0},{1},'{2}','{3}',{4},
'{5}','{6}','{7}','{8}',{9},'{10}','{11}')",
                                       .vehicleSn, .driverId, Trim(.feeStation).Replace("'", "''"), .feeDate.ToString().Replace("'", "''"), CDec(.fee),
                                Trim(.feeDesc).Replace("'", "''"),
                                Trim(.feePhoto).Replace("'", "''"), Trim(.currentTask).Replace("'", "''"), Trim(.batchMan).Replace("'", "''"), .createMan, Trim(.memo).Replace("'", "''"), Now)

                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Opens a connection for this one insert and releases it by disposal; returns -1 if opening
    ''' fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Rewrites every column of the record whose sn equals t.sn, including createMan, and resets
    ''' createDate to now; quoting works as in Insert. An sn that matches no record changes nothing
    ''' and raises no error here.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Update
        Try
            With t

                Dim sqlstr = String.Format("UPDATE  feeRoadBridge
SET         vehicleSn ={0}, driverId ={1}, feeStation ='{2}', feeDate ='{3}', fee ={4}, 
feeDesc ='{5}', feePhoto ='{6}', currentTask ='{7}', batchMan ='{8}', createMan ={9}, 
                memo ='{10}', createDate ='{11}' where sn={12}",
                                       .vehicleSn, .driverId, Trim(.feeStation).Replace("'", "''"), .feeDate.ToString().Replace("'", "''"), CDec(.fee),
                                Trim(.feeDesc).Replace("'", "''"),
                                Trim(.feePhoto).Replace("'", "''"), Trim(.currentTask).Replace("'", "''"), Trim(.batchMan).Replace("'", "''"), .createMan, Trim(.memo).Replace("'", "''"), Now, .sn)

                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the records whose sn equals t.sn; no other field of t is used.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Delete
        Try
            With t
                Dim sqlstr = String.Format("delete from feeRoadBridge where sn ={0}", .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassFeeRoadBridge) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Here the interface's DeleteByFlag works on the vehicle serial and removes every fee record
    ''' of that vehicle.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every fee record of one vehicle in a single statement; a vehicle with no records
    ''' simply affects no rows.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As Integer
        Try

            Dim sqlstr As String = String.Format("delete from feeRoadBridge where vehicleSn ={0}", vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, sqlstr)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    Private Function DeleteByFlag(sqlCon As IDbConnection, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).DeleteByFlag
        Return DeleteByVehicleSn(sqlCon, vehicleSn)
    End Function

    ''' <summary>
    ''' The integer, though named driverID, is passed on as the vehicle serial.
    ''' </summary>
    Public Function GetListByVehicleSn(dbStr As String, driverID As Integer) As List(Of ClassFeeRoadBridge)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleSn(sqlCon, driverID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists a vehicle's fee records, with display names filled from the joined Driver and Vehicle
    ''' rows. The inner joins drop records whose driver, vehicle or _Grouping row is missing, and a
    ''' vehicle with several _Grouping rows returns each record once per grouping row. Returns an
    ''' empty list when nothing matches and Nothing on error.
    ''' </summary>
    Public Function GetListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As List(Of ClassFeeRoadBridge)
        Try
            Dim sqlstr As String = String.Format("SELECT   feeRoadBridge.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeRoadBridge INNER JOIN
                Driver ON feeRoadBridge.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeRoadBridge.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN  
WHERE   (feeRoadBridge.vehicleSn = {0})", vehicleSn)
            Dim result = New List(Of ClassFeeRoadBridge)
            ' Rows that GetClassFromReader can't map are skipped without a message here, since it
            ' has already logged them.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeRoadBridgeManager_ GetListByVehicleSn")
                While r.Read()
                    Dim instance = GetClassFromReader(r)
                    If instance IsNot Nothing Then
                        ' The fee table's own columns come from GetClassFromReader. The display
                        ' fields come from the joined tables, and the driver's name is read
                        ' through its unique alias oriDriverName.
                        instance.driverName = r("oriDriverName")
                        instance.vehicleSn = r("vehicleSn")
                        instance.vehicleNo = r("vehicleNo")
                        instance.driverZhengShu = r("driverZhengShu")
                        result.Add(instance)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Here the interface's GetListByFlag with an integer works on the centre serial.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeRoadBridge) Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same columns and joins as GetListByVehicleSn, filtered on _Grouping.CenterSN, so it
    ''' lists the fee records of vehicles grouped under one centre.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeRoadBridge)
        Try
            Dim sqlstr As String = String.Format("SELECT   feeRoadBridge.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeRoadBridge INNER JOIN
                Driver ON feeRoadBridge.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeRoadBridge.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN   
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim result = New List(Of ClassFeeRoadBridge)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeRoadBridgeManager_ GetListByCentersn")
                While r.Read()
                    Dim instance = GetClassFromReader(r)
                    If instance IsNot Nothing Then
                        instance.driverName = r("oriDriverName")
                        instance.vehicleSn = r("vehicleSn")
                        instance.vehicleNo = r("vehicleNo")
                        instance.driverZhengShu = r("driverZhengShu")
                        result.Add(instance)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeRoadBridge) Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    Public Function GetListBy(dbStr As String,
                              centersn As Integer,
                              beginDate As Date,
                              endDate As Date,
                              driverName As String,
                              vehicleNO As String,
                              feeStation As String,
                              currentTask As String,
                              orgCode As String) As List(Of ClassFeeRoadBridge)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, driverName, vehicleNO, feeStation, currentTask, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches the fee records for one organisation code, optionally narrowed by date, centre and
    ''' substring filters. Returns an empty list when nothing matches and Nothing on error. The
    ''' orgCode filter always applies: UserInfo is joined on the centre serial, so only vehicles
    ''' under a centre with a user of that orgCode are returned, once per matching joined row.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection,
                              centersn As Integer,
                              beginDate As Date,
                              endDate As Date,
                              driverName As String,
                              vehicleNO As String,
                              feeStation As String,
                              currentTask As String,
                              orgCode As String) As List(Of ClassFeeRoadBridge)
        Try
            Dim sqlstr As String = String.Format("SELECT   feeRoadBridge.*, Driver.*, Vehicle.* ,driver.driverName as oriDriverName 
FROM      feeRoadBridge INNER JOIN
                Driver ON feeRoadBridge.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeRoadBridge.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN   INNER JOIN
                UserInfo ON _Grouping.CenterSN = UserInfo.Centersn
 where UserInfo.orgCode='{0}' ", Trim(orgCode).Replace("'", "''"))
            Dim wherec As New List(Of String)
            ' The date range is used only when beginDate is strictly before endDate; equal dates
            ' or a reversed pair drop the date filter entirely. BETWEEN includes both ends, and
            ' both dates are formatted by the current culture inside quotes.
            If beginDate < endDate Then wherec.Add(String.Format(" feeRoadBridge.feeDate between '{0}' and '{1}' ", beginDate, endDate))
            ' VB's Trim returns an empty string for Nothing, so a Nothing filter counts as empty
            ' and is skipped below.
            driverName = Trim(driverName)
            vehicleNO = Trim(vehicleNO)
            feeStation = Trim(feeStation)
            currentTask = Trim(currentTask)

            ' A centersn of -1 means every centre. Each non-empty text filter adds a LIKE '%text%'
            ' substring match, with single quotes doubled.
            If centersn <> -1 Then wherec.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            If driverName.Length > 0 Then wherec.Add(String.Format(" driver.driverName like '%{0}%' ", driverName.Replace("'", "''")))
            If vehicleNO.Length > 0 Then wherec.Add(String.Format(" Vehicle.vehicleNO like '%{0}%' ", vehicleNO.Replace("'", "''")))
            If feeStation.Length > 0 Then wherec.Add(String.Format(" feeRoadBridge.feeStation like '%{0}%' ", feeStation.Replace("'", "''")))
            If currentTask.Length > 0 Then wherec.Add(String.Format(" feeRoadBridge.currentTask like '%{0}%' ", currentTask.Replace("'", "''")))


            ' Conditions are joined to the orgCode clause with AND. For example, centersn 3 with
            ' vehicle text AB gives, with spacing simplified: where UserInfo.orgCode='X' and
            ' _Grouping.CenterSN=3 and Vehicle.vehicleNO like '%AB%'.
            Dim wheres = String.Join(" and ", wherec)
            If wheres.Length > 0 Then
                sqlstr = String.Format("{0} and {1}", sqlstr, wheres)
            End If


            Dim result = New List(Of ClassFeeRoadBridge)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeRoadBridgeManager_ GetListBy")
                While r.Read()
                    Dim instance = GetClassFromReader(r)
                    If instance IsNot Nothing Then
                        instance.driverName = r("oriDriverName")
                        instance.vehicleSn = r("vehicleSn")
                        instance.vehicleNo = r("vehicleNo")
                        instance.driverZhengShu = r("driverZhengShu")


                        result.Add(instance)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Private Function GetListByFlag(dbStr As String, provider As String) As List(Of ClassFeeRoadBridge) Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetListByFlag
        Return GetListByProviderNotUse(dbStr, provider)
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeRoadBridge) Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetListByFlag
        Return GetListByProviderNotUse(sqlCon, provider)
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function

    Public Function GetLastBydriverID(dbStr As String, driverID As Integer) As ClassFeeRoadBridge
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Here the interface's GetClassByFlag with an integer returns the driver's latest record.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, driverID As Integer) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassByFlag
        Return GetLastBydriverID(dbStr, driverID)
    End Function

    ''' <summary>
    ''' Returns the driver's record with the newest createDate, or Nothing if there is none or on
    ''' error. Because Update resets createDate to the current time, the most recently edited record
    ''' counts as the newest.
    ''' </summary>
    Public Function GetLastBydriverID(sqlCon As IDbConnection, driverID As Integer) As ClassFeeRoadBridge
        Try
            Dim sqlstr As String = String.Format("SELECT top 1  feeRoadBridge.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeRoadBridge INNER JOIN
                Driver ON feeRoadBridge.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeRoadBridge.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
 WHERE   feeRoadBridge.driverID = {0} order by feeRoadBridge.createDate desc ", driverID)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeRoadBridgeManager_ GetLastBydriverID")
                ' The loop body returns on the first row, so at most one row is read even without
                ' top 1. A row that fails to map returns Nothing rather than moving on to the next
                ' row.
                While r.Read()
                    Dim instance = GetClassFromReader(r)
                    If instance IsNot Nothing Then
                        instance.driverName = r("oriDriverName")
                        instance.vehicleSn = r("vehicleSn")
                        instance.vehicleNo = r("vehicleNo")
                        instance.driverZhengShu = r("driverZhengShu")
                    End If
                    Return instance
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, driverID As Integer) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassByFlag
        Return GetLastBydriverID(sqlCon, driverID)
    End Function

    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeRoadBridge
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one fee record by its serial and returns the first joined row, or Nothing.
    ''' ImportFromExcel relies on Nothing to choose Insert. Because of the inner joins, a record
    ''' whose driver, vehicle or _Grouping row is missing is not found here either, so importing a
    ''' row with its sn inserts a new record instead of updating.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeRoadBridge
        Try
            Dim sqlstr As String = String.Format("SELECT   feeRoadBridge.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName 
FROM      feeRoadBridge INNER JOIN
                Driver ON feeRoadBridge.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeRoadBridge.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
 WHERE   (feeRoadBridge.sn = {0} )", sn)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassFeeRoadBridgeManager_ GetClassBySn")
                While r.Read()
                    Dim instance = GetClassFromReader(r)
                    If instance IsNot Nothing Then
                        instance.driverName = r("oriDriverName")
                        instance.vehicleSn = r("vehicleSn")
                        instance.vehicleNo = r("vehicleNo")
                        instance.driverZhengShu = r("driverZhengShu")


                    End If
                    Return instance
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeRoadBridgeManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


End Class
