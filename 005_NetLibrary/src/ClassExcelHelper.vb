' Moves data between Excel workbooks and lists of objects of a caller-chosen type, using ClosedXML
' for the workbook and reflection lookups for the properties named in a column list. Import reads
' every worksheet and treats row 1 of each sheet as a header. It builds one object per later row
' and raises ImportExelNeedColValue once per cell so the caller can reject the row, and it gathers
' problems into an error string instead of stopping. Export writes a header row and then one row
' per object, formats each value by property type, draws borders and saves the file to a folder.
' Both directions use the order of cols as the column order.
Imports System.Data.OleDb
Imports System.IO

Imports ClosedXML.Excel
Imports CommonDll

Public Class ClassExcelHelper
    ''' <summary>
    ''' Prefix for log entries, so that they can be traced to this class.
    ''' </summary>
    Private tag As String = "ClassExcelHelper"

    ''' <summary>
    ''' Raised for each cell before it is stored. Handlers receive the target property name and the
    ''' trimmed cell text, and can set isValide to False to drop the whole row.
    ''' </summary>
    Public Event ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean)

    ''' <summary>
    ''' Reads the whole file into memory and hands it to the stream overload, so the file is not
    ''' held open while the workbook is parsed.
    ''' </summary>
    Public Function ImportFromExcel(Of T)(ByVal fileName As String, ByVal cols() As String, ByRef err As String) As List(Of T)
        Try
            Using sr As MemoryStream = New MemoryStream(FileIO.FileSystem.ReadAllBytes(fileName))

                Return ImportFromExcel(Of T)(sr, cols, err)

            End Using
        Catch ex As Exception
            ' Only file-read failures reach this catch, because the stream overload catches its
            ' own errors. err then carries the stack trace and the result is Nothing.
            err = ex.StackTrace
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' cols(k) names the property filled from worksheet column k+1. For example, cols =
    ''' {"Name","Age"} fills Name from column A and Age from column B; any extra sheet columns are
    ''' ignored. err collects every per-row and per-cell problem and is empty when there were none.
    ''' </summary>
    Public Function ImportFromExcel(Of T)(ByVal sr As MemoryStream, cols() As String, ByRef err As String) As List(Of T)
        Try
            Dim strErr As New System.Text.StringBuilder
            Using workBook As XLWorkbook = New XLWorkbook(sr)
            Dim list As List(Of T) = New List(Of T)()

            ' Rows from all worksheets go into one list, and the first row of each sheet is
            ' skipped.
            For Each pw In workBook.Worksheets
                Dim colCount As Integer = pw.ColumnCount()

                Dim i As Integer = 1
                For Each wsRow As ClosedXML.Excel.IXLRow In pw.Rows()

                    Dim j As Integer = 1
                    'skip code at row 1 
                    If i > 1 Then
                        Try
                            ' Activator.CreateInstance needs a public parameterless constructor on
                            ' T. Without one, the row-level catch below reports the row and skips
                            ' it.
                            Dim item As T = Activator.CreateInstance(Of T)()
                            While j <= cols.Count
                                Try
                                    Dim colName As String = cols(j - 1)
                                    Dim colValue As String = Trim(wsRow.Cell(j).Value)
                                    Dim isValide As Boolean = True

                                    ' Both colValue and isValide are passed by reference, so the
                                    ' handler can change either.
                                    RaiseEvent ImportExelNeedColValue(colName, colValue, isValide)
                                    If Not isValide Then
                                        ' The rejection message is added for every row except the
                                        ' last one in the sheet. With 5 rows, a rejection on row 5
                                        ' drops that row without a message. Either way the jump
                                        ' skips list.Add, so no partial object is kept.
                                        If i < pw.Rows().Count() Then
                                            strErr.Append(String.Format("第{0}行{1}不符合要求，舍弃", i, colName))
                                        End If

                                        GoTo continueOuter
                                    End If

                                    ' When no property matches the lowercased name, the cell is
                                    ' ignored. j still advances, so later names stay paired with
                                    ' their own columns.
                                    Dim propertyInfo = ModuleSql.GetPropertyByPropertyName(Of T)(item, colName.ToLower)
                                    If Not (propertyInfo Is Nothing) Then
                                        ' Type names are compared in lower case: System.String
                                        ' becomes "string" and System.DateTime becomes "datetime".
                                        ' Any other type falls to Case Else.
                                        Dim strProto As String = propertyInfo.PropertyType.Name.ToLower

                                        ' The value converted and stored is the raw cell value,
                                        ' read again here, not the trimmed text that was given to
                                        ' the handler.
                                        Dim value = wsRow.Cell(j).Value

                                        Select Case strProto
                                            Case "string"
                                            Case "object"
                                                '检查value是否负荷string类型要求
                                            Case "datetime"
                                                ' An empty date cell becomes the current time
                                                ' instead of failing conversion.
                                                If value.ToString.Length = 0 Then
                                                    value = Now
                                                End If
                                            Case "boolean"
                                                ' An empty cell becomes 0 before
                                                ' ConvertYesNoToBoolean, so that call always gets a
                                                ' value.
                                                If value.ToString.Length = 0 Then
                                                    value = 0
                                                End If
                                                value = ConvertYesNoToBoolean(value)
                                            Case Else
                                                ' Empty enum, value-type and other cells all get 0
                                                ' as their default before conversion.
                                                If propertyInfo.PropertyType.IsEnum Then
                                                    If value.ToString.Length = 0 Then
                                                        value = 0
                                                    End If
                                                ElseIf propertyInfo.PropertyType.IsValueType Then
                                                    If value.ToString.Length = 0 Then
                                                        value = 0
                                                    End If
                                                Else
                                                    If value.ToString.Length = 0 Then
                                                        value = 0
                                                    End If
                                                End If
                                        End Select
                                        ' Conversion and assignment errors are caught per cell.
                                        ' One bad cell leaves that property at its default, while
                                        ' the rest of the row is still filled.
                                        propertyInfo.SetValue(item, (ChangeType(value, propertyInfo.PropertyType)))
                                    End If
                                Catch ex As Exception
                                    ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("{0} ImportFromExcel", tag))
                                    ' The column number reported is j. For the third column (j
                                    ' = 3), the message says column 3.
                                    strErr.Append(String.Format("第{0}列,{1} {2}", j, ex.Message, ex.StackTrace))

                                End Try
                                j += 1
                            End While

                            ' Reached even when some cells failed, so the list can hold partly
                            ' filled objects.
                            list.Add(item)


                        Catch ex As Exception
                            ' A row-level failure, such as CreateInstance throwing, drops the row
                            ' and records its number.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("{0} ImportFromExcel {1}", tag, ex.StackTrace))

                            strErr.AppendFormat("第{0}行,{1},{2}", i, ex.Message, ex.StackTrace)

                        End Try

                    End If

