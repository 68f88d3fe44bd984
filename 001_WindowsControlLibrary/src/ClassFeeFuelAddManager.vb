' Moves fuel-purchase records between the feeFuelAdd table and Excel workbooks, and supplies the
' row-level reads and writes behind both directions. ExportToExcel loads records through GetListBy
' and writes a 17-column sheet that ends with a note row. ImportFromExcel reads sheets in that
' same column order and resolves vehicle and driver through their managers. It then picks Update
' or Insert per record by looking up the stored sn with GetClassBySn. Every query is literal SQL
' text built with String.Format, and most operations have a connection-string overload that opens
' a connection, delegates to the IDbConnection overload and disposes it; failures mostly end in
' WriteException plus -1, Nothing or an empty string rather than a thrown exception.
Imports System.IO
Imports System.Text
Imports ClosedXML.Excel
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleExcel
Imports NetLibrary.ModuleSql

''' <summary>
''' Implements InterfaceSqlCommon for ClassFeeFuelAdd and holds no fields, so each call works only
''' on the connection or connection string passed to it.
''' </summary>
Public Class ClassFeeFuelAddManager
    Implements InterfaceSqlCommon(Of ClassFeeFuelAdd)

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal of the built SQL, e.g.
    ''' a'b becomes a''b; nothing else in the text is changed, and Nothing comes back unchanged,
    ''' which String.Format then renders as empty.
    ''' </summary>
    Private Shared Function SqlQuote(s As String) As String
        If s Is Nothing Then
            Return s
        End If
        Return s.Replace("'", "''")
    End Function

#Region "询问函数结果"
    ''' <summary>
    ''' Reads every worksheet in sr, treats the first row of each as a header, and turns each later
    ''' row into a ClassFeeFuelAdd stamped with centersn as createMan. Returns an empty string when
    ''' every row parsed and saved, otherwise the error text built at the end. sqlCon is used
    ''' directly for lookups and writes, as the opened connection the other overloads hand down.
    ''' </summary>
    Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            ' Created once per import and reused for every row's vehicle and driver lookups.
            Dim driverManager = New ClassDriverManager
            Dim vehicleInfoManager = New ClassVehicleInfoManager
            Dim outErrorString = New StringBuilder

            Dim xlWorkbook As XLWorkbook
            xlWorkbook = New XLWorkbook(sr)
            Dim allLst = New List(Of ClassFeeFuelAdd)

            ' Every sheet is read with the same fixed column layout, so each sheet of a
            ' multi-sheet workbook must follow the exported column order.
            For Each wk As IXLWorksheet In xlWorkbook.Worksheets
                Dim colCount = wk.ColumnCount
                '总行数不可靠
                Dim rowIndex = 0
                For Each thisRow As IXLRow In wk.Rows()
                    rowIndex += 1
                    ' Each row is read left to right by bumping colIndex, so adding or removing a
                    ' column in ExportToExcel shifts every later field here and has to be
                    ' mirrored.
                    Dim colIndex = 1

                    If rowIndex > 1 Then
                        Try
                            Dim thisClass = New ClassFeeFuelAdd
                            With thisClass
                                .createMan = centersn
                                ' Column 1 is the vehicle number. Continue For inside the With and
                                ' Try still moves on to the next row, so a rejected row is never
                                ' added to allLst.
                                Dim vehicleNO As String = Trim(thisRow.Cell(colIndex).Value())
                                If vehicleNO.Length = 0 Then
                                    outErrorString.AppendFormat("第{0}行,{1}", rowIndex, vehicleNO & "长度不够")
                                    Continue For
                                End If

                                ' The vehicle number only serves to find vehiclesn; the record
                                ' keeps that serial, not the text.
                                Dim vehicleinfo = vehicleInfoManager.GetVehicleInfoByVno(vehicleNO, sqlCon, False, False, -1)
                                If vehicleinfo Is Nothing Then
                                    outErrorString.AppendFormat("第{0}行,{1}", rowIndex, vehicleNO & "不存在")
                                    Continue For
                                End If
                                .vehicleSn = vehicleinfo.vehiclesn

                                colIndex += 1
                                ' Column 2 is stored as given; it is not checked against the
                                ' driver found through column 3.
                                .driverName = Trim(thisRow.Cell(colIndex).Value())
                                If .driverName.Length = 0 Then
                                    outErrorString.AppendFormat("第{0}行,{1}", rowIndex, .driverName & "长度不够")
                                    Continue For
                                End If

                                colIndex += 1
                                ' Column 3 is the driverZhengShu text; the driver is looked up by
                                ' it and only its DriverID is kept on the record.
                                Dim driverZhengShu As String = Trim(thisRow.Cell(colIndex).Value())
                                If driverZhengShu.Length = 0 Then
                                    outErrorString.AppendFormat("第{0}行,{1}", rowIndex, driverZhengShu & "长度不够")
                                    Continue For
                                End If
                                Dim thisDriver = driverManager.GetDriverByDriverZhengShu(driverZhengShu, sqlCon)
                                If thisDriver Is Nothing Then
                                    outErrorString.AppendFormat("第{0}行,{1}", rowIndex, "驾驶证不存在")
                                    Continue For
                                End If
                                .driverId = thisDriver.DriverID

                                colIndex += 1
                                ' Columns 4 to 6 are assigned straight from trimmed cell text; an
                                ' exception raised by such an assignment, for instance a failed
                                ' conversion, falls to the row's Catch and the row is skipped.
                                .fuelDate = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .actFuel = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .price = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                ' Column 7 holds the cost that ExportToExcel computes as actFuel
                                ' times price; it is stepped over here, so edits to it are never
                                ' imported.
                                colIndex += 1

                                ' Columns 8 to 16 follow in export order, from fuelStation through
                                ' memo.
                                .fuelStation = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .FeePhoto = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .lastFuelAddDate = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .reportFuel = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .actDistance = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .reportDistance = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .currentTask = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .batchMan = Trim(thisRow.Cell(colIndex).Value())
                                colIndex += 1
                                .memo = Trim(thisRow.Cell(colIndex).Value())

                                colIndex += 1
                                ' Column 17 is the stored sn. A blank or non-numeric value becomes
                                ' -1, which the save loop below treats as a new record.
                                Dim thisStr As String = Trim(thisRow.Cell(colIndex).Value())
                                If thisStr.Length = 0 Then
                                    .sn = -1
                                Else
                                    If IsNumeric(thisStr) Then
                                        .sn = thisStr
                                    Else
                                        .sn = -1
                                    End If

                                End If
                                colIndex += 1
                            End With

                            allLst.Add(thisClass)

                        Catch ex As Exception
                            ' Any unexpected failure on a row is logged and reported with its row
                            ' number, and reading continues with the next row.
                            WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_  ImportFromExcel")
                            outErrorString.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)
                        End Try
                    End If

                Next
            Next

            ' Database writes start only after every sheet has been parsed. Rows that parsed are
            ' written even when other rows failed; a failed Insert or Update is named in the
            ' returned text by its vehicle.
            If allLst IsNot Nothing AndAlso allLst.Count > 0 Then
                ' Example: a row exported with sn 42 is found by GetClassBySn and updated in
                ' place; a row with a blank sn (-1) normally finds nothing and is inserted, and
                ' Insert leaves sn out of its column list. A numeric sn that matches no record is
                ' inserted too rather than rejected.
                For Each w In allLst
                    ' GetClassBySn uses inner joins, so an existing record whose driver, vehicle
                    ' or grouping row is missing also comes back as Nothing and takes the Insert
                    ' branch.
                    If Me.GetClassBySn(sqlCon, w.sn) Is Nothing Then
                        '' insert the record
                        If Me.Insert(sqlCon, w) < 0 Then outErrorString.AppendFormat("{0},{1}", w.vehicleNo, "保存失败")
                    Else
                        '' update the record
                        If Me.Update(sqlCon, w) < 0 Then outErrorString.AppendFormat("{0},{1}", w.vehicleNo, "保存失败")
                    End If
                Next
            End If

            ' Entries are appended back to back with no separator, and the prefix is added only
            ' when at least one exists, so callers can test the result for emptiness.
            Dim outStr As String = outErrorString.ToString
            If outStr.Length > 0 Then
                outStr = "存在错误：" & outStr
            End If
            ImportFromExcel = outStr

        Catch ex As Exception
            ' An exception outside the per-row handling, such as an unreadable workbook, returns
            ' only its message; entries gathered so far are dropped and nothing is logged here.
            ImportFromExcel = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Opens a connection from dbStr, delegates to the IDbConnection overload and disposes the
    ''' connection on exit; returns the saved path, or an empty string if opening or exporting
    ''' failed.
    ''' </summary>
    Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, vehicleNO As String, fuelStation As String, currentTask As String, orgCode As String) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, driverName, vehicleNO, fuelStation, currentTask, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, vehicleNO As String, fuelStation As String, currentTask As String, orgCode As String) As String
        Try
            Dim thisDate = Now

            ' Builds a single sheet named pageHeader: row 1 holds 17 headers, records follow one
            ' per row from row 2, and a note row closes the data.
            Dim xlWorkbook As New XLWorkbook
            Dim ws As IXLWorksheet = xlWorkbook.Worksheets.Add(pageHeader)
            ws.Name = pageHeader
            Dim thisColIndex As Integer = 0
            Dim thisRowIndex As Integer = 1

            ' This header order is the column order ImportFromExcel reads, including the computed
            ' cost in column 7 and the stored sn in column 17.
            thisColIndex = 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "车牌号", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "驾驶员", 10, True, "")

            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "驾驶证", 10, True, "")

            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "加油日期", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "实际加油量", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "单价", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "加油费用", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "加油站", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "缴费单据", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "上次加油时间", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "统计加油量", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "实际行驶里程", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "统计行驶里程", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "当前任务", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "经办人", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "备注", 10, True, "")
            thisColIndex += 1
            ExcelMergeESheet(ws, thisRowIndex, thisColIndex, thisRowIndex, thisColIndex, "存储序号", 10, True, "")

            thisColIndex += 1

            ''''calender column widths
            Dim thisColIndex2 As Integer = 1
            ' Each of the 17 used columns gets width 20.
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1
            ws.Columns(thisColIndex2, thisColIndex2).Width = 20
            thisColIndex2 += 1


            ' Data starts in row 2; thisRowIndex advances after each record, so after the loop it
            ' points at the first empty row.
            thisRowIndex += 1
            ''''i don't know the total length of the array
            Dim allLst = GetListBy(sqlCon, centersn, beginDate, endDate, driverName, vehicleNO, fuelStation, currentTask, orgCode)
            ' A failed query yields Nothing, and the sheet then carries only the header and the
            ' note row.
            If allLst IsNot Nothing Then
                For Each w In allLst
                    thisColIndex = 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.vehicleNo)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.driverName)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.driverZhengShu)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.fuelDate)
                    thisColIndex += 1
                    ' This column and the price, cost, reported-fuel and sn columns get a leading
                    ' apostrophe prepended to the written value; the date, distance and text
                    ' columns do not.
                    ws.Cell(thisRowIndex, thisColIndex).Value = "'" & Trim(w.actFuel)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = "'" & Trim(w.price)
                    thisColIndex += 1
                    ' The cost is computed here rather than read from the table, e.g. actFuel 40
                    ' and price 7.5 give 300.
                    ws.Cell(thisRowIndex, thisColIndex).Value = "'" & Trim(w.actFuel * w.price)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.fuelStation)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.FeePhoto)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.lastFuelAddDate)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = "'" & Trim(w.reportFuel)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.actDistance)

                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.reportDistance)

                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.currentTask)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.batchMan)
                    thisColIndex += 1
                    ws.Cell(thisRowIndex, thisColIndex).Value = Trim(w.memo)
                    thisColIndex += 1
                    ' Exporting sn is what lets a re-imported row update its original record
                    ' instead of creating a new one.
                    ws.Cell(thisRowIndex, thisColIndex).Value = "'" & Trim(w.sn)

                    thisColIndex += 1
                    thisRowIndex += 1
                Next
            End If

            ' The note lands directly below the last record. ImportFromExcel parses every row
            ' after the first, so a note left in place is read as a data row and ends up in the
            ' error text.
            ws.Cell(thisRowIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

            ''''set all boder
            ws.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            ' RangeUsed spans the header, the data and the note row, so the borders frame all
            ' three.
            ws.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin

            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The returned value is this full path; callers get an empty string instead when any
            ' step above throws.
            Dim fullSaveToName = dirSaveTo & "\" & fileName
            xlWorkbook.SaveAs(fullSaveToName)
            Return fullSaveToName
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_  ExportToExcel")
        End Try
        Return ""
    End Function


#End Region

#Region "通用接口"
    ''' <summary>
    ''' Maps the feeFuelAdd columns of the reader's current row by name; driverName, vehicleNo and
    ''' driverZhengShu are left unset for the list and lookup methods to fill from their joined
    ''' columns. A missing column or a value that cannot be assigned, for example a database NULL,
    ''' throws, is logged and yields Nothing, which callers skip.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeFuelAdd Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetClassFromReader
        Try
            Dim thisClass As New ClassFeeFuelAdd
            With thisClass
                .actDistance = r("actDistance")
                .actFuel = r("actFuel")
                .batchMan = r("batchMan")
                .createDate = r("createDate")
                .createMan = r("createMan")
                .currentTask = r("currentTask")
                .driverId = r("driverId")
                .FeePhoto = r("FeePhoto")
                .fuelDate = r("fuelDate")
                .fuelStation = r("fuelStation")
                .lastFuelAddDate = r("lastFuelAddDate")
                .memo = r("memo")
                .price = r("price")
                .reportDistance = r("reportDistance")
                .reportFuel = r("reportFuel")
                .sn = r("sn")
                .vehicleSn = r("vehicleSn")
            End With
            Return thisClass
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes one new row as literal SQL. Text and date values are quoted and passed through
    ''' SqlQuote, while numbers go in unquoted as String.Format renders them. sn is not in the
    ''' column list, and createDate is set to Now rather than taken from t. Returns the
    ''' SqlExecuteNonQuery result, or -1 if building or running the statement throws;
    ''' ImportFromExcel treats any negative result as a failed save.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Insert
        Try
            Dim thisClass = t
            Dim msg As String = String.Format("INSERT INTO feeFuelAdd
                ( vehicleSn, driverId, fuelDate, actFuel, price, 
fuelStation, FeePhoto, lastFuelAddDate, reportFuel, actDistance, 
                reportDistance, currentTask, batchMan, createMan, memo, 
createDate)
VALUES   ({0},{1},'{2}',{3},{4},
'{5}','{6}','{7}',{8},{9},
{10},'{11}','{12}',{13},'{14}',
'{15}')",
thisClass.vehicleSn,
thisClass.driverId,
SqlQuote(Convert.ToString(thisClass.fuelDate)),
thisClass.actFuel,
thisClass.price,
SqlQuote(Trim(thisClass.fuelStation)),
SqlQuote(Trim(thisClass.FeePhoto)),
SqlQuote(Convert.ToString(thisClass.lastFuelAddDate)),
thisClass.reportFuel,
thisClass.actDistance,
thisClass.reportDistance,
SqlQuote(Trim(thisClass.currentTask)),
SqlQuote(Trim(thisClass.batchMan)),
thisClass.createMan,
SqlQuote(Trim(thisClass.memo)),
Now)
            Return SqlExecuteNonQuery(sqlCon, msg)
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection for this single insert and disposes it on exit; any failure gives
    ''' -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn. createDate is reset to Now on each
    ''' update, so it reflects the last save rather than the first, and GetLastBydriverID's ordering
    ''' follows that. When no row has that sn the statement changes nothing, and this method does
    ''' not check for that case.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Update
        Try
            Dim thisClass = t
            Dim msg As String = String.Format("UPDATE  feeFuelAdd
SET         vehicleSn ={0}, driverId ={1}, fuelDate ='{2}', actFuel ={3}, price ={4}, 
fuelStation ='{5}', FeePhoto ='{6}', lastFuelAddDate ='{7}', reportFuel ={8}, actDistance ={9}, 
reportDistance ={10}, currentTask ='{11}', batchMan ='{12}', createMan ={13}, memo ='{14}', 
createDate ='{15}' where sn={16}",
thisClass.vehicleSn,
thisClass.driverId,
SqlQuote(Convert.ToString(thisClass.fuelDate)),
thisClass.actFuel,
thisClass.price,
SqlQuote(Trim(thisClass.fuelStation)),
SqlQuote(Trim(thisClass.FeePhoto)),
SqlQuote(Convert.ToString(thisClass.lastFuelAddDate)),
thisClass.reportFuel,
thisClass.actDistance,
thisClass.reportDistance,
SqlQuote(Trim(thisClass.currentTask)),
SqlQuote(Trim(thisClass.batchMan)),
thisClass.createMan,
SqlQuote(Trim(thisClass.memo)),
Now,
thisClass.sn)
            Return SqlExecuteNonQuery(sqlCon, msg)
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same connection handling as the Insert wrapper, around Update.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.sn alone; every other field of t is ignored.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Delete
        Try
            Dim msg As String = String.Format("delete from feeFuelAdd where sn ={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, msg)
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection for a single Delete and returns -1 on failure.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassFeeFuelAdd) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Fills the DeleteByFlag member by removing every record whose vehicleSn matches, through
    ''' DeleteByVehicleSn on a fresh connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes all fuel records of one vehicle in one statement; when the vehicle has none, nothing
    ''' is deleted.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).DeleteByFlag
        Try
            Dim msg As String = String.Format("delete from feeFuelAdd where vehicleSn ={0}", vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, msg)
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
#End Region

