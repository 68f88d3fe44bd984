' Keeps tool records in the toolsTable database table. It reads, inserts, updates and deletes them
' through SQL text built with String.Format, writes a tool list to an Excel sheet with ClosedXML,
' and reads tools back from one. Most operations come in pairs: the overload taking a connection
' string opens a connection, passes it to the overload taking an open IDbConnection, and disposes
' it, so callers that already hold a connection can run several calls on it. Reader-based queries
' turn each row into a ClassToolsTable through GetClassFromReader. Init loads one organization's
' tools into two synchronized Hashtables, and a timer calls Init again on every tick to reload
' them; the in-memory lookups read from these tables. Failures are logged through ClassMyLog and
' returned as Nothing, -1 or an empty string rather than thrown.
Imports CommonDll
Imports NetLibrary.ModuleConvert
Imports NetLibrary.ModuleExcel
Imports NetLibrary.ModuleSql

Public Class ClassToolsTableManager
    Implements InterfaceSqlCommon(Of ClassToolsTable)

#Region "保存所有工机具信息"
    ''' <summary>
    ''' In-memory index from cardId to ClassToolsTable, rebuilt by Init. When several rows share a
    ''' cardId, only the first one read is kept. The synchronized wrapper guards single calls, but
    ''' enumerating it needs a lock on SyncRoot, as GetToolsByType does.
    ''' </summary>
    Dim toolsTableHash As Hashtable = Hashtable.Synchronized(New Hashtable())

#End Region

#Region "保存所有工机具信息"
    ''' <summary>
    ''' In-memory index from sn to ClassToolsTable, filled by Init in the same pass as
    ''' toolsTableHash and looked up by IsContainsTools.
    ''' </summary>
    Dim toolsTableHashByToolsSN As Hashtable = Hashtable.Synchronized(New Hashtable())

#End Region

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside a '...' SQL literal. For example,
    ''' O'Neil becomes O''Neil. Only text columns pass through here; numbers and dates are formatted
    ''' into the SQL directly.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

#Region "获取当前已有工器具账目中有实物但不在工器具框中的信息"
    ''' <summary>
    ''' Connection-string overload. It opens a connection for this call alone, and any failure to
    ''' connect is logged and returns Nothing.
    ''' </summary>
    Public Function GetToolsNotAssignedInToolsBox(dbStr As String, orgCode As String) As List(Of ClassToolsTable)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetToolsNotAssignedInToolsBox(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetToolsNotAssignedInToolsBox")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects the tools of one organization whose sn appears nowhere in toolsSite.toolsSn. The
    ''' result is an empty list when every tool is placed, and Nothing when the query throws.
    ''' </summary>
    Public Function GetToolsNotAssignedInToolsBox(sqlCon As IDbConnection, orgCode As String) As List(Of ClassToolsTable)
        Try
            Dim sqlStr = String.Format("select * from toolstable where orgCode='{0}' and toolsTable.sn not in
(select toolsSn from toolsSite)", EscapeSqlText(Trim(orgCode)))
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetToolsNotAssignedInToolsBox")
                Dim _data As New List(Of ClassToolsTable)
                While sr.Read()
                    ' Rows that GetClassFromReader cannot convert come back as Nothing and are
                    ' left out instead of failing the whole list.
                    Dim t = GetClassFromReader(sr)
                    If t IsNot Nothing Then
                        _data.Add(t)
                    End If
                End While
                Return _data
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetToolsNotAssignedInToolsBox")
        End Try

        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on syncTimer_Elapsed attaches to whichever
    ''' timer instance Init last assigned.
    ''' </summary>
    Private WithEvents syncTimer As Timers.Timer

    ''' <summary>
    ''' The connection string, organization and interval from the last Init call. The timer handler
    ''' reads these to repeat the same reload.
    ''' </summary>
    Private _dbStr As String = ""
    Private _orgCode As String = ""
    Private _syncTime As Integer = 30

#Region "每30秒更新toolsTableHash和toolsTableHashByToolsSN "
    ''' <summary>
    ''' Restarts the reload timer and then rebuilds both indexes from the database. The interval is
    ''' syncTime seconds; with the default of 30, Interval becomes 1000 * 30 = 30000 ms. Any earlier
    ''' timer is disposed first, so each call, including the one made from the timer's own tick,
    ''' leaves one running timer.
    ''' </summary>
    Public Sub Init(dbStr As String, orgCode As String, Optional syncTime As Integer = 30)
        _dbStr = dbStr
        _orgCode = orgCode
        _syncTime = syncTime
        If syncTimer IsNot Nothing Then syncTimer.Dispose()
        syncTimer = New Timers.Timer
        Dim t = syncTimer
        t.Interval = 1000 * syncTime
        t.Start()

        ' Empty materialID, toolName and toolType add no conditions in GetListBy, so only orgCode
        ' filters the load. An empty orgCode adds no condition either, which loads every
        ' organization.
        Dim _tbList = GetListBy(dbStr, "", "", "", False, orgCode)

        ' When the load fails, GetListBy returns Nothing, and the previous contents of both
        ' indexes are kept instead of being cleared.
        If _tbList IsNot Nothing Then
            toolsTableHashByToolsSN.Clear()
            toolsTableHash.Clear()

            For Each toolsTableTmp As ClassToolsTable In _tbList
                ' A duplicate key would make Hashtable.Add throw, so each index keeps the first
                ' row it meets for a given cardId or sn.
                If Not toolsTableHash.ContainsKey(toolsTableTmp.cardId) Then
                    toolsTableHash.Add(toolsTableTmp.cardId, toolsTableTmp)
                End If
                If Not toolsTableHashByToolsSN.ContainsKey(toolsTableTmp.sn) Then
                    toolsTableHashByToolsSN.Add(toolsTableTmp.sn, toolsTableTmp)
                End If

            Next
            ClassMyLog.WriteEntry(String.Format("toolsTableHash:{0},toolsTableHashByToolsSN:{1}", toolsTableHash.Count, toolsTableHashByToolsSN.Count))
        End If

    End Sub

    ''' <summary>
    ''' Looks a tool up by sn in the cached index and returns the ClassToolsTable itself. A
    ''' Hashtable indexer gives Nothing for a missing key, so an unknown sn returns Nothing. The
    ''' result reflects the last reload, not the live table.
    ''' </summary>
    Public Function IsContainsTools(sn As Integer) As ClassToolsTable
        Return toolsTableHashByToolsSN(sn)
    End Function
    Private Sub syncTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        ' Init is called here with the caller's syncTime, so the interval is kept across ticks.
        ' Elapsed runs on a thread-pool thread, which is why both indexes are synchronized
        ' hashtables.
        Init(_dbStr, _orgCode, _syncTime)
    End Sub

