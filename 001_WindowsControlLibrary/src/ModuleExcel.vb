' Exports data to files in three ways: a list of ClassSendMsg records to a ClosedXML workbook
' saved at a given path, a DataGridView's visible columns to a timestamped .xlsx that is then
' opened, and a DataGridView to a column-aligned text file. ExportSendmsgListToExcel builds the
' workbook and hands its sheet to ExportSendMsgListToWSheet before saving. The grid export is
' split in two: ExportDataGridViewToExcel checks for rows and queues
' ExportDataGridViewToExcelByThread on the thread pool. That worker reads the grid on the grid's
' own thread, then styles and saves the workbook on the pool thread. Failures are logged through
' WriteException rather than thrown, except in the text export, which returns Nothing without
' logging.
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleConvert
Imports NetLibrary.ModuleExcel
Imports System.Threading
Imports ClosedXML.Excel


Public Module ModuleExcel
    ''' <summary>
    ''' Returns tmpFile once the workbook is saved, or "" if any step throws. The sheet is created
    ''' with headerName as its name, and headerName is passed both as the title and as the final
    ''' sheet name.
    ''' </summary>
    Public Function ExportSendmsgListToExcel(ByVal smList As List(Of ClassSendMsg), ByVal headerName As String, ByVal displayTitle As String,
                                   dirSaveTo As String, reportNo As String, ByVal tmpFile As String) As String
        Try
            Dim xlWb As New XLWorkbook
            Dim esheet As IXLWorksheet
            esheet = xlWb.AddWorksheet(headerName)
            ' ExportSendMsgListToWSheet catches its own exceptions, so a partly filled sheet is
            ' still saved here.
            ExportSendMsgListToWSheet(smList, esheet, headerName, headerName)
            xlWb.SaveAs(tmpFile)
            Return (tmpFile)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ExportSendmsgListToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Lays out the sheet as a title in row 1, 23 column headers in row 2 and one record per row
    ''' from row 3. The header columns and the data columns must stay in the same order, because the
    ''' only link between them is their position.
    ''' </summary>
    Public Sub ExportSendMsgListToWSheet(smList As List(Of ClassSendMsg), esheet As IXLWorksheet, headerName As String, vno As String)
        Dim colIndex As Integer, rowIndex As Integer
        Try
            ' The arguments 1, 1, 1, 23 span row 1 across the same 23 columns as the header row
            ' below.
            ExcelMergeESheet(esheet, 1, 1, 1, 23, headerName, 14, True, "")
            esheet.Name = vno

            colIndex = 0
            rowIndex = 1
            esheet.Cell(rowIndex, 1).Value = headerName
            rowIndex += 1

            ' The header loop starts colIndex at 0 and writes to colIndex + 1, so "序号" lands in
            ' column 1, and "终端号" lands in column 23.
            esheet.Cell(rowIndex, colIndex + 1).Value = "序号" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "分组" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "车牌号" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "速度(Km/h)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "时间" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "方向" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "有效" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "点火" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "加载" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "温度(℃)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "高度(米)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "电压(V)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "油量(升)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "里程(KM)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "地址" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "经度" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "纬度" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "压力(Pa)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "重量(Kg)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "纵加速(g)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "横加速(g)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "垂加速(g)" : colIndex += 1
            esheet.Cell(rowIndex, colIndex + 1).Value = "终端号" : colIndex += 1

            rowIndex += 1

            ' The data loop starts colIndex at 1 and writes to colIndex directly, so each value
            ' lines up under the header written in the same position above.
            For Each sm As ClassSendMsg In smList
                colIndex = 1
                ' The sequence number is derived from the row, so the first record, on row 3, is
                ' numbered 1. A list of 5 records fills rows 3 to 7, numbered 1 to 5.
                esheet.Cell(rowIndex, colIndex).Value = rowIndex - 2 : colIndex += 1
                ' The "分组" column receives MyRemoteHostIP, and the "地址" column further down
                ' receives Tag. Change these values and headers together.
                esheet.Cell(rowIndex, colIndex).Value = sm.MyRemoteHostIP : colIndex += 1

                esheet.Cell(rowIndex, colIndex).Value = sm.Vno : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.MyRecSpeed : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.MyRecDate : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = GetFangXiang(sm.MyRecAngel) : colIndex += 1

                esheet.Cell(rowIndex, colIndex).Value = sm.IsValideGpsInfo : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.IsPowerOn : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.IsLoadOn : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.temp : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.altitude : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.voltage : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.Oil : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.Distance : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.Tag : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.MyRecLongtitude : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.MyRecLatitude : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.presure : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.weight : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.AccX : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.AccY : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.AccZ : colIndex += 1
                esheet.Cell(rowIndex, colIndex).Value = sm.MyTerminalID : colIndex += 1
                rowIndex += 1
            Next
        Catch ex As Exception
            ' A failure leaves every row written so far in place; nothing is rolled back.
            WriteException(ex, TraceEventType.Critical, "ExportSendMsgListToWSheet")
        End Try
    End Sub

    ''' <summary>
    ''' 使用线程导出Excel报表
    ''' </summary>
    ''' <param name="myDataGridView"></param>
    ''' <param name="headerName"></param>
    ''' <param name="displayTitle"></param>
    Public Sub ExportDataGridViewToExcel(ByVal myDataGridView As DataGridView, headerName As String, displayTitle As String)
        ' Returns immediately after queuing, so the caller is not told when or whether the file is
        ' written. An empty grid stops here with a message box and no thread is started.
        Try
            If (myDataGridView.Rows.Count = 0) Then
                MsgBox("没有数据可导出", vbCritical, displayTitle)
                Exit Sub
            End If
            ' para(2) declares indices 0 to 2. The worker reads them back by index, so this order
            ' of grid, header and title must match its reads.
            Dim para(2) As Object
            para(0) = myDataGridView
            para(1) = headerName
            para(2) = displayTitle
            Call ThreadPool.QueueUserWorkItem(AddressOf ExportDataGridViewToExcelByThread, para)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ExportDataGridViewToExcel")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread. It fills and styles the sheet, saves it under the
    ''' application's base directory and opens the file with its associated program.
    ''' </summary>
    Private Sub ExportDataGridViewToExcelByThread(para As Object)
        Try
            Dim myDataGridView As DataGridView = para(0)
            Dim headerName As String = para(1)
            Dim displayTitle As String = para(2)
            Dim xlWb As New XLWorkbook
            Dim esheet As IXLWorksheet
            esheet = xlWb.AddWorksheet(displayTitle)
            ' If the date-plus-title name is rejected as a sheet name, the sheet falls back to the
            ' date alone.
            Try
                esheet.Name = Now.ToString("yyyy年MM月dd日") & displayTitle
            Catch ex As Exception
                esheet.Name = Now.ToString("yyyy年MM月dd日")
            End Try


            Dim myTable As DataGridView = myDataGridView
            Dim colIndex As Integer, rowIndex As Integer

            ' The grid is read on its own thread, so a sort, edit or reload there cannot change it mid-read;
            ' the book is still saved on this pool thread.
            Dim readGrid As MethodInvoker = Sub()
                ' colIndex and rowIndex are shared with the lambda, so the values it leaves behind
                ' are the ones that remain after Invoke returns.
                colIndex = 0
                esheet.Cell(1, 1).Value = headerName
                esheet.Cell(2, colIndex + 1).Value = "序号"
                colIndex += 1
                ' Hidden columns are skipped without using a sheet column. A visible column whose
                ' header is Nothing still takes a column, so its cells stay aligned.
                For Each col As DataGridViewColumn In myTable.Columns
                    If col.Visible = True Then
                        If col.HeaderText IsNot Nothing Then
                            esheet.Cell(2, colIndex + 1).Value = col.HeaderText.ToString()
                        End If
                        colIndex += 1
                    End If
                Next
                ' colIndex now counts the visible columns plus the "序号" column. For example, 4
                ' visible columns give colIndex 5, and the title row is merged across A1:E1.
                With esheet.Range(1, 1, 1, colIndex)
                    .Merge()
                    .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                    .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                    .Style.Font.FontSize = 18
                    .Style.Font.FontColor = XLColor.Black
                    .Style.Font.Bold = True
                    .Style.Fill.BackgroundColor = XLColor.LightGray
                End With
                rowIndex = 3
                For Each dr As DataGridViewRow In myTable.Rows
                    colIndex = 0

                    ' Column 1 of each data row holds the row's header-cell value, under the "序号"
                    ' header.
                    If dr.HeaderCell.Value IsNot Nothing Then
                        esheet.Cell(rowIndex, colIndex + 1).Value = dr.HeaderCell.Value
                    End If
                    colIndex += 1
                    For Each dc As DataGridViewCell In dr.Cells
                        If dc.Visible = True Then
                            ' Both branches write the value as text prefixed with an apostrophe. A
                            ' Nothing value leaves the cell blank but still advances the column.
                            If dc.Value IsNot Nothing Then
                                If IsNumeric(dc.Value) Then
                                    esheet.Cell(rowIndex, colIndex + 1).Value = "'" & dc.Value.ToString
                                Else
                                    esheet.Cell(rowIndex, colIndex + 1).Value = "'" & dc.Value
                                End If
                            End If
                            colIndex += 1
                        End If
                    Next
                    rowIndex += 1
                Next
            End Sub
            ' Invoke blocks until readGrid has finished, so the borders and column widths below
            ' see every cell it wrote.
            If myTable.InvokeRequired Then myTable.Invoke(readGrid) Else readGrid()

            ' RangeUsed spans from the title row to the last data row, giving that block a thick
            ' outer border and thin inner lines.
            esheet.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            esheet.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin

            esheet.Columns().AdjustToContents()
            myTable = Nothing

            ' The name is headerName followed by a yyyyMMddHHmmss timestamp, so exports started in
            ' different seconds do not collide.
            Dim exportExcelFileName As String = AppDomain.CurrentDomain.BaseDirectory & "\" & headerName & Now.ToString("yyyyMMddHHmmss") & ".xlsx"
            xlWb.SaveAs(exportExcelFileName)
            Process.Start(exportExcelFileName)
        Catch ex As Exception
            ' The stack trace is appended to the source text passed to WriteException.
            WriteException(ex, TraceEventType.Critical, "ExportDataGridViewToExcelByThread" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid to a text file named with fileTitle and the date, and returns its path, or
    ''' Nothing on any exception. Because the writer is opened with append set to False, a second
    ''' export on the same day replaces the earlier file.
    ''' </summary>
    Public Function ExportDataGridViewToTxtFile(o As Object, fileTitle As String) As String
        Try
            Dim fileName As String
            fileName = AppDomain.CurrentDomain.BaseDirectory & "\" & fileTitle & Now.ToString("yyyyMMdd") & ".txt"
            Dim sw As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.Default)
            ' The first line is the current date and time followed directly by fileTitle.
            sw.WriteLine(Now & fileTitle)
            Dim lineMsg As String = String.Empty
            Dim syList As New List(Of Integer)
            Dim dg As DataGridView = o
            For Each dc As DataGridViewColumn In dg.Columns
                ' Each column's width is four times the byte count of its header in the default
                ' encoding. For example, a header of 6 bytes gives a width of 24.
                Dim byteCount As Integer = Text.Encoding.Default.GetByteCount(dc.HeaderText)
                If dc.Visible Then
                    lineMsg &= FormatStr(dc.HeaderText, byteCount * 4)
                End If
                ' A width is stored for every column, hidden ones included, so syList can be
                ' indexed by dc.ColumnIndex below.
                syList.Add(byteCount * 4)
            Next
            sw.WriteLine(lineMsg)

            For Each dr As DataGridViewRow In dg.Rows
                lineMsg = String.Empty
                For Each dc As DataGridViewCell In dr.Cells
                    If dc.Visible Then
                        ' A Nothing value writes no field at all. An empty string or DBNull is
                        ' written as "无" padded to the column width.
                        Dim cellv As String = If(IsDBNull(dc.Value), "", dc.Value)
                        If cellv IsNot Nothing Then
                            If cellv.Length = 0 Then
                                cellv = "无"
                            End If
                            lineMsg &= FormatStr(cellv, syList.Item(dc.ColumnIndex))
                        End If
                    End If
                Next
                sw.WriteLine(lineMsg)
            Next
            sw.Close()
            Return (fileName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Module
