' Manages material records in the materialTable database table: it builds SQL text for insert,
' update, delete and lookup, maps reader rows to ClassMaterialTable objects, and moves lists of
' records to and from Excel workbooks through ClosedXML. Most database operations come in pairs.
' The overload taking a connection string opens a connection and hands it to the overload taking
' an open IDbConnection, and failures are logged and turned into -1, Nothing or an empty string
' instead of being thrown. Init must be called first to fill an in-memory table keyed by cardId,
' which IsContaisMaterial and GetToolsByType read; a timer then calls Init again every syncTime
' minutes on a thread-pool thread. ExportToExcel writes fourteen columns in the same order that
' ImportFromExcel reads them back by position.
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports ClosedXML
Imports ClosedXML.Excel
Imports NetLibrary

Public Class ClassMaterialTableManager
    Implements InterfaceSqlCommon(Of ClassMaterialTable)
    ''' <summary>
    ''' Cache of records keyed by cardId, filled by Init and read by IsContaisMaterial and
    ''' GetToolsByType. The synchronized wrapper guards single adds and lookups made from the timer
    ''' thread, but enumeration also needs the SyncLock used in GetToolsByType. When the database
    ''' holds duplicate cardIds, only the first row read is kept.
    ''' </summary>
    Private toolsTableHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Connection string, organisation code and reload period in minutes from the last Init call,
    ''' kept so that each timer tick can repeat the same load.
    ''' </summary>
    Private _dbStr As String = ""
    Private _orgCode As String = ""
    Private _syncTime As Integer = 30
    ''' <summary>
    ''' WithEvents lets the Handles clause on syncTimer_Elapsed follow whichever Timer instance is
    ''' currently assigned, so each new timer created in Init is wired up without AddHandler.
    ''' </summary>
    Private WithEvents syncTimer As System.Timers.Timer
    ''' <summary>
    ''' Stores the settings, replaces the reload timer and loads every record for orgCode into the
    ''' cache. When orgCode is blank, GetListBy adds no condition and all records are loaded. Only
    ''' cardIds not yet cached are added, so an entry keeps the object from its first load across
    ''' later reloads. If the read fails, GetListBy returns Nothing and the cache is left as it was.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String, ByVal orgCode As String, Optional ByVal syncTime As Integer = 30)
        _dbStr = dbStr
        _orgCode = orgCode
        _syncTime = syncTime
        ' The old timer is stopped and disposed before the new one is made, so repeated calls,
        ' including calls from the timer itself, leave one running timer.
        If syncTimer IsNot Nothing Then
            syncTimer.Stop()
            syncTimer.Dispose()
        End If
        syncTimer = New System.Timers.Timer
        With syncTimer
            ' Converts minutes to milliseconds: syncTime 30 gives 1,800,000. The Integer product
            ' overflows above 35791 minutes (35792 × 60000 = 2,147,520,000), and Timer.Interval
            ' rejects zero or less, so syncTime must lie in 1 to 35791. Either error is thrown out
            ' of Init after the fields are stored and before the cache is loaded.
            .Interval = 1000 * 60 * syncTime
            .Start()
        End With
        ' Empty materialID, name and type filters add no condition, so only orgCode narrows this
        ' load.
        Dim toolsList1 As List(Of ClassMaterialTable) = GetListBy(dbStr, "", "", "", False, orgCode)
        If (Not toolsList1 Is Nothing) Then
            For Each tl As ClassMaterialTable In toolsList1
                If Not toolsTableHash.ContainsKey(tl.cardId) Then
                    toolsTableHash.Add(tl.cardId, tl)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread because no SynchronizingObject is set, so a reload can overlap
    ''' reads from other threads.
    ''' </summary>
    Private Sub syncTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        ' Each reload uses the syncTime that the last Init call passed.
        Init(_dbStr, _orgCode, _syncTime)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside the quoted SQL literals built
    ''' below: a'b becomes a''b. Numbers and dates are formatted straight into the SQL and do not
    ''' pass through here.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Looks up the cache only, so the result reflects the last Init load rather than the database.
    ''' The Hashtable indexer gives Nothing for an unknown key, so Nothing means the card is not
    ''' cached. A Nothing rfid throws to the caller.
    ''' </summary>
    Public Function IsContaisMaterial(ByVal rfid As String) As ClassMaterialTable
        Return toolsTableHash.Item(rfid)
    End Function
    Public Function GetToolsByType(ByVal toolType As String) As List(Of ClassMaterialTable)
        Dim tmpL As List(Of ClassMaterialTable)
        ' The synchronized wrapper does not protect enumeration of Values, so this lock keeps a
        ' concurrent Init add from changing the table mid-query. materialType must match exactly.
        SyncLock toolsTableHash.SyncRoot
            tmpL = (From obj In toolsTableHash.Values
                    Select tl = CType(obj, ClassMaterialTable)
                    Select tl Where tl.materialType = toolType).ToList
        End SyncLock

        Return tmpL

    End Function
    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. If the connection
    ''' cannot be opened, the error is logged and an empty string is returned, the same failure
    ''' value the other overload uses.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String,
                                  ByVal dirSaveTo As String, ByVal fileName As String, ByVal reportList As List(Of ClassMaterialTable)) As String
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return ExportToExcel(sqlcon, pageHeader, dirSaveTo, fileName, reportList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds a one-sheet workbook named after pageHeader, with a header row and one row per item,
    ''' saves it and returns the full path. Any error is logged and gives an empty string instead. A
    ''' Nothing reportList still produces a file holding only the header row.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String,
                                  ByVal dirSaveTo As String, ByVal fileName As String, ByVal reportList As List(Of ClassMaterialTable)) As String
        Try
            Dim tmpNowTime As DateTime = Now
            Using wb As XLWorkbook = New XLWorkbook
                Dim sheet1 As IXLWorksheet
                sheet1 = wb.Worksheets.Add(pageHeader)
                sheet1.Name = pageHeader
                ' curc tracks the column and curr the row; each header cell is written by
                ' ExcelMergeESheet over a one-cell range on row 1.
                Dim curc As Integer = 0
                Dim curr As Integer = 1
                curc = 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "序号", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "物料名称", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "物料类型", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "入库数量", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "单位", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "放置位置", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "剩余数量", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "条码/编号", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "描述", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "入库日期", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "使用年限", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "是否报废", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "物料编号", 10, True, "")
                curc += 1
                ExcelMergeESheet(sheet1, curr, curc, curr, curc, "备注", 10, True, "")
                ' After fourteen headers curc is 14, which bounds the header colour and the data
                ' font ranges below.
                Dim columnCount As Integer = curc

                ' Widths follow the header order, from 8.38 for column 1 to 50 for column 14.
                Dim tmpC As Integer = 1
                sheet1.Columns(tmpC, tmpC).Width = 8.38
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 20
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 20
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 15
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 10
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 30
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 20
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 30
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 50
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 20
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 10
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 30
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 30
                tmpC += 1
                sheet1.Columns(tmpC, tmpC).Width = 50
                tmpC += 1
                ' Data starts on row 2, directly under the header.
                curr += 1
                If Not reportList Is Nothing Then
                    ' cou numbers the rows 1, 2, 3 in list order. The record's own sn is not
                    ' written, so column 1 of an export holds this counter rather than a database
                    ' key.
                    Dim cou As Integer = 1
                    For Each k As ClassMaterialTable In reportList
                        curc = 1
                        sheet1.Cell(curr, curc).Value = cou
                        curc += 1
                        ' Columns here must stay in header order, because ImportFromExcel reads
                        ' them back by position.
                        sheet1.Cell(curr, curc).Value = k.materialName
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.materialType
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.inboundCount
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.unit
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.place
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.remainCount
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.cardId
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.details
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.inBoudDate
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.serviceInYear
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.isInvalidate
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.materialID
                        curc += 1
                        sheet1.Cell(curr, curc).Value = k.memo
                        curc += 1
                        curc += 1
                        curr += 1
                        cou += 1
                    Next
                End If
                ' RangeUsed spans the header and every data row, which gives a thick outer frame
                ' and a thin inner grid.
                sheet1.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
                sheet1.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
                ExcelSetCellBackGroundESheet(sheet1, 1, 1, 1, columnCount, XLColor.Orange)
                ' Font, size 10 and left alignment cover rows 2 through Count + 1; for three items
                ' that is rows 2 to 4 across columns 1 to 14.
                If Not reportList Is Nothing Then NetLibrary.ModuleExcel.ExcelSetCellsFont(sheet1, 2, 1, reportList.Count + 1, columnCount, 10, "宋体", True, XLAlignmentHorizontalValues.Left)
                ' Joined with a single backslash, so directory reports and file m.xlsx give
                ' reports\m.xlsx.
                Dim tmpFn As String = dirSaveTo & "\" & fileName
                wb.SaveAs(tmpFn)
                Return tmpFn
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reads every worksheet in sr, turns each data row into a record for orgCode, then inserts all
    ''' parsed records through sqlCon. Returns an empty string when everything succeeded. Otherwise
    ''' it returns 存在错误： followed by the failing items with no separator, such as 第3行第5行 for rows 3
    ''' and 5. If the workbook cannot be read, it returns the exception message.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As System.IO.MemoryStream, ByVal sqlCon As IDbConnection, ByVal orgCode As String) As String
        Try
            Dim sbErr As Text.StringBuilder = New Text.StringBuilder
            Using wb As XLWorkbook = New XLWorkbook(sr)


                Dim lst As List(Of ClassMaterialTable) = New List(Of ClassMaterialTable)
                For Each sheet1 As IXLWorksheet In wb.Worksheets
                    Dim coutc As Integer = sheet1.ColumnCount
                    ' row counts rows as they are enumerated and restarts at 1 for each sheet, so
                    ' the first row of every sheet is taken as a header and skipped.
                    Dim row As Integer = 1 '第一行
                    For Each rowData As IXLRow In sheet1.Rows
                        ' tmpRowId is the column index, reset to 1 for each row.
                        Dim tmpRowId As Integer = 1
                        If row > 1 Then '大于1开始才导入数据
                            Try
                                Dim tmp As ClassMaterialTable = New ClassMaterialTable
                                With tmp
                                    ' A blank first column skips the row. row is advanced here
                                    ' because Continue For bypasses the increment at the bottom of
                                    ' the loop.
                                    If rowData.Cell(tmpRowId).Value.ToString.Length = 0 Then
                                        row += 1
                                        Continue For
                                    End If

                                    ' Column 1 must hold an integer or the row is rejected. The
                                    ' value goes into sn, which Insert does not write. Any failed
                                    ' conversion below also throws into the Catch, which drops the
                                    ' whole row and records its number.
                                    .sn = CInt(rowData.Cell(tmpRowId).Value)
                                    tmpRowId += 1
                                    .materialName = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .materialType = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    ' CDec and, below, CDate parse with the current culture, so
                                    ' text cells must use that culture's number and date formats.
                                    .inboundCount = CDec(Trim(CStr(rowData.Cell(tmpRowId).Value)))
                                    tmpRowId += 1
                                    .unit = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .place = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .remainCount = CDec(Trim(CStr(rowData.Cell(tmpRowId).Value)))
                                    tmpRowId += 1
                                    .cardId = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .details = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .inBoudDate = CDate(Trim(CStr(rowData.Cell(tmpRowId).Value)))
                                    tmpRowId += 1
                                    .serviceInYear = CDec(Trim(CStr(rowData.Cell(tmpRowId).Value)))
                                    tmpRowId += 1
                                    .isInvalidate = CBool(Trim(CStr(rowData.Cell(tmpRowId).Value)))
                                    tmpRowId += 1
                                    .materialID = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    .memo = Trim(CStr(rowData.Cell(tmpRowId).Value))
                                    tmpRowId += 1
                                    ' Every imported record gets the caller's orgCode, whatever
                                    ' the sheet holds.
                                    .orgCode = orgCode
                                End With
                                lst.Add(tmp)
                            Catch ex As Exception
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ ImportFromExcel")
                                sbErr.AppendFormat("第{0}行", row)
                            End Try
                        End If

                        row += 1
                    Next
                Next

                ' Inserts start only after all sheets are parsed. Rows that parsed are therefore
                ' inserted even when others failed, and both kinds of error end up in one message.
                If Not lst Is Nothing AndAlso lst.Count > 0 Then
                    For Each tmp As ClassMaterialTable In lst
                        ' A failed insert is logged there with -1 and its cardId is added to the
                        ' returned text. cardIds are not checked against existing rows.
                        If Insert(sqlCon, tmp) <= 0 Then
                            sbErr.AppendFormat("条码{0}", tmp.cardId)
                        End If
                    Next
                End If
                Dim res As String = sbErr.ToString
                If res.Length > 0 Then
                    Return "存在错误：" & res
                Else
                    Return res
                End If
            End Using


        Catch ex As Exception
            ' An unreadable stream or workbook lands here. The bare message is returned without
            ' the 存在错误： prefix and without logging.
            Return ex.Message
        End Try
    End Function

#Region "基本操作"
    ''' <summary>
    ''' Opens a connection and deletes by t.sn through the connection overload; returns -1 if the
    ''' connection fails.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Delete
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Delete(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes the row whose sn equals t.sn and returns what SqlExecuteNonQuery returns. A Nothing
    ''' t throws inside the Try, which logs the error and returns -1.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Delete
        Try
            Dim tmpSel As String = String.Format("delete from materialTable where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, tmpSel)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and calls DeleteBySn with the given sn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).DeleteByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteBySn(sqlcon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' sn is an Integer, so it is formatted into the SQL without quotes or escaping.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).DeleteByFlag
        Try
            Dim tmpSel As String = String.Format("delete from materialTable where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, tmpSel)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing without querying; GetClassByCardId is the lookup that reads the database.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassMaterialTable Implements InterfaceSqlCommon(Of ClassMaterialTable).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassMaterialTable Implements InterfaceSqlCommon(Of ClassMaterialTable).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the cardId lookup; returns Nothing if the connection fails.
    ''' </summary>
    Public Function GetClassByCardId(ByVal dbStr As String, ByVal cardId As String) As ClassMaterialTable Implements InterfaceSqlCommon(Of ClassMaterialTable).GetClassByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByCardId(sqlcon, cardId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first row with exactly this cardId, or Nothing when none matches or mapping
    ''' fails. Returning inside the Using still disposes the reader.
    ''' </summary>
    Public Function GetClassByCardId(ByVal sqlCon As IDbConnection, ByVal cardId As String) As ClassMaterialTable Implements InterfaceSqlCommon(Of ClassMaterialTable).GetClassByFlag
        Try
            Dim tmpSel As String = String.Format("select * from materialTable where cardId='{0}'", EscapeSql(cardId))
            Using r As IDataReader = SqlGetReader(sqlCon, tmpSel, "ClassMaterialTableManager_ GetClassByCardId")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps a reader row by column name. CStr, CDec, CBool, CInt and CDate do not accept DBNull, so
    ''' a NULL in any mapped column throws, is logged and yields Nothing. The list methods then
    ''' leave that row out.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassMaterialTable Implements InterfaceSqlCommon(Of ClassMaterialTable).GetClassFromReader
        Try
            Return New ClassMaterialTable() With {
            .cardId = CStr(r("cardId")),
               .inboundCount = CDec(r("inboundCount")),
               .remainCount = CDec(r("remainCount")),
               .details = CStr(r("details")),
               .isInvalidate = CBool(r("isInvalidate")),
               .materialID = CStr(r("materialID")),
               .memo = CStr(r("memo")),
               .place = CStr(r("place")),
               .serviceInYear = CDec(r("serviceInYear")),
               .sn = CInt(r("sn")),
               .inBoudDate = CDate(r("inBoudDate")),
               .materialName = CStr(r("materialName")),
               .materialType = CStr(r("materialType")),
               .unit = CStr(r("unit")),
               .orgCode = CStr(r("orgCode"))
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetClassByCardId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without querying; GetListBy and GetListByMaterialID do the reading.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassMaterialTable) Implements InterfaceSqlCommon(Of ClassMaterialTable).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassMaterialTable) Implements InterfaceSqlCommon(Of ClassMaterialTable).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of GetListBy; returns Nothing if the connection cannot be opened.
    ''' </summary>
    Public Function GetListBy(ByVal dbStr As String, ByVal materialID As String, materialName As String, materialType As String,
                                isInvalide As Boolean, ByVal orgCode As String) As List(Of ClassMaterialTable)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListBy(sqlcon, materialID, materialName, materialType, isInvalide, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a select with one equality condition for each non-blank filter. It returns an empty
    ''' list when nothing matches and Nothing on error, which is why Init checks for Nothing.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal materialID As String, materialName As String, materialType As String,
                                isInvalide As Boolean, ByVal orgCode As String) As List(Of ClassMaterialTable)
        Try
            Dim tmpSel As String = String.Format("select * from materialTable ")
            Dim tmpL As List(Of String) = New List(Of String)
            ' Microsoft.VisualBasic Trim turns Nothing into an empty string, so a Nothing filter
            ' behaves like an empty one and adds no condition.
            materialID = Trim(materialID)
            materialName = Trim(materialName)
            materialType = Trim(materialType)
            orgCode = Trim(orgCode)
            If materialID.Length > 0 Then
                Dim tmpStr As String = String.Format(" materialID='{0}' ", EscapeSql(materialID))
                tmpL.Add(tmpStr)
            End If
            If orgCode.Length > 0 Then
                Dim tmpStr As String = String.Format(" orgCode='{0}' ", EscapeSql(orgCode))
                tmpL.Add(tmpStr)
            End If

            If materialName.Length > 0 Then
                Dim tmpStr As String = String.Format(" materialName='{0}' ", EscapeSql(materialName))
                tmpL.Add(tmpStr)
            End If

            If materialType.Length > 0 Then
                Dim tmpStr As String = String.Format(" materialType='{0}' ", EscapeSql(materialType))
                tmpL.Add(tmpStr)
            End If

            ' Conditions are joined with and in the order materialID, orgCode, materialName,
            ' materialType. For example, orgCode 01 and materialType A give select * from
            ' materialTable where orgCode='01' and materialType='A', padded with extra spaces.
            ' With no conditions, every row is returned.
            If tmpL.Count > 0 Then
                Dim tmpStr As String = String.Join(" and ", tmpL)
                tmpSel = String.Format(" {0} where {1} ", tmpSel, tmpStr)
            End If

            Dim tmpList As List(Of ClassMaterialTable) = New List(Of ClassMaterialTable)
            Using r As IDataReader = SqlGetReader(sqlCon, tmpSel, "ClassMaterialTableManager_ GetListBy")
                While r.Read
                    Dim tmp As ClassMaterialTable = GetClassFromReader(r)
                    If tmp IsNot Nothing Then
                        tmpList.Add(tmp)
                    End If
                End While
            End Using
            Return tmpList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form; returns Nothing if the connection cannot be opened.
    ''' </summary>
    Public Function GetListByMaterialID(ByVal dbStr As String, ByVal materialID As String) As List(Of ClassMaterialTable) Implements InterfaceSqlCommon(Of ClassMaterialTable).GetListByFlag
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByMaterialID(sqlcon, materialID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetListByMaterialID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact match on the trimmed materialID. An empty or Nothing id becomes materialID='' and
    ''' matches only rows whose materialID is empty.
    ''' </summary>
    Public Function GetListByMaterialID(ByVal sqlCon As IDbConnection, ByVal materialID As String) As List(Of ClassMaterialTable) Implements InterfaceSqlCommon(Of ClassMaterialTable).GetListByFlag
        Try
            Dim tmpSel As String = String.Format("select * from materialTable where materialID='{0}'", EscapeSql(Trim(materialID)))
            Dim tmpList As List(Of ClassMaterialTable) = New List(Of ClassMaterialTable)
            Using r As IDataReader = SqlGetReader(sqlCon, tmpSel, "ClassMaterialTableManager_ GetListByMaterialID")
                While r.Read
                    Dim tmp As ClassMaterialTable = GetClassFromReader(r)
                    If tmp IsNot Nothing Then
                        tmpList.Add(tmp)
                    End If
                End While
            End Using
            Return tmpList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ GetListByMaterialID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and delegates to the connection overload; returns -1 if the connection
    ''' fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Insert
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Insert(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts every field except sn, which is left to the database. Text values are trimmed and
    ''' escaped. inboundCount, remainCount and serviceInYear go in unquoted and inBoudDate goes in
    ''' quoted, all formatted by String.Format with the current culture, so the SQL depends on that
    ''' culture's decimal separator and date format.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Insert
        Try
            With t
                ' CByte turns True into 255 and False into 0, and the value is written as a bare
                ' number.
                Dim tmpIsIn As Byte = CByte(CBool(.isInvalidate))
                Dim tmpInsert As String = String.Format("INSERT INTO materialTable " &
                 " (materialName, materialType, inboundCount, unit, place, remainCount, cardID, details, inBoudDate, serviceInYear, " &
                 " isInvalidate, materialID, memo, orgCode) " &
                 " VALUES ('{0}','{1}',{2},'{3}','{4}',{5},'{6}','{7}','{8}',{9}," &
                 "{10},'{11}','{12}','{13}')",
                                         EscapeSql(Trim(.materialName)), EscapeSql(Trim(.materialType)), .inboundCount, EscapeSql(Trim(.unit)), EscapeSql(Trim(.place)), .remainCount, EscapeSql(Trim(.cardId)), EscapeSql(Trim(.details)), .inBoudDate, .serviceInYear,
                                         tmpIsIn, EscapeSql(Trim(.materialID)), EscapeSql(Trim(.memo)), EscapeSql(Trim(.orgCode)))
                Return SqlExecuteNonQuery(sqlCon, tmpInsert)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and delegates to the connection overload; returns -1 if the connection
    ''' fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Update
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Update(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every field of the row whose sn equals t.sn, using the same trimming, escaping
    ''' and culture formatting as Insert. An sn that matches no row changes nothing.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassMaterialTable) As Integer Implements InterfaceSqlCommon(Of ClassMaterialTable).Update
        Try
            With t
                Dim tmpIsIn As Byte = CByte(CBool(.isInvalidate))
                Dim tmpUpdate As String = String.Format(" UPDATE materialTable " &
                 " SET materialName ='{0}', materialType ='{1}', inboundCount ={2}, unit ='{3}', place ='{4}', remainCount ={5}, cardID ='{6}', details ='{7}', inBoudDate ='{8}', serviceInYear ={9}, " &
                 "isInvalidate ={10}, materialID ='{11}', " &
                 " memo ='{12}', orgCode ='{13}' where sn={14} ",
                                         EscapeSql(Trim(.materialName)), EscapeSql(Trim(.materialType)), .inboundCount, EscapeSql(Trim(.unit)), EscapeSql(Trim(.place)), .remainCount, EscapeSql(Trim(.cardId)), EscapeSql(Trim(.details)), .inBoudDate, .serviceInYear,
                                         tmpIsIn, EscapeSql(Trim(.materialID)),
                                         EscapeSql(Trim(.memo)), EscapeSql(Trim(.orgCode)), .sn)
                Return SqlExecuteNonQuery(sqlCon, tmpUpdate)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMaterialTableManager_ Update")
        End Try
        Return -1
    End Function
#End Region
End Class