#End Region
    ''' <summary>
    ''' Cached lookup by cardId; an unknown key returns Nothing.
    ''' </summary>
    Public Function IsContaisTools(rfid As String) As ClassToolsTable
        Return toolsTableHash.Item(rfid)
    End Function

#Region "getToolsByType"
    ''' <summary>
    ''' Filters the cardId index for an exact toolType match. The lock on SyncRoot is held while the
    ''' values are enumerated, so a concurrent reload cannot change the table in the middle of the
    ''' enumeration. Because the cardId index keeps one tool per cardId, tools whose cardId repeats
    ''' appear once.
    ''' </summary>
    Public Function GetToolsByType(toolType As String) As List(Of ClassToolsTable)
        SyncLock toolsTableHash.SyncRoot
            Return toolsTableHash.Values.Cast(Of ClassToolsTable).Select(Function(tl) tl).Where(Function(tl) tl.toolType = toolType).ToList
        End SyncLock
    End Function

#End Region
#Region "导出"

    ''' <summary>
    ''' The export itself reads nothing from the database. This overload only opens a connection to
    ''' pass to the other overload, so a connection failure makes it return "" without writing a
    ''' file.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, reportList As List(Of ClassToolsTable)) As String
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, reportList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZenrirenBackServiceOnlineReportNormalManager_ ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds a workbook with header cells in row 1 and one row per tool below them, saves it as
    ''' dirSaveTo\fileName, and returns that full path. It returns "" after logging on any failure.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, reportList As List(Of ClassToolsTable)) As String
        Try
            Dim timeNow = Now
            Using wk As New ClosedXML.Excel.XLWorkbook
            ' Add a Worksheet
            Dim ws As ClosedXML.Excel.IXLWorksheet = wk.Worksheets.Add(pageHeader)
            ws.Name = pageHeader
            Dim indexCol As Integer = 0

            Dim indexRow = 1
            indexCol = 1

            ' With the same start and end cell, ExcelMergeESheet fills a single header cell.
            ' Sixteen headers are written in columns 1 to 16, and countCol ends at 16 for the fill
            ' and font ranges below.
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "序号", 10, True, "")

            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "工机具名称", 10, True, "")

            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "类型", 10, True, "")

            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "数量", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "单位", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "放置位置", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "条码/编号", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "描述", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "入库日期", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "使用年限", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "是否报废", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "物料编号", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "备注", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "使用频次", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "最后使用日期", 10, True, "")
            indexCol += 1
            ExcelMergeESheet(ws, indexRow, indexCol, indexRow, indexCol, "是否在位", 10, True, "")
            Dim countCol = indexCol
            Dim indexForColWidth = 1
            ' Sixteen widths follow, one per header column in the same order, starting with the
            ' sequence-number column.
            ws.Columns(indexForColWidth, indexForColWidth).Width = 8.38
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 20
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 20
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 15
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 10
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 50
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 20
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 10
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 10
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ws.Columns(indexForColWidth, indexForColWidth).Width = 30
            indexForColWidth += 1
            ' Data rows start at row 2, directly under the header.
            indexRow += 1

            If reportList IsNot Nothing Then
                Dim indexList = 1
                ' Each tool fills columns 1 to 17. Columns 2 to 16 hold the fields in the same
                ' order that ImportFromExcel reads them. Column 1 gets a running number starting
                ' at 1 rather than sn, and column 17 gets orgCode with no header above it.
                For Each tlTmp In reportList
                    indexCol = 1
                    ws.Cell(indexRow, indexCol).Value = indexList
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.toolName
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.toolType

                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.amount

                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.unit
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.place
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.cardId
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.details
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.storeDate
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.serviceInYear
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.isInvalidate
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.materialID
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.memo
                    indexCol += 1
                    ' The frequency value is written with a leading apostrophe prefixed, as text.
                    ws.Cell(indexRow, indexCol).Value = "'" & tlTmp.frequency
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.lastUseDate
                    indexCol += 1
                    ' Written as the text from ConvertBooleanToYesNo; ImportFromExcel reads this
                    ' column back with ConvertYesNoToBoolean.
                    ws.Cell(indexRow, indexCol).Value = ConvertBooleanToYesNo(tlTmp.isOnSite)
                    indexCol += 1
                    ws.Cell(indexRow, indexCol).Value = tlTmp.orgCode


                    indexCol += 1

                    indexRow += 1
                    indexList += 1
                Next
            End If
            ' RangeUsed spans row 1 through the last data row and includes the unheaded orgCode
            ' column 17, so the borders cover it as well.
            ws.RangeUsed.Style.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thick
            ws.RangeUsed.Style.Border.InsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, countCol, ClosedXML.Excel.XLColor.Orange)
            ' Styles only the data rows. With 3 tools, rows 2 to 4 (reportList.Count + 1) across
            ' columns 1 to countCol get size 10, bold and left alignment.
            ExcelSetCellsFont(ws, 2, 1, reportList.Count + 1, countCol, 10, "宋体", True, ClosedXML.Excel.XLAlignmentHorizontalValues.Left)

            ' The directory and file name are joined with a plain backslash; no directory is
            ' created here, so the target folder must already exist for SaveAs to succeed.
            Dim finalNameDirPath = dirSaveTo & "\" & fileName
            wk.SaveAs(finalNameDirPath)
            Return finalNameDirPath
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ ExportToExcel")
        End Try
        Return ""
    End Function