' Target of the rejection jump. The row counter must still advance here so that later messages
' name the correct rows.
continueOuter:
                    i += 1
                Next
            Next

            err = strErr.ToString()
            Return list
            End Using
        Catch ex As Exception
            ' A workbook-level failure, such as an unreadable stream, discards every row read so
            ' far. The method returns Nothing and err holds only the exception message.
            ClassMyLog.WriteException(ex, String.Format("{0} ImportFromExcel {1}", tag, ex.StackTrace))
            err = ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the saved path on success. On failure it returns the stack trace and also puts it in
    ''' err, so callers must check err to tell the two outcomes apart. Header text and the cell note
    ''' for each column come from the desc and memo returned by ModuleMem.GetDescProperty.
    ''' </summary>
    Public Function ExportToExcel(Of T)(ByVal pageHeader As String, dirSaveTo As String, fileName As String, ByVal cols() As String, ByVal srcList As List(Of T), ByRef err As String) As String
        Try

            Dim now As Date = Date.Now
            Using wb As XLWorkbook = New XLWorkbook()
            Dim ws = wb.Worksheets.Add(pageHeader)
            ws.Name = pageHeader

            Dim j As Integer = 0
            Dim irow As Integer = 1
            '先处理标题 返回标题有合并，需要双排，同时需要设定第二行备注
            j = 1
            While j <= cols.Count
                Dim colName As String = cols(j - 1)
                ' A new instance is created for each column only to look up its description. T
                ' therefore needs a parameterless constructor even when srcList is empty.
                Dim item As T = Activator.CreateInstance(Of T)()
                Dim colInfo = ModuleMem.GetDescProperty(Of T)(item, colName)
                Dim colLabel As String = ""
                Dim colMemo As String = ""
                If colInfo IsNot Nothing Then
                    colLabel = colInfo.desc
                    colMemo = colInfo.memo
                End If
                ' The start and end cell are the same, so each header fills exactly one cell in
                ' row 1.
                ExcelMergeESheet(ws, irow, j, irow, j, colLabel, 10, True, colMemo)
                j += 1
            End While
            j += 1
            Dim iCol As Integer = 1
            While iCol <= cols.Count
                ' The width of 20 is only a starting value, because AdjustToContents further down
                ' resizes every column.
                ws.Columns(iCol, iCol).Width = 20
                iCol = iCol + 1
            End While
            iCol = iCol + 1

            irow += 1


            Dim i As Integer = 1

            If Not srcList Is Nothing Then

                For Each item In srcList
                    ' i walks cols from 0, while j is the output column and moves only when a
                    ' property was found. With cols = {"a","x","b"} and no property named x, the
                    ' value of b lands in column 2.
                    i = 0
                    j = 1
                    While i < cols.Count

                        Dim pi = ModuleSql.GetPropertyByPropertyName(Of T)(item, cols(i))
                        If Not (pi Is Nothing) Then

                            Dim strProto As String = pi.PropertyType.Name.ToLower
                            Select Case strProto
                                Case "string"
                                    '此处需要对string进行检查，如果是数字，则加前缀''
                                    Dim str As String = pi.GetValue(item)
                                    ' The numeric test decides the prefix. For example, "007" is
                                    ' written as "'007", while "abc" is written unchanged.
                                    ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                    j += 1
                                Case "object"
                                    '检查value是否符合string要求
                                    Dim str As String = pi.GetValue(item)
                                    ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                    j += 1
                                Case "datetime"
                                    Dim str As Date = pi.GetValue(item)
                                    ' Dates are written as text in a fixed year-month-day, 24-hour
                                    ' pattern, not as Excel date values.
                                    ws.Cell(irow, j).Value = str.ToString("yyyy-MM-dd HH:mm:ss")
                                    j += 1
                                Case "boolean"
                                    Dim str As Boolean = pi.GetValue(item)
                                    ' Mirrors the ConvertYesNoToBoolean call used on import.
                                    ws.Cell(irow, j).Value = ConvertBooleanToYesNo(str)
                                    j += 1
                                Case Else
                                    If pi.PropertyType.IsEnum Then
                                        ' An enum value is passed through ChangeType with its own
                                        ' enum type before it is placed in the cell.
                                        Dim str = ChangeType(pi.GetValue(item), pi.PropertyType)
                                        ws.Cell(irow, j).Value = str
                                        j += 1
                                    ElseIf pi.PropertyType.IsValueType Then
                                        ' Other value types, such as Integer or Decimal, are
                                        ' written as text with a leading apostrophe, so 42 becomes
                                        ' "'42".
                                        ws.Cell(irow, j).Value = "'" & pi.GetValue(item)
                                        j += 1
                                    Else
                                        Dim str As String = pi.GetValue(item)
                                        ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                        j += 1
                                    End If
                            End Select


                        End If
                        i = i + 1

                    End While

                    irow += 1
                Next
            End If


            ' RangeUsed spans the header and all data rows, giving a thick outer frame and thin
            ' inner grid lines. It needs at least one written cell, so an empty cols array ends in
            ' the catch.
            ws.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick

            ws.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin


            ws.Columns().AdjustToContents()
            ws.Shrink()
            ' Colours only the first two header cells, A1 and B1.
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)
            Dim saveFile As String
            ' Folder and file name are joined with a backslash, and this full path is what the
            ' method returns.
            saveFile = dirSaveTo + "\" + fileName
            wb.SaveAs(saveFile)

            Return saveFile
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} ExportToExcel {1} ", tag, ex.StackTrace))
            err = ex.StackTrace
            Return ex.StackTrace
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr, passes it to the connection overload and disposes it
    ''' afterwards. Any failure is logged and "" is returned, so an empty string means nothing was
    ''' saved.
    ''' </summary>
    Public Function ExportToExcel(Of T)(ByVal dbStr As String, ByVal pageHeader As String, dirSaveTo As String, fileName As String,
                                        ByVal centersn As Integer, ByVal cols() As String, ByVal colLabels() As String, ByVal colMemos() As String,
                                        ByVal srcList As List(Of T)) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)

                sqlCon.Open()
                Return ExportToExcel(Of T)(sqlCon, pageHeader, dirSaveTo, fileName, centersn, cols, colLabels, colMemos,
                               srcList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("{0} ExportToExcel {1}", tag, ex.StackTrace))
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Unlike the reflection-based overload, header text and notes come from colLabels and
    ''' colMemos, which must be at least as long as cols. A shorter array throws in the header loop,
    ''' and the method then returns "". srcList must not be Nothing, because it is iterated without
    ''' a check.
    ''' </summary>
    Public Function ExportToExcel(Of T)(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, dirSaveTo As String, fileName As String,
                                        ByVal centersn As Integer, ByVal cols() As String, ByVal colLabels() As String, ByVal colMemos() As String,
                                        ByVal srcList As List(Of T)) As String
        Try

            Dim now As Date = Date.Now
            Using wb As XLWorkbook = New XLWorkbook()
            Dim ws = wb.Worksheets.Add(pageHeader)
            ws.Name = pageHeader

            Dim j As Integer = 0
            Dim irow As Integer = 1

            '先处理标题 返回标题有合并，需要双排，同时需要设定第二行备注
            j = 1
            While j <= cols.Count
                ' The same index j-1 picks the name, the label and the memo, so all three arrays
                ' must be in the same order.
                ExcelMergeESheet(ws, irow, j, irow, j, colLabels(j - 1), 10, True, colMemos(j - 1))
                j += 1
            End While
            j += 1
            Dim iCol As Integer = 1
            While iCol <= cols.Count
                ws.Columns(iCol, iCol).Width = 20
                iCol = iCol + 1
            End While
            iCol = iCol + 1

            irow += 1


            Dim i As Integer = 1


            For Each item In srcList
                i = 0
                j = 1
                ' Same packing as the first overload: j advances only for columns whose property
                ' was found.
                While i < cols.Count

                    Dim pi = ModuleSql.GetPropertyByPropertyName(Of T)(item, cols(i))
                    If Not (pi Is Nothing) Then

                        Dim strProto As String = pi.PropertyType.Name.ToLower
                        Select Case strProto
                            Case "string"
                                '此处需要对string进行检查，如果是数字，则加前缀''
                                Dim str As String = pi.GetValue(item)
                                ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                j += 1
                            Case "object"
                                '检查value是否符合string要求
                                Dim str As String = pi.GetValue(item)
                                ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                j += 1


                            Case "datetime"
                                Dim str As Date = pi.GetValue(item)
                                ws.Cell(irow, j).Value = str.ToString("yyyy-MM-dd HH:mm:ss")
                                j += 1
                            Case "boolean"
                                Dim str As Boolean = pi.GetValue(item)
                                ws.Cell(irow, j).Value = ConvertBooleanToYesNo(str)
                                j += 1
                            Case Else
                                If pi.PropertyType.IsEnum Then
                                    Dim str = ChangeType(pi.GetValue(item), pi.PropertyType)
                                    ws.Cell(irow, j).Value = str
                                    j += 1
                                ElseIf pi.PropertyType.IsValueType Then
                                    ws.Cell(irow, j).Value = "'" & pi.GetValue(item)
                                    j += 1
                                Else
                                    Dim str As String = pi.GetValue(item)
                                    ws.Cell(irow, j).Value = IIf(IsNumeric(str), "'" + str, str)
                                    j += 1
                                End If
                        End Select


                    End If
                    i = i + 1

                End While

                irow += 1
            Next


            ws.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick

            ws.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin


            ws.Columns().AdjustToContents()
            ws.Shrink()
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)
            Dim saveFile As String
            saveFile = dirSaveTo + "\" + fileName
            wb.SaveAs(saveFile)

            Return saveFile
            End Using
        Catch ex As Exception
            ' The failure is only logged here. The caller sees nothing but the empty return value.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("{0} ExportToExcel {1} ", tag, ex.StackTrace))
        End Try

        Return ""
    End Function

End Class