#Region "具体函数"
    ''''''get all info by vehicleSn
    Public Function GetListByVehicleSn(dbStr As String, vehicleSn As Integer, startDate As Date, endDate As Date) As List(Of ClassFeeFuelAdd)
        ' Connection-string form of GetListByVehicleSn; returns Nothing if the connection or query
        ' fails.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleSn(sqlCon, vehicleSn, startDate, endDate)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the vehicle's records whose fuelDate lies between startDate and endDate, both ends
    ''' included by BETWEEN. The dates go into the SQL as text in the current culture's format. The
    ''' inner join on _Grouping leaves out vehicles with no grouping row, and a vehicle in several
    ''' groupings yields each record once per grouping.
    ''' </summary>
    Public Function GetListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer, startDate As Date, endDate As Date) As List(Of ClassFeeFuelAdd)
        Try
            ' driverName is read through the oriDriverName alias, which gives it one fixed column
            ' name in a result that carries every column of three tables.
            Dim msg As String = String.Format("SELECT   feeFuelAdd.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeFuelAdd INNER JOIN
                Driver ON feeFuelAdd.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeFuelAdd.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN  
WHERE   (feeFuelAdd.vehicleSn = {0}) and (feeFuelAdd.fuelDate between '{1}' and '{2}')", vehicleSn, startDate, endDate)
            Dim lst As New List(Of ClassFeeFuelAdd)
            ' Rows that GetClassFromReader cannot map are dropped after being logged there, so the
            ' list can be shorter than the matched rows.
            Using r = SqlGetReader(sqlCon, msg, "ClassFeeFuelAddManager_ GetListByVehicleSn")
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.driverName = r("oriDriverName")
                        t.vehicleNo = r("vehicleNo")
                        t.driverZhengShu = r("driverZhengShu")
                        lst.Add(t)
                    End If
                End While
            End Using
            ' An empty list means nothing matched; Nothing means the query failed.
            Return lst
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListByVehicleSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills the GetListByFlag member with the by-center lookup on a fresh connection.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeFuelAdd) Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters on _Grouping.CenterSN, the grouping of the vehicle, not on createMan as GetListBy
    ''' does; no DISTINCT is applied, so join duplicates can appear.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeFuelAdd) Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetListByFlag
        Try
            Dim msg As String = String.Format("SELECT   feeFuelAdd.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeFuelAdd INNER JOIN
                Driver ON feeFuelAdd.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeFuelAdd.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN   
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim lst As New List(Of ClassFeeFuelAdd)
            Using r = SqlGetReader(sqlCon, msg, "ClassFeeFuelAddManager_ GetListByCentersn")
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.driverName = r("oriDriverName")
                        t.vehicleNo = r("vehicleNo")
                        t.driverZhengShu = r("driverZhengShu")
                        lst.Add(t)
                    End If
                End While
            End Using
            Return lst
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of GetListBy; returns Nothing if the connection or query fails.
    ''' </summary>
    Public Function GetListBy(dbStr As String, centersn As Integer, beginDate As Date, endDate As Date, driverName As String, vehicleNO As String, fuelStation As String, currentTask As String, orgCode As String) As List(Of ClassFeeFuelAdd)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, driverName, vehicleNO, fuelStation, currentTask, orgCode)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds its WHERE clause from the filters supplied. The base query always requires the
    ''' creator's UserInfo.orgCode to equal orgCode, and DISTINCT collapses rows repeated by the
    ''' joins.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, beginDate As Date, endDate As Date,
                                 driverName As String, vehicleNO As String, fuelStation As String, currentTask As String, orgCode As String) As List(Of ClassFeeFuelAdd)
        Try
            Dim msg As String = String.Format("SELECT distinct  feeFuelAdd.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName 
FROM      feeFuelAdd INNER JOIN
                Driver ON feeFuelAdd.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeFuelAdd.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN   INNER JOIN
                UserInfo ON feeFuelAdd.createMan = UserInfo.Centersn
 where UserInfo.orgCode='{0}' ", SqlQuote(Trim(orgCode)))

            Dim lstStr As New List(Of String)
            ' The date range applies only when beginDate is strictly before endDate; equal dates
            ' or a reversed pair switch the date filter off rather than matching a single day.
            If beginDate < endDate Then
                lstStr.Add(String.Format(" feeFuelAdd.fuelDate between '{0}' and '{1}' ", beginDate, endDate))
            End If
            ' VB's Trim returns an empty string for Nothing, so a Nothing filter counts as absent
            ' below.
            driverName = Trim(driverName)
            vehicleNO = Trim(vehicleNO)
            fuelStation = Trim(fuelStation)
            currentTask = Trim(currentTask)

            ' -1 means any creator.
            If centersn <> -1 Then
                lstStr.Add(String.Format(" feeFuelAdd.createMan={0} ", centersn))
            End If

            ' Text filters match substrings. SqlQuote only doubles quotes, so % and _ typed in a
            ' filter keep their LIKE meaning.
            If driverName.Length > 0 Then
                lstStr.Add(String.Format(" driver.driverName like '%{0}%' ", SqlQuote(driverName)))
            End If
            If vehicleNO.Length > 0 Then
                lstStr.Add(String.Format(" Vehicle.vehicleNO like '%{0}%' ", SqlQuote(vehicleNO)))
            End If
            If fuelStation.Length > 0 Then
                lstStr.Add(String.Format(" feeFuelAdd.fuelStation like '%{0}%' ", SqlQuote(fuelStation)))
            End If
            If currentTask.Length > 0 Then
                lstStr.Add(String.Format(" feeFuelAdd.currentTask like '%{0}%' ", SqlQuote(currentTask)))
            End If

            ' Example: centersn 5 and vehicleNO 123 with no usable date range append
            ' feeFuelAdd.createMan=5 and Vehicle.vehicleNO like '%123%', joined by and, after the
            ' orgCode condition.
            Dim strCombination As String = String.Join(" and ", lstStr)
            If strCombination.Length > 0 Then
                msg = String.Format(" {0} and {1}", msg, strCombination)
            End If

            Dim lst As New List(Of ClassFeeFuelAdd)
            Using r = SqlGetReader(sqlCon, msg, "ClassFeeFuelAddManager_ GetListBy")
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.driverName = r("oriDriverName")
                        t.vehicleNo = r("vehicleNo")
                        t.driverZhengShu = r("driverZhengShu")
                        lst.Add(t)
                    End If
                End While
            End Using
            Return lst
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' These members return Nothing without touching the database, down to GetClassByFlagNotUse.
    ''' </summary>
    Public Function GetListByProviderNotUse(dbStr As String, provider As String) As List(Of ClassFeeFuelAdd) Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByProviderNotUse(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeFuelAdd) Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetListByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(dbStr As String, provider As String) As ClassFeeFuelAdd Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassFeeFuelAdd Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of GetLastBydriverID; returns Nothing on failure.
    ''' </summary>
    Public Function GetLastBydriverID(dbStr As String, driverID As Integer) As ClassFeeFuelAdd Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the driver's record with the latest createDate, a value Update also refreshes, so
    ''' this is the most recently saved record rather than the latest fuelDate. Returns Nothing when
    ''' the driver has no record or the query fails.
    ''' </summary>
    Public Function GetLastBydriverID(sqlCon As IDbConnection, driverID As Integer) As ClassFeeFuelAdd Implements InterfaceSqlCommon(Of ClassFeeFuelAdd).GetClassByFlag
        Try
            Dim msg As String = String.Format("SELECT top 1  feeFuelAdd.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeFuelAdd INNER JOIN
                Driver ON feeFuelAdd.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeFuelAdd.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
 WHERE   feeFuelAdd.driverID = {0} order by feeFuelAdd.createDate desc ", driverID)
            Using r = SqlGetReader(sqlCon, msg, "ClassFeeFuelAddManager_ GetLastBydriverID")
                ' The body returns on the first row, so the loop runs at most once; leaving the
                ' Using disposes the reader.
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.driverName = r("oriDriverName")
                        t.vehicleNo = r("vehicleNo")
                        t.driverZhengShu = r("driverZhengShu")
                    End If
                    Return t
                End While
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeFuelAdd
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one record by sn with the same joins as the list queries, so a record missing its
    ''' driver, vehicle or grouping row is not found. ImportFromExcel calls it to choose between
    ''' Insert and Update.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeFuelAdd
        Try
            Dim msg As String = String.Format("SELECT   feeFuelAdd.*, Driver.*, Vehicle.*,driver.driverName as oriDriverName  
FROM      feeFuelAdd INNER JOIN
                Driver ON feeFuelAdd.driverID = Driver.DriverID INNER JOIN
                Vehicle ON feeFuelAdd.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
 WHERE   (feeFuelAdd.sn = {0} )", sn)
            Using r = SqlGetReader(sqlCon, msg, "ClassFeeFuelAddManager_ GetClassBySn")
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        t.driverName = r("oriDriverName")
                        t.vehicleNo = r("vehicleNo")
                        t.driverZhengShu = r("driverZhengShu")
                    End If
                    ' A row that exists but cannot be mapped also returns Nothing, which
                    ' ImportFromExcel likewise takes as a new record.
                    Return t
                End While
            End Using
        Catch ex As Exception
            Call WriteException(ex, TraceEventType.Critical, "ClassFeeFuelAddManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
#End Region
End Class