#End Region
    ''' <summary>
    ''' Reads every worksheet of the workbook in the stream and inserts each data row into
    ''' toolsTable under the given orgCode. It returns "" when everything succeeds, a message
    ''' starting with 存在错误： that lists the failed rows and inserts, or the exception text when the
    ''' workbook itself cannot be read.
    ''' </summary>
    Public Function ImportFromExcel(sr As System.IO.MemoryStream, sqlCon As IDbConnection, orgCode As String) As String
        Try

            Dim returnError As New Text.StringBuilder
            Dim closedXMLWK As New ClosedXML.Excel.XLWorkbook(sr)

            Dim toolsTableList = New List(Of ClassToolsTable)

            For Each wsTmp As ClosedXML.Excel.IXLWorksheet In closedXMLWK.Worksheets

                Dim countCellInOneRow = wsTmp.ColumnCount()

                Dim indexRow = 1
                For Each rowTmp As ClosedXML.Excel.IXLRow In wsTmp.Rows()
                    Dim indexCol = 1


                    ' Row 1 of every sheet is taken as the header and skipped; row counting starts
                    ' over on each sheet.
                    If indexRow > 1 Then
                        Try
                            Dim toolsTable As New ClassToolsTable

                            With toolsTable
                                ' A row with an empty first cell is skipped. indexRow is advanced
                                ' here because Continue For jumps past the increment at the bottom
                                ' of the loop; without it, row numbers in later error messages
                                ' would be one too low for each skipped row.
                                If rowTmp.Cell(indexCol).Value.ToString.Length = 0 Then
                                    indexRow += 1
                                    Continue For
                                End If


                                ' Cell values are converted implicitly to each property's type. A
                                ' value that will not convert throws, and the Catch below records
                                ' the row and leaves that tool out of the insert list.
                                .sn = rowTmp.Cell(indexCol).Value
                                indexCol += 1

                                .toolName = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .toolType = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .amount = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .unit = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .place = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .cardId = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .details = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .storeDate = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .serviceInYear = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .isInvalidate = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .materialID = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .memo = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .frequency = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                .lastUseDate = Trim(rowTmp.Cell(indexCol).Value)
                                indexCol += 1

                                ' Parses the yes/no text that ExportToExcel writes in column 16.
                                .isOnSite = ConvertYesNoToBoolean(Trim(rowTmp.Cell(indexCol).Value))
                                indexCol += 1

                                ' orgCode comes from the parameter, never from the sheet, so the
                                ' column 17 values in an exported file are ignored.
                                .orgCode = orgCode
                            End With
                            toolsTableList.Add(toolsTable)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ ImportFromExcel")
                            ' Row labels are appended with no separator. For example, failures on
                            ' rows 3 and 7 give 第3行第7行.
                            returnError.AppendFormat("第{0}行", indexRow)
                        End Try

                    End If

                    indexRow += 1
                Next
            Next

            ' Nothing is inserted until every sheet has been read. A row whose Insert fails is
            ' listed in the returned text by its name. No existing records are looked up, so importing the
            ' same file twice adds the rows twice.
            If toolsTableList IsNot Nothing AndAlso toolsTableList.Count > 0 Then
                For Each toolsTableTmp As ClassToolsTable In toolsTableList
                    ' Insert returns -1 after logging on failure, and the tool name is added to
                    ' the error text. Rows already inserted stay in the table, because no
                    ' transaction is used.
                    If Insert(sqlCon, toolsTableTmp) < 0 Then returnError.AppendFormat("{0},{1}", toolsTableTmp.toolName, "保存失败")
                Next
            End If
            Dim returnString As String = returnError.ToString
            If returnString.Length > 0 Then
                Return "存在错误：" & returnString
            Else
                Return returnString
            End If
        Catch ex As Exception
            ' Failures outside the per-row handler, such as a stream that is not a valid workbook,
            ' return the exception message instead of a formatted error list.
            Return ex.Message
        End Try

    End Function

