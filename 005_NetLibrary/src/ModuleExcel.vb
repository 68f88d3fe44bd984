' Helpers for reading typed values out of ClosedXML worksheet rows and for building formatted
' worksheets. The three readers share one pattern: they reset isError and trim the cell text. On a
' blank or unparseable value they set isError and append a message with the row number, column
' name and text to the caller's StringBuilder, so one builder can collect every problem across an
' import. The styling subs each work on a row or a rectangular range, and they log exceptions
' instead of throwing. The two ExportDataTableToExcel overloads lay out a title row, a column-name
' row and data rows, then call ExcelSetCellsFont for the body; one saves to a file and the other
' returns the workbook.
Imports System.Runtime.InteropServices
Imports CommonDll
Imports ClosedXML.Excel
Imports System.Data.SQLite
Imports System.Text

Public Module ModuleExcel

    ''' <summary>
    ''' Parses the trimmed cell text as a member name of enum T with Enum.Parse. A blank cell, or a
    ''' name that fails to parse, sets isError, appends a message and returns the default value of
    ''' T. Callers must therefore check isError rather than the returned value.
    ''' </summary>
    Public Function GetEnumFromExcel(Of T)(r As IXLRow, col As Integer, colName As String, sb As StringBuilder, rowCount As Integer, ByRef isError As Boolean) As T
        Dim retEnum As T
        isError = False
        ' Trimming first makes a cell that holds only spaces count as blank.
        Dim rstr As String = Trim(r.Cell(col).Value)
        If rstr.Length > 0 Then
            Try
                retEnum = [Enum].Parse(GetType(T), rstr)
            Catch ex As Exception
                isError = True
                sb.Append(String.Format("第{0}行{1}{2}不正确 ", rowCount, colName, rstr))
                ' Exit Function returns retEnum, which was never assigned here, so the result is
                ' the default value of T.
                Exit Function
            End Try
        Else
            isError = True
            sb.Append(String.Format("第{0}行{1}{2}不正确 ", rowCount, colName, rstr))
        End If
        Return retEnum
    End Function
    ''' <summary>
    ''' Non-blank text is passed to ConvertYesNoToBoolean and its result is returned as an Integer.
    ''' Only a blank cell is reported as an error, and it returns 0.
    ''' </summary>
    Public Function GetBoolFromExcel(r As IXLRow, col As Integer, colName As String, sb As StringBuilder, rowCount As Integer, ByRef isError As Boolean) As Integer
        isError = False
        Dim rstr As String = Trim(r.Cell(col).Value)

        If rstr.Length > 0 Then
            Return ConvertYesNoToBoolean(rstr)
        Else
            sb.Append(String.Format("第{0}行{1}{2}不正确 ", rowCount, colName, rstr))
            isError = True
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Despite its name it returns a Double: text that IsNumeric accepts is converted implicitly,
    ''' so " 12.5 " yields 12.5. Blank or non-numeric text returns -1 with isError set, and because
    ''' -1 can also be a real cell value, isError is the only reliable failure signal.
    ''' </summary>
    Public Function GetIntFromExcel(r As IXLRow, col As Integer, colName As String, sb As StringBuilder, rowCount As Integer, ByRef isError As Boolean) As Double
        isError = False
        Dim rstr As String = Trim(r.Cell(col).Value)
        If rstr.Length > 0 Then
            If IsNumeric(rstr) Then
                ' The string is converted implicitly to the function's Double return type.
                Return rstr
            Else
                sb.Append(String.Format("第{0}行{1}{2}不正确 ", rowCount, colName, rstr))
                isError = True
                Return -1
            End If
        Else
            sb.Append(String.Format("第{0}行{1}{2}不正确 ", rowCount, colName, rstr))
            isError = True
            Return -1
        End If
    End Function


    ''' <summary>
    ''' 合并Excel中的单元格
    ''' </summary>
    ''' <param name="beginRow">起始行</param>
    ''' <param name="beginCol">起始列</param>
    ''' <param name="endRow">结束行</param>
    ''' <param name="endCol">结束列</param>
    ''' <param name="mergeTxt">合并后的文本</param>
    ''' <param name="fontSize">文本大小</param>
    ''' <param name="isBold">加粗</param>
    Public Sub ExcelMergeESheet(esheet As IXLWorksheet, beginRow As Integer, beginCol As Integer, endRow As Integer, endCol As Integer, mergeTxt As String, Optional fontSize As Integer = 13, Optional isBold As Boolean = False, Optional comment As String = "")
        ' Any failure, such as an invalid row or column index, is logged as Critical and
        ' swallowed, so the caller gets no signal.
        Try
            Dim rng As IXLRange = esheet.Range(esheet.Cell(beginRow, beginCol), esheet.Cell(endRow, endCol))
            With rng
                ' Merging first makes the style and value below apply to one merged block.
                .Merge()
                .Style.Font.Bold = isBold
                .Style.Font.FontSize = fontSize
                .Style.Font.SetFontName("宋体")
                .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
            End With
            ' A merged range shows the content of its top-left cell, so the text is written to
            ' that cell rather than to the range.
            esheet.Cell(beginRow, beginCol).Value = mergeTxt
            ' A cell comment is added only when text is supplied; the empty default leaves the
            ' cell without one.
            If comment.Length > 0 Then
                esheet.Cell(beginRow, beginCol).Comment.AddText(comment)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "MergeESheet")
        End Try
    End Sub


    ''' <summary>
    ''' 设置Excel中cell的背景色
    ''' </summary>
    ''' <param name="startRow"></param>
    ''' <param name="startCol"></param>
    ''' <param name="endRow"></param>
    ''' <param name="endCol"></param>
    ''' <param name="color"></param>
    Public Sub ExcelSetCellBackGroundESheet(esheet As IXLWorksheet, startRow As Integer, startCol As Integer, endRow As Integer, endCol As Integer, color As XLColor)
        ' Fills every cell in the inclusive rectangle from (startRow, startCol) to (endRow,
        ' endCol); errors are logged and not rethrown.
        Try
            Dim r As IXLRange = esheet.Range(esheet.Cell(startRow, startCol), esheet.Cell(endRow, endCol))
            r.Style.Fill.BackgroundColor = color
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExcelSetCellBackGroundESheet")
        End Try
    End Sub
    ''' <summary>
    ''' 设置Excel中单元格的字号
    ''' </summary>
    ''' <param name="rowIndex"></param>
    ''' <param name="rowHeight"></param>
    ''' <param name="isWaptext"></param>
    ''' <param name="fontSize"></param>
    Public Sub ExcelSetRowFontESheet(esheet As IXLWorksheet, rowIndex As Integer, rowHeight As Integer, isWaptext As Boolean, Optional fontSize As Integer = 13, Optional fontName As String = "宋体")
        Try
            ' Selects the row at rowIndex so that style, height and wrapping apply to the whole
            ' row rather than a fixed cell range.
            Dim rows As IXLRows = esheet.Rows(rowIndex)
            With rows
                .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                .Style.Font.FontSize = fontSize
                .Style.Font.FontName = fontName
                .Height = rowHeight
                .Style.Alignment.WrapText = isWaptext
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExcelSetRowFontESheet")
        End Try
    End Sub

    ''' <summary>
    ''' Range version of the row helper: applies alignment, font and wrapping to the inclusive
    ''' rectangle. Both export methods call it for the body, passing the caller's content font size
    ''' and alignment.
    ''' </summary>
    Public Sub ExcelSetCellsFont(esheet As IXLWorksheet, startRow As Integer, startCol As Integer, endRow As Integer, endCol As Integer, Optional fontSize As Integer = 13, Optional fontName As String = "宋体", Optional isWaptext As Boolean = True, Optional HorizontalAlign As XLAlignmentHorizontalValues = XLAlignmentHorizontalValues.Left)
        Try
            Dim r As IXLRange = esheet.Range(esheet.Cell(startRow, startCol), esheet.Cell(endRow, endCol))
            With r
                .Style.Alignment.Horizontal = HorizontalAlign
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                .Style.Font.FontSize = fontSize
                .Style.Font.FontName = fontName
                .Style.Alignment.WrapText = isWaptext
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExcelSetCellsFont")
        End Try
    End Sub


    ''' <summary>
    ''' 导出DataTable中数据到Excel文件中
    ''' </summary>
    ''' <param name="dt">数据dataTable</param>
    ''' <param name="headerName">标题</param>
    ''' <param name="displayTitle">表名</param>
    ''' <param name="tmpFile">写入文件路径</param>
    ''' <param name="headerFontSize">标题文字大小</param>
    ''' <param name="contentFontSize">内容文字大小</param>
    ''' <param name="fontNAME">字体名</param>
    ''' <param name="isWrapText">是否自动换行</param>
    ''' <param name="errMsg">传出错误信息</param>
    Public Sub ExportDataTableToExcel(dt As DataTable, headerName As String, displayTitle As String, tmpFile As String, headerFontSize As Integer, contentFontSize As Integer, fontNAME As String, isWrapText As Boolean, ByRef errMsg As String, Optional HorizontalAlign As XLAlignmentHorizontalValues = XLAlignmentHorizontalValues.Left)

        Try
            ' Sheet layout: row 1 holds the merged title, row 2 the column names, and data starts
            ' at row 3.
            Dim book As XLWorkbook = New XLWorkbook()
            Dim sht As IXLWorksheet = book.AddWorksheet(displayTitle)
            ' Renaming to a date-prefixed name can throw, for example when the combined text
            ' exceeds Excel's 31-character sheet-name limit, and the fallback then keeps only the
            ' date. AddWorksheet above sits outside this inner Try, so a displayTitle rejected
            ' there goes to the outer handler.
            Try
                sht.Name = Now.ToString("yyyy年MM月dd日") + displayTitle
            Catch ex As Exception
                sht.Name = Now.ToString("yyyy年MM月dd日")
            End Try
            ' myDt refers to the caller's table and is not a copy, so setting it to Nothing later
            ' only drops this local reference.
            Dim myDt As DataTable = dt
            Dim colCount As Integer = 0
            sht.Cell(1, 1).Value = headerName
            For Each column As DataColumn In myDt.Columns
                sht.Cell(2, colCount + 1).Value = column.ColumnName
                colCount = colCount + 1
            Next
            ' Despite its name, rowCount holds the number of columns and is later used as the last
            ' column of the body range.
            Dim rowCount As Integer = myDt.Columns.Count
            ' The title is merged across as many columns as the table has; for example, 4 columns
            ' merge A1:D1.
            Dim titleRange As IXLRange = sht.Range(1, 1, 1, colCount)
            With titleRange
                .Merge()
                .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                .Style.Font.FontSize = headerFontSize
                .Style.Font.FontColor = XLColor.Black
                .Style.Font.Bold = True
                .Style.Font.SetFontName(fontNAME)
                .Style.Fill.BackgroundColor = XLColor.LightGray
            End With
            ' From here colCount is reused as the current sheet row, starting at 3, while rowIndex
            ' in the inner loop is the zero-based column.
            colCount = 3
            For Each row As DataRow In myDt.Rows
                Dim rowIndex As Integer = 0
                For Each fieldValue As Object In row.ItemArray
                    ' Only Nothing is skipped; a database null in ItemArray is a DBNull object and
                    ' still passes this check.
                    If fieldValue IsNot Nothing Then
                        sht.Cell(colCount, rowIndex + 1).Value = fieldValue
                    End If
                    rowIndex = rowIndex + 1
                Next
                colCount = colCount + 1
            Next
            ' Styles rows 2 through Rows.Count + 2 and columns 1 through the column count. With 5
            ' data rows and 3 columns that is A2:C7, which covers the names row and every data
            ' row.
            ExcelSetCellsFont(sht, 2, 1, myDt.Rows.Count + 2, rowCount, contentFontSize, fontNAME, isWrapText, HorizontalAlign)
            ' RangeUsed spans every cell written, including the title, so the thick outline
            ' encloses the whole table.
            sht.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sht.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            sht.Columns().AdjustToContents()
            myDt = Nothing
            ' The file is written only after all styling, so an exception before this point leaves
            ' no file and is reported through errMsg.
            book.SaveAs(tmpFile)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExportDataTableToExcelByThread")
            ' errMsg is assigned only on failure; on success it keeps whatever value the caller
            ' passed in.
            errMsg = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' 导出DataTable中数据到Excel工作簿中
    ''' </summary>
    ''' <param name="dt">数据dataTable</param>
    ''' <param name="headerName">标题</param>
    ''' <param name="displayTitle">表名</param>
    ''' <param name="headerFontSize">标题文字大小</param>
    ''' <param name="contentFontSize">内容文字大小</param>
    ''' <param name="fontNAME">字体名</param>
    ''' <param name="isWrapText">是否自动换行</param>
    ''' <param name="errorStr">传出错误信息</param>
    Public Function ExportDataTableToExcel(dt As DataTable, headerName As String, displayTitle As String, headerFontSize As Integer, contentFontSize As Integer, fontNAME As String, isWrapText As Boolean, ByRef errorStr As String, Optional HorizontalAlign As XLAlignmentHorizontalValues = XLAlignmentHorizontalValues.Left) As XLWorkbook

        ' Uses the same layout as the file-saving overload, but returns the workbook unsaved and
        ' gives row 2 its own header styling. On success errorStr receives a row-count summary
        ' rather than an error. On failure it receives the message plus the stack trace and the
        ' function returns Nothing, so a Nothing result is the test for failure.
        Try
            Dim book As XLWorkbook = New XLWorkbook()
            Dim sht As IXLWorksheet = book.AddWorksheet(displayTitle)
            Try
                sht.Name = Now.ToString("yyyy年MM月dd日") + displayTitle
            Catch ex As Exception
                sht.Name = Now.ToString("yyyy年MM月dd日")
            End Try
            Dim myDt As DataTable = dt
            Dim colCount As Integer = 0
            sht.Cell(1, 1).Value = headerName
            For Each column As DataColumn In myDt.Columns
                sht.Cell(2, colCount + 1).Value = column.ColumnName
                colCount = colCount + 1
            Next
            Dim rowCount As Integer = myDt.Columns.Count
            Dim titleRange As IXLRange
            titleRange = sht.Range(1, 1, 1, colCount)
            With titleRange
                .Merge()
                .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                .Style.Font.FontSize = headerFontSize
                .Style.Font.FontColor = XLColor.Black
                .Style.Font.Bold = True
                .Style.Font.SetFontName(fontNAME)
                .Style.Fill.BackgroundColor = XLColor.BlueGray
            End With
            ' Row 2, which holds the column names, gets bold text, headerFontSize and a fill that
            ' differs from the title's.
            titleRange = sht.Range(2, 1, 2, colCount)
            With titleRange
                .Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                .Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                .Style.Font.FontSize = headerFontSize
                .Style.Font.FontColor = XLColor.Black
                .Style.Font.Bold = True
                .Style.Fill.BackgroundColor = XLColor.Periwinkle
            End With
            colCount = 3
            For Each row As DataRow In myDt.Rows
                Dim rowIndex As Integer = 0
                For Each fieldValue As Object In row.ItemArray
                    If fieldValue IsNot Nothing Then
                        ' Marks each written cell as text before its value is assigned.
                        sht.Cell(colCount, rowIndex + 1).DataType = XLDataType.Text
                        sht.Cell(colCount, rowIndex + 1).Value = fieldValue
                    End If
                    rowIndex = rowIndex + 1
                Next
                colCount = colCount + 1
            Next
            ' The summary text includes the number of data rows; for example, 5 rows produce a
            ' total of 5.
            errorStr = String.Format("共计{0}行", myDt.Rows.Count)
            ' This runs after the header styling and starts at row 2, so the column-name row ends
            ' up with contentFontSize, fontNAME and the body alignment, keeping only its bold text
            ' and fill.
            ExcelSetCellsFont(sht, 2, 1, myDt.Rows.Count + 2, rowCount, contentFontSize, fontNAME, isWrapText, HorizontalAlign)
            sht.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sht.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            sht.Columns().AdjustToContents()
            myDt = Nothing
            Return book
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExportDataTableToExcelByThread")
            errorStr = ex.Message + ex.StackTrace
            Return Nothing
        End Try

    End Function


End Module