#Region "--------------------------------------------------------增删查改---------------------------------------------------"
#Region "Delete"
    ''' <summary>
    ''' Deletes the row whose sn equals t.sn. Only sn is used from t. The result is whatever
    ''' SqlExecuteNonQuery returns, or -1 after logging on failure.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Delete
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(sqlCon As IDbConnection, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Delete
        Try
            Dim sqlStr = String.Format("delete from toolsTable where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The interface's DeleteByFlag is implemented by sn, so this runs the same statement as Delete
    ''' with t.sn.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The sn is formatted into the SQL as an unquoted number.
    ''' </summary>
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).DeleteByFlag
        Try
            Dim sqlStr = String.Format("delete from toolsTable where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ DeleteBySn")
        End Try
        Return -1
    End Function
#End Region
#Region "GetClassByFlag"
    ''' <summary>
    ''' Interface member GetClassByFlag for a connection string; the flag is treated as sn.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassToolsTable Implements InterfaceSqlCommon(Of ClassToolsTable).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row found with that sn, or Nothing when none exists. The While exits on
    ''' its first Read, and returning inside Using still disposes the reader.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassToolsTable Implements InterfaceSqlCommon(Of ClassToolsTable).GetClassByFlag
        Try
            Dim sqlStr = String.Format("select * from toolsTable where sn={0}", sn)
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetClassBySn")
                While sr.Read()
                    Return GetClassFromReader(sr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetClassBySn")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup by cardId, with a connection opened for this call.
    ''' </summary>
    Public Function GetClassByCardId(dbStr As String, cardId As String) As ClassToolsTable Implements InterfaceSqlCommon(Of ClassToolsTable).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCardId(sqlCon, cardId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' When several rows share a cardId, the first row the reader returns is used. There is no
    ''' ORDER BY, so which row that is depends on the database.
    ''' </summary>
    Public Function GetClassByCardId(sqlCon As IDbConnection, cardId As String) As ClassToolsTable Implements InterfaceSqlCommon(Of ClassToolsTable).GetClassByFlag
        Try
            Dim sqlStr = String.Format("select * from toolsTable where cardId='{0}'", EscapeSqlText(cardId))
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetClassByCardId")
                While sr.Read()
                    Return GetClassFromReader(sr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Maps columns to properties by name, so column order in the table does not matter, but every
    ''' listed column must exist. Each value is converted implicitly to its property's type. A value
    ''' that cannot convert, DBNull among them, throws; the row is logged and Nothing is returned,
    ''' which the list queries skip.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassToolsTable Implements InterfaceSqlCommon(Of ClassToolsTable).GetClassFromReader
        Try
            Return New ClassToolsTable With {
                    .cardId = r("cardId"),
                .amount = r("amount"),
                .details = r("details"),
                .isInvalidate = r("isInvalidate"),
                .materialID = r("materialID"),
                .memo = r("memo"),
                .place = r("place"),
                 .serviceInYear = r("serviceInYear"),
                .sn = r("sn"),
                .storeDate = r("storeDate"),
                .toolName = r("toolName"),
                .toolType = r("toolType"),
                .unit = r("unit"),
                .orgCode = r("orgCode"),
                .frequency = r("frequency"),
                .lastUseDate = r("lastUseDate"),
                .isOnSite = r("isOnSite")
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassToolsTable) Implements InterfaceSqlCommon(Of ClassToolsTable).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassToolsTable) Implements InterfaceSqlCommon(Of ClassToolsTable).GetListByFlag

        Return Nothing
    End Function

#Region "GetListByOverDate"
    ''' <summary>
    ''' Connection-string overload of GetListByOverDate.
    ''' </summary>
    Public Function GetListByOverDate(dbStr As String, overDate As DateTime, orgCode As String) As List(Of ClassToolsTable)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOverDate(sqlCon, overDate, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListByOverDate")
        End Try
        Return Nothing
    End Function
    Public Function GetListByOverDate(sqlCon As IDbConnection, overDate As DateTime, orgCode As String) As List(Of ClassToolsTable)
        Try
            orgCode = Trim(orgCode)

            ' DATEADD adds serviceInYear as years to storeDate. A tool stored on day D with
            ' serviceInYear 1 is listed once D + 1 year is on or before overDate. overDate is
            ' inserted as its current-culture text, which the server must be able to parse. An
            ' empty orgCode matches only rows whose orgCode is empty, unlike in GetListBy.
            Dim sqlStr = String.Format("select * from toolsTable  where DATEADD(year,serviceInYear,storeDate)<='{0}' and orgCode='{1}'", overDate, EscapeSqlText(orgCode))
            Dim _data As New List(Of ClassToolsTable)
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetListByOverDate")

                While sr.Read()

                    Dim t = GetClassFromReader(sr)
                    If t IsNot Nothing Then
                        _data.Add(t)
                    End If
                End While
            End Using
            ' An empty list means no tool has passed its service life; Nothing means the query
            ' failed.
            Return _data
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListByOverDate")
        End Try

        Return Nothing
    End Function
#End Region


#Region "GetListBy"

    ''' <summary>
    ''' Lists tools matching every non-empty filter. An empty filter adds no condition, so all-empty
    ''' filters return the whole table.
    ''' </summary>
    Public Function GetListBy(dbStr As String, materialID As String, toolName As String, toolType As String, isInvalide As Boolean, orgCode As String) As List(Of ClassToolsTable)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, materialID, toolName, toolType, isInvalide, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    Public Function GetListBy(sqlCon As IDbConnection, materialID As String, toolName As String, toolType As String, isInvalide As Boolean, orgCode As String) As List(Of ClassToolsTable)
        Try

            Dim sqlStr = String.Format("select * from toolsTable ")
            Dim sqlWhereStrList = New List(Of String)
            ' Filters are trimmed before the emptiness test, so a value of spaces counts as empty
            ' and adds no condition.
            materialID = Trim(materialID)
            toolName = Trim(toolName)
            toolType = Trim(toolType)
            orgCode = Trim(orgCode)
            If materialID.Length > 0 Then
                Dim strTmp = String.Format(" materialID='{0}' ", EscapeSqlText(materialID))

                sqlWhereStrList.Add(strTmp)
            End If


            If orgCode.Length > 0 Then
                Dim strTmp = String.Format(" orgCode='{0}' ", EscapeSqlText(orgCode))

                sqlWhereStrList.Add(strTmp)
            End If

            If toolName.Length > 0 Then
                Dim strTmp = String.Format(" toolName='{0}' ", EscapeSqlText(toolName))

                sqlWhereStrList.Add(strTmp)
            End If


            If toolType.Length > 0 Then

                Dim strTmp = String.Format(" toolType='{0}' ", EscapeSqlText(toolType))
                sqlWhereStrList.Add(strTmp)
            End If

            If sqlWhereStrList.Count > 0 Then

                ' For example, materialID M1 and orgCode A build: select * from toolsTable where
                ' materialID='M1' and orgCode='A'. Conditions are joined in the order materialID,
                ' orgCode, toolName, toolType.
                Dim sqlWhereStr = String.Join(" and ", sqlWhereStrList)

                sqlStr = String.Format(" {0} where {1} ", sqlStr, sqlWhereStr)
            End If

            Dim _data As New List(Of ClassToolsTable)
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetListBy")
                While sr.Read()
                    Dim t = GetClassFromReader(sr)
                    If t IsNot Nothing Then
                        _data.Add(t)
                    End If
                End While
            End Using
            Return _data
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListBy")
        End Try
        Return Nothing
    End Function
#End Region


#Region "GetListByMaterialID"
    ''' <summary>
    ''' Another GetListByFlag implementation, here keyed by exact materialID across all
    ''' organizations; orgCode is not filtered.
    ''' </summary>
    Public Function GetListByMaterialID(dbStr As String, materialID As String) As List(Of ClassToolsTable) Implements InterfaceSqlCommon(Of ClassToolsTable).GetListByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByMaterialID(sqlCon, materialID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListByMaterialID")
        End Try
        Return Nothing
    End Function
    Public Function GetListByMaterialID(sqlCon As IDbConnection, materialID As String) As List(Of ClassToolsTable) Implements InterfaceSqlCommon(Of ClassToolsTable).GetListByFlag
        Try
            ' The materialID is trimmed before matching, so surrounding spaces in the argument are
            ' ignored.
            Dim sqlStr = String.Format("select * from toolsTable where materialID='{0}'", EscapeSqlText(Trim(materialID)))
            Dim _data As New List(Of ClassToolsTable)
            Using sr = SqlGetReader(sqlCon, sqlStr, "ClassToolsTableManager_ GetListByMaterialID")

                While sr.Read()

                    Dim t = GetClassFromReader(sr)
                    If t IsNot Nothing Then
                        _data.Add(t)
                    End If
                End While
            End Using
            Return _data
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ GetListByMaterialID")
        End Try

        Return Nothing
    End Function
#End Region


#Region "insert"
    ''' <summary>
    ''' Connection-string overload of Insert; it returns -1 when the connection cannot be opened.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Insert
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts t as a new row. sn is not in the column list, so t.sn is not written. Text fields
    ''' are trimmed and escaped. amount, serviceInYear and frequency go in unquoted, while
    ''' storeDate, lastUseDate and isOnSite go in as quoted text from String.Format using the
    ''' current culture; for example, a Boolean isOnSite becomes 'True'.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Insert
        Try

            With t
                Dim isInvalidate = CByte(.isInvalidate)
                Dim sqlStr = String.Format("INSERT INTO toolsTable  (toolName, toolType, unit, amount, place, cardId, details, storeDate, serviceInYear, isInvalidate, materialID, memo, orgCode, frequency, lastUseDate ,isOnSite) " &
                                          " VALUES ('{0}','{1}','{2}',{3},'{4}','{5}','{6}','{7}',{8},{9},'{10}','{11}','{12}',{13},'{14}','{15}')",
                                           EscapeSqlText(Trim(.toolName)), EscapeSqlText(Trim(.toolType)), EscapeSqlText(Trim(.unit)), .amount, EscapeSqlText(Trim(.place)), EscapeSqlText(Trim(.cardId)), EscapeSqlText(Trim(.details)), .storeDate, .serviceInYear, isInvalidate, EscapeSqlText(Trim(.materialID)), EscapeSqlText(Trim(.memo)), EscapeSqlText(Trim(.orgCode)), .frequency, .lastUseDate, .isOnSite)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Insert")
        End Try
        Return -1
    End Function
#End Region

#Region "Update"
    Public Function Update(dbStr As String, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every column except sn of the row whose sn equals t.sn. Values are formatted the
    ''' same way as in Insert, except that isInvalidate is quoted here.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassToolsTable) As Integer Implements InterfaceSqlCommon(Of ClassToolsTable).Update
        Try

            With t
                Dim isInvalidate = CByte(.isInvalidate)
                Dim sqlStr = String.Format("UPDATE toolsTable  SET  toolName ='{0}', toolType ='{1}', unit ='{2}', amount ={3}, place ='{4}', cardId ='{5}', details ='{6}', " &
                                         " storeDate ='{7}', serviceInYear ={8}, isInvalidate ='{9}', materialID ='{10}', memo ='{11}',orgCode='{12}',frequency={13}," &
                                          " lastUseDate='{14}' ,isOnSite='{15}' where sn={16} ",
                                      EscapeSqlText(Trim(.toolName)), EscapeSqlText(Trim(.toolType)), EscapeSqlText(Trim(.unit)), .amount, EscapeSqlText(Trim(.place)), EscapeSqlText(Trim(.cardId)), EscapeSqlText(Trim(.details)), .storeDate, .serviceInYear, isInvalidate, EscapeSqlText(Trim(.materialID)), EscapeSqlText(Trim(.memo)), EscapeSqlText(Trim(.orgCode)), .frequency, .lastUseDate, .isOnSite, .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string overload of the usage update.
    ''' </summary>
    Public Function Update(dbStr As String, frequency As Integer, lastUseDate As Date, isOnSite As Boolean, sn As Integer) As Integer
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, frequency, lastUseDate, isOnSite, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates only the usage fields of one row. For example, frequency 3, isOnSite True and sn 12
    ''' give: UPDATE toolsTable SET frequency=3, lastUseDate='&lt;date in current culture&gt;',
    ''' isOnSite='True' where sn=12.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, frequency As Integer, lastUseDate As Date, isOnSite As Boolean, sn As Integer) As Integer
        Try

            Dim sqlStr = String.Format("UPDATE toolsTable  SET  frequency={0}," &
                                      " lastUseDate='{1}' ,isOnSite='{2}' where sn={3} ",
                                  frequency, lastUseDate, isOnSite, sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ Update")
        End Try
        Return -1
    End Function

    Public Function UpdateAmountByCardId(dbStr As String, cardID As String, amount As Integer) As Integer
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateAmountByCardId(sqlCon, cardID, amount)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ UpdateAmountByCardId")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sets amount on every row whose cardId equals the trimmed cardID. The result is whatever
    ''' SqlExecuteNonQuery returns, or -1 after logging on failure.
    ''' </summary>
    Public Function UpdateAmountByCardId(sqlCon As IDbConnection, cardID As String, amount As Integer) As Integer
        Try

            Dim sqlStr = String.Format("UPDATE toolsTable  SET  amount ={0} where cardId='{1}' ", amount, EscapeSqlText(Trim(cardID)))
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsTableManager_ UpdateAmountByCardId")
        End Try
        Return -1
    End Function
#End Region

#End Region

End Class
