' Manages driver records and their links to vehicles through an IDbConnection, and keeps an
' in-memory cache of drivers for each terminal. Most data methods come in pairs: one takes a
' connection string, opens a connection in a Using block and forwards to the one that takes an
' open connection. That second method builds the SQL text, runs it through the NetLibrary helpers
' and maps rows with GetClassDriverFromReader or GetDriverVehicleFromReader. Most methods catch
' errors, log them through ClassMyLog and return Nothing, -1, False or an empty string instead of
' throwing. Init must run first to fill driverListHash; after that the monitor's change event
' keeps the cache current, and GetDriverNames reads it under the same SyncRoot lock.
' ImportFromExcel and ExportToExcel share one fixed column layout, and column 18 holds the
' DriverID that decides between insert and update.
Imports NetLibrary
Imports NetLibrary.ModuleSql
Imports System.IO
Imports CommonDll
Imports System.Text
Imports ClosedXML.Excel

''' <summary>
''' Each instance has its own driverListHash and monitor, so GetDriverNames only sees the terminals
''' loaded by this instance's Init.
''' </summary>
Public Class ClassDriverManager
    ''' <summary>
    ''' Cache of drivers keyed by TerminalID, where each value is a List(Of ClassDriver) with one
    ''' entry per driver–vehicle link whose vehicle carries that terminal. The Synchronized wrapper
    ''' only covers single Hashtable calls. The lists inside are changed under SyncRoot by the
    ''' change handler and RemoveCachedLink, and GetDriverNames reads them under the same lock.
    ''' </summary>
    Dim driverListHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal; for example it's
    ''' becomes it''s. Nothing is returned unchanged. Most callers pass Trim(...) first, which
    ''' already turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function SqlQuote(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads every worksheet of the workbook and treats row 1 of each sheet as a header. Each later
    ''' row becomes a ClassDriver for centersn, and the drivers are then inserted or updated. Row
    ''' problems are collected in sb rather than thrown. The result is an empty string on full
    ''' success, or the collected messages behind an error prefix. If the workbook itself cannot be
    ''' read, the result is the bare exception message. The stream must hold a workbook that
    ''' ClosedXML can open.
    ''' </summary>
    Public Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim rtStr As String = ""
            Dim sb As New StringBuilder
            Dim wb As New XLWorkbook(sr)
            Dim driverList As New List(Of ClassDriver)
            ' All sheets feed one driverList, so several sheets in one file are imported together
            ' with the same centersn.
            For Each sheet As IXLWorksheet In wb.Worksheets
                sheet.ColumnCount()
                ' rowIndex restarts at 0 for each sheet, so the header skip and the row numbers in
                ' messages count from the top of each sheet separately.
                Dim rowIndex As Integer = 0
                For Each row As IXLRow In sheet.Rows
                    rowIndex = rowIndex + 1
                    ' Columns follow the ExportToExcel layout: 1 name, 2 address, 3 IC card, 4
                    ' mobile telephone, 5 phone, 6 skipped, 7 ID card (DriverCardId), 8 Other, 9
                    ' end date, 10 to 17 skipped, 18 DriverID.
                    Dim colIndex As Integer = 1
                    If rowIndex > 1 Then
                        Try
                            Dim cd As New ClassDriver
                            With cd
                                ' Trim of a blank cell gives an empty string, so a row without a
                                ' name fails the length test below instead of throwing.
                                .DriverName = Trim(row.Cell(colIndex).Value)
                                If .DriverName.Length = 0 Then
                                    sb.AppendFormat("第{0}行姓名不能为空", rowIndex)
                                    ' Continue For moves on to the next row of the inner loop and
                                    ' discards the half-filled cd. The message (row N: name must
                                    ' not be empty) is appended with no separator from the next
                                    ' one.
                                    Continue For
                                End If
                                colIndex = colIndex + 1
                                .DriverAddress = Trim(row.Cell(colIndex).Value)
                                colIndex = colIndex + 1
                                .DriverICCard = Trim(row.Cell(colIndex).Value)
                                colIndex = colIndex + 1

                                .DriverMobileTelephone = Trim(row.Cell(colIndex).Value)
                                colIndex = colIndex + 1
                                .DriverPhone = Trim(row.Cell(colIndex).Value)
                                colIndex = colIndex + 1
                                ' Column 6 is passed over here, and the export also leaves that
                                ' column empty under its caption.
                                colIndex = colIndex + 1
                                .DriverCardId = Trim(row.Cell(colIndex).Value)
                                ' An empty ID-card column rejects the row with a message. If the
                                ' export's note row is left in the sheet, it fails here, because
                                ' only its first column holds text.
                                If .DriverCardId.Length = 0 Then
                                    sb.AppendFormat("第{0}行身份证不能为空", rowIndex)
                                    Continue For
                                End If
                                colIndex = colIndex + 1
                                .Other = Trim(row.Cell(colIndex).Value)
                                colIndex = colIndex + 1

                                Dim endDate As String = Trim(row.Cell(colIndex).Value)
                                ' A value that IsDate cannot parse, including an empty cell, skips
                                ' the row without a message, so that driver is neither inserted
                                ' nor updated and the caller is not told.
                                If IsDate(endDate) = False Then Continue For
                                .endDate = CDate(endDate)
                                ' Nine steps in total move from the end-date column 9 to column
                                ' 18, past the eight captioned export columns 10 to 17, which the
                                ' import ignores.
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                colIndex = colIndex + 1
                                Dim driverID As String = Trim(row.Cell(colIndex).Value)
                                ' DriverID -1 marks a new driver. Examples: an empty cell gives
                                ' -1, abc gives -1 and 42 gives 42. A numeric text with a fraction
                                ' goes through CInt's rounding, so 41.6 becomes 42.
                                If driverID.Length = 0 Then
                                    .DriverID = -1
                                ElseIf IsNumeric(driverID) Then
                                    .DriverID = CInt(driverID)
                                Else
                                    .DriverID = -1
                                End If

                            End With
                            ' CenterSN always comes from the caller's parameter and never from the
                            ' sheet, so every row of every sheet is tagged with the same centre.
                            cd.CenterSN = centersn
                            ' Nothing is written until all sheets are read, so an exception
                            ' outside the per-row Try returns before any database write.
                            driverList.Add(cd)
                        Catch ex As Exception
                            ' An exception while reading one row is logged and recorded as row N
                            ' followed by the message, and the remaining rows still get read.
                            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassDriverManager_ ImportFromExcel")
                            sb.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)
                        End Try
                    End If
                Next
            Next
            If driverList IsNot Nothing AndAlso driverList.Count > 0 Then

                ' Rows are upserted by DriverID. An ID of -1, or one with no stored driver, is
                ' inserted and the database assigns the key because the insert lists no DriverID.
                ' Any other ID overwrites that driver, CenterSN included. Each driver is written
                ' by its own statements, so drivers written before a failure stay written.
                For Each item In driverList
                    ' GetDriverByDriverid returns Nothing both when no row matches and when its
                    ' query fails, so either case sends the driver down the insert path.
                    If GetDriverByDriverid(item.DriverID, sqlCon) Is Nothing Then
                        If insertDriverNew(item, sqlCon) = -1 Then sb.AppendFormat("司机{0}保存失败", item.DriverName)
                    Else
                        ' UpdateDriver does not write DriverCardId, so the ID card is written by a
                        ' second statement. OrElse skips that statement when the first one returns
                        ' -1. Only -1 counts as a failure; a result of zero rows does not.
                        If UpdateDriver(item, sqlCon) = -1 OrElse UpdateByColumn(sqlCon, "DriverCardId", item.DriverCardId, item.DriverID) = -1 Then sb.AppendFormat("司机{0}保存失败", item.DriverName)
                    End If
                Next
            End If
            rtStr = sb.ToString
            ' Messages are joined with no separator between them. The prefix (there are errors:)
            ' is added only when at least one message was recorded.
            If rtStr.Length > 0 Then rtStr = "存在错误：" + rtStr
            Return rtStr
        Catch ex As Exception
            ' A failure outside the per-row handlers returns the raw message without the prefix,
            ' and nothing is logged for it here.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection from the connection string for the export below and closes it afterwards.
    ''' Returns the saved file path, or an empty string if opening the connection or the export
    ''' fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassDriverManager_ ExportToExcel")
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Writes one sheet named pageHeader. Row 1 holds seventeen captions, then comes one row per
    ''' driver from row 2, one blank row, and an instruction note. DriverID goes into column 18,
    ''' which has no caption; this is the key ImportFromExcel reads back. Returns the full saved
    ''' path, or an empty string after logging any failure.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try
            Dim timeNow As Date = Now
            Dim wb As New XLWorkbook
            Dim sheet As IXLWorksheet = wb.Worksheets.Add(pageHeader)
            sheet.Name = pageHeader
            Dim colIndex As Integer = 0
            Dim rowIndex As Integer = 1
            colIndex = 1
            ' Each ExcelMergeESheet call uses the same cell as start and end, so each caption
            ' fills exactly one cell of row 1, from column 1 to column 17.
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "姓名", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "地址", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "IC卡号", 10)
            colIndex = colIndex + 1

            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "联系电话", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "驾龄", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "驾驶证", 10)

            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "身份证", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "其它", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "有效期", 10)

            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "发证机构", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "驾驶证类别", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "准驾车型", 10)


            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "家庭住址", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "年审日期", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "年审周期", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "驾驶证照片", 10)
            colIndex = colIndex + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sheet, rowIndex, colIndex, rowIndex, colIndex, "驾驶员照片", 10)
            colIndex = colIndex + 1
            ' colIndex is reset to 1, and the seventeen captioned columns each get width 20.
            ' Column 18, which holds DriverID, keeps the default width.
            colIndex = 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            sheet.Columns(colIndex, colIndex).Width = 20
            colIndex = colIndex + 1
            ' Data starts in row 2, directly under the captions, which matches the import skipping
            ' only row 1.
            rowIndex = rowIndex + 1

            ' A centersn of -1 exports every driver, because GetDriverList drops the centre filter
            ' for that value. A Nothing list, from a failed query, still produces a sheet with the
            ' captions, the blank row and the note.
            Dim driverList As List(Of ClassDriver) = GetDriverList(sqlCon, centersn)

            If driverList IsNot Nothing Then
                For Each item As ClassDriver In driverList
                    colIndex = 1
                    sheet.Cell(rowIndex, colIndex).Value = Trim(item.DriverName)
                    colIndex = colIndex + 1
                    sheet.Cell(rowIndex, colIndex).Value = Trim(item.DriverAddress)
                    colIndex = colIndex + 1
                    ' Values go into the same columns ImportFromExcel reads. The IC card, both
                    ' phone numbers and the ID card are written with a leading apostrophe in front
                    ' of the trimmed text.
                    sheet.Cell(rowIndex, colIndex).Value = "'" & Trim(item.DriverICCard)
                    colIndex = colIndex + 1

                    sheet.Cell(rowIndex, colIndex).Value = "'" & Trim(item.DriverMobileTelephone)
                    colIndex = colIndex + 1
                    sheet.Cell(rowIndex, colIndex).Value = "'" & Trim(item.DriverPhone)
                    colIndex = colIndex + 1

                    ' Column 6, captioned driving licence, stays empty, matching the column the
                    ' import skips.
                    colIndex = colIndex + 1

                    sheet.Cell(rowIndex, colIndex).Value = "'" & Trim(item.DriverCardId)
                    colIndex = colIndex + 1
                    sheet.Cell(rowIndex, colIndex).Value = Trim(item.Other)
                    colIndex = colIndex + 1
                    ' Trim of a Date turns it into its text form in the current culture, so the
                    ' end date is stored as text. On import, IsDate has to read that form back
                    ' under the same culture.
                    sheet.Cell(rowIndex, colIndex).Value = Trim(item.endDate)
                    colIndex = colIndex + 1

                    ' Eight steps pass the captioned columns 10 to 17 and leave them empty, so
                    ' DriverID lands in column 18, where the import looks for it.
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    colIndex = colIndex + 1
                    sheet.Cell(rowIndex, colIndex).Value = item.DriverID
                    colIndex = colIndex + 1
                    rowIndex = rowIndex + 1
                Next
            End If
            ' The extra step leaves one blank row between the last driver and the note.
            rowIndex = rowIndex + 1
            colIndex = 1

            ' The note says, roughly, that the driver identifier is the update key and must not be
            ' changed, that it is left empty for a new driver, and that this row is deleted before
            ' importing. It sits in column 1, the name column.
            sheet.Cell(rowIndex, colIndex).Value = "注意：系统以司机标识为更新标识，切记不可修改；当为新增时，此处留空;导入时删除此行"
            ' RangeUsed spans from A1 to the last used cell, which covers column 18 and the note
            ' row. The blank row therefore also gets the thick outer and thin inner borders.
            sheet.RangeUsed.Style.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thick
            sheet.RangeUsed.Style.Border.InsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin

            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(sheet, 1, 1, 1, 2, XLColor.Periwinkle)

            ' dirSaveTo is joined with a backslash, so it should not end in one. For example, the
            ' folder D:\exp and drivers.xlsx give D:\exp\drivers.xlsx, which is also the return
            ' value.
            Dim filePathName As String = dirSaveTo & "\" & fileName
            wb.SaveAs(filePathName)
            Return filePathName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassDriverManager_ ExportToExcel")
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Parses a text file with one driver per line, skipping the first line as a header. Lines that
    ''' ClassDriver.FromTxtLine accepts go into the returned list. The others are appended to
    ''' unformatStr, each after a CRLF, without clearing what the caller passed in. For example,
    ''' header, good, bad gives one driver and an unformatStr ending in CRLF plus the bad line. Any
    ''' exception discards the partial list and returns Nothing.
    ''' </summary>
    Public Function BatchFromTxt(ByVal sr As StreamReader, ByRef unformatStr As String) As List(Of ClassDriver)
        Try
            Dim driverList As New List(Of ClassDriver)
            Dim i As Integer = 0
            While sr.EndOfStream = False
                Dim tempStr As String = sr.ReadLine()
                If i > 0 Then
                    Dim cd As New ClassDriver

                    If cd.FromTxtLine(tempStr) Then
                        driverList.Add(cd)
                    Else
                        unformatStr = unformatStr & vbCrLf & tempStr
                    End If
                End If
                i += 1
            End While
            Return driverList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "BatchFromTxt")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Raises driverVehicleTableChanged, which the handler below receives. It stays Nothing, and
    ''' the handler never runs, unless Init is called with enableMonitor True.
    ''' </summary>
    Private WithEvents driverVehicleTableMonitor As ClassMonitorTableDriverVehicleChange
    ''' <summary>
    ''' Connection string stored by Init; the change handler uses it to re-read each changed driver
    ''' through a connection of its own.
    ''' </summary>
    Dim _dbStr As String = ""
    ''' <summary>
    ''' Optionally starts the driver–vehicle change monitor, then loads every row of the
    ''' Driver–DriverVehicle–Vehicle join and groups the rows by TerminalID in driverListHash. A
    ''' driver linked to several vehicles appears once in each terminal's list. The hash is not
    ''' cleared first, so a second Init adds the same rows again. Failures are logged, and the cache
    ''' keeps whatever was loaded before the failure.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String, ByVal monitorDBstr As String, ByVal monitorConn As SqlClient.SqlConnection, ByVal isWriteLog As Boolean, ByVal enableMonitor As Boolean)
        Try
            If enableMonitor = True Then
                driverVehicleTableMonitor = New ClassMonitorTableDriverVehicleChange(monitorConn, monitorDBstr, isWriteLog)
            End If
            _dbStr = dbStr
            Dim driverList As List(Of ClassDriver) = GetAllDriverVehicleListFromVehicle(dbStr)
            If driverList IsNot Nothing Then
                For Each cd As ClassDriver In driverList
                    ' Hashtable returns Nothing for a missing key, and that selects the branch
                    ' that creates the terminal's list.
                    Dim tmpList As List(Of ClassDriver) = driverListHash(cd.TerminalID)
                    If tmpList IsNot Nothing Then
                        tmpList.Add(cd)
                        driverListHash(cd.TerminalID) = tmpList
                    Else
                        tmpList = New List(Of ClassDriver)
                        tmpList.Add(cd)
                        driverListHash.Add(cd.TerminalID, tmpList)
                    End If
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Init driverVehicle")
        End Try
    End Sub


    ''' <summary>
    ''' Applies each changed driver–vehicle row to the terminal cache. The driver is re-read through
    ''' the Driver–DriverVehicle–Vehicle join. A deleted pair that no longer resolves through that
    ''' join is removed from the cache by DriverID and VehicleSN; other unresolved rows are skipped.
    ''' One exception stops processing of the rest of the list.
    ''' </summary>
    Private Sub driverVehicleTableMonitor_driverVehicleTableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal driverVehicleList As System.Collections.Generic.List(Of ClassDriverVehicle)) Handles driverVehicleTableMonitor.driverVehicleTableChanged
        Try
            For Each DriverVehicle As ClassDriverVehicle In driverVehicleList
                ' Returns Nothing when the pair no longer joins, because the link, the driver or
                ' the vehicle is gone. It also returns Nothing when its query fails.
                Dim cd As ClassDriver = GetSingleDriverFromVehicle(_dbStr, DriverVehicle.DriverID, DriverVehicle.vehiclesn)
                ' A vanished pair yields no TerminalID, which is why RemoveCachedLink searches
                ' every terminal list instead of one key.
                If cd Is Nothing AndAlso DriverVehicle.OprState = EnumDatabaseOprState.删除 Then
                    RemoveCachedLink(DriverVehicle.DriverID, DriverVehicle.vehiclesn)
                End If

                If cd IsNot Nothing Then
                    ' The lock makes the read, change and write-back of a terminal's list one step
                    ' as seen by GetDriverNames and RemoveCachedLink.
                    SyncLock driverListHash.SyncRoot
                        Dim tmpList As List(Of ClassDriver) = driverListHash(cd.TerminalID)
                        Select Case DriverVehicle.OprState
                            ' An update removes the first cached entry with the same DriverID from
                            ' this terminal's list and appends the fresh copy at the end. Entries
                            ' for that driver under other terminal keys are not touched.
                            Case EnumDatabaseOprState.更新
                                If tmpList IsNot Nothing Then
                                    Dim iExist As Integer = IsContainsCDByDriverID(cd.DriverID, tmpList)
                                    If iExist <> -1 Then tmpList.RemoveAt(iExist)
                                    tmpList.Add(cd)
                                    driverListHash(cd.TerminalID) = tmpList
                                Else
                                    tmpList = New List(Of ClassDriver)
                                    tmpList.Add(cd)
                                    driverListHash.Add(cd.TerminalID, tmpList)
                                End If
                            ' A delete whose pair still resolves removes the first entry with that
                            ' DriverID from this terminal, matching on DriverID alone. The
                            ' terminal key is dropped once its list is empty, so GetDriverNames
                            ' then returns an empty string for it.
                            Case EnumDatabaseOprState.删除
                                If tmpList IsNot Nothing AndAlso tmpList.Count > 0 Then
                                    Dim iExist As Integer = IsContainsCDByDriverID(cd.DriverID, tmpList)
                                    If iExist <> -1 Then tmpList.RemoveAt(iExist)
                                    If tmpList.Count > 0 Then
                                        driverListHash(cd.TerminalID) = tmpList
                                    Else
                                        driverListHash.Remove(cd.TerminalID)
                                    End If

                                End If
                            ' An add appends without checking for duplicates, so a repeated add
                            ' notification caches the driver twice under that terminal.
                            Case EnumDatabaseOprState.添加
                                If tmpList IsNot Nothing Then
                                    tmpList.Add(cd)
                                    driverListHash(cd.TerminalID) = tmpList
                                Else
                                    tmpList = New List(Of ClassDriver)
                                    tmpList.Add(cd)
                                    driverListHash.Add(cd.TerminalID, tmpList)
                                End If
                        End Select
                    End SyncLock
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "driverVehicleTableMonitor_driverVehicleTableChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first cached entry with this DriverID and VehicleSN from any terminal list, and
    ''' drops the terminal key once its list is empty.
    ''' </summary>
    Private Sub RemoveCachedLink(driverID As Integer, vehiclesn As Integer)
        SyncLock driverListHash.SyncRoot
            ' The keys are copied into an ArrayList first, because removing a key while
            ' enumerating the Hashtable's own Keys collection would throw.
            For Each key As Object In New ArrayList(driverListHash.Keys)
                Dim tmpList As List(Of ClassDriver) = driverListHash(key)
                ' Both DriverID and Vehiclesn must match, unlike IsContainsCDByDriverID, so the
                ' same driver's other vehicles stay cached.
                Dim iExist As Integer = tmpList.FindIndex(Function(item) item.DriverID = driverID AndAlso item.Vehiclesn = vehiclesn)
                If iExist <> -1 Then
                    tmpList.RemoveAt(iExist)
                    If tmpList.Count = 0 Then driverListHash.Remove(key)
                    ' Exit For stops at the first hit, so each call removes at most one entry.
                    Exit For
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Joins the cached driver names for one terminal with commas. For example, a list holding A
    ''' and B first gives ,A,B, and Mid from position 2 drops the leading comma to give A,B. An
    ''' unknown terminal returns an empty string, and a driver cached twice appears twice.
    ''' </summary>
    Public Function GetDriverNames(terminalID As String) As String
        Dim rtStr As String = ""
        If driverListHash IsNot Nothing Then
            SyncLock driverListHash.SyncRoot
                Dim driverList As List(Of ClassDriver) = driverListHash(terminalID)
                If driverList IsNot Nothing Then
                    For Each item As ClassDriver In driverList
                        rtStr += "," & item.DriverName
                    Next
                    If rtStr.Length > 0 Then rtStr = Mid(rtStr, 2)
                End If
            End SyncLock
        End If
        Return rtStr
    End Function
    '//DriverVehicleTmp
    Public Function TruncateDriverVehicleTmp(dbStr As String) As Integer
        ' Empties the DriverVehicleTmp staging table over a connection opened from dbStr. Returns
        ' the helper's result, or -1 after logging.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return TruncateDriverVehicleTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "TruncateDriverVehicleTmp")
        End Try
        Return -1
    End Function

    Public Function TruncateDriverVehicleTmp(sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            ' truncate removes every row at once and takes no filter, so whatever
            ' GetDriverVehicleListFromTmp would have read is gone afterwards.
            sqlStr = "truncate table driverVehicleTmp"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "TruncateDriverVehicleTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Reads DriverVehicleTmp over a connection opened from dbStr, and returns Nothing if opening
    ''' or reading fails.
    ''' </summary>
    Public Function GetDriverVehicleListFromTmp(dbStr) As List(Of ClassDriverVehicle)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverVehicleListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleListFromTmp")
        End Try
        Return Nothing
    End Function
    '//DriverVehicleTmp
    Public Function GetDriverVehicleListFromTmp(sqlCon As IDbConnection) As List(Of ClassDriverVehicle)
        Try
            Dim sqlStr As String
            sqlStr = "select * from DriverVehicleTmp"
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverVehicleListFromTmp")
                Dim driverList As New List(Of ClassDriverVehicle)
                While r.Read
                    ' True makes the mapper also read OprState, a column the plain DriverVehicle
                    ' readers do not request. A row that fails mapping comes back as Nothing and
                    ' is skipped, so the list can be shorter than the table.
                    Dim cd As ClassDriverVehicle = GetDriverVehicleFromReader(r, True)
                    If cd IsNot Nothing Then
                        driverList.Add(cd)
                    End If
                End While
                Return driverList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleListFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up one driver–vehicle pair through a connection of its own; the change handler calls
    ''' this form with _dbStr.
    ''' </summary>
    Public Function GetSingleDriverFromVehicle(dbStr As String, driverID As Integer, vehiclesn As Integer) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetSingleDriverFromVehicle(sqlCon, driverID, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetSingleDriverFromVehicle")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The inner joins return a row only when the driver, the link and the vehicle all exist. The
    ''' first row is mapped together with VehicleSN, VehicleNO and TerminalID, and TerminalID is the
    ''' key the cache uses.
    ''' </summary>
    Public Function GetSingleDriverFromVehicle(sqlCon As IDbConnection, driverID As Integer, vehiclesn As Integer) As ClassDriver
        Dim sqlStr As String
        sqlStr = "SELECT Driver.*, Vehicle.TerminalID,Vehicle.VehicleNO,vehicle.Vehiclesn " _
       & " FROM Driver INNER JOIN " _
       & " DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN " _
       & " Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN where driver.driverid=" & driverID & " and Vehicle.vehiclesn=" & vehiclesn
        Try
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetSingleDriverFromVehicle")
                While r.Read
                    ' Return inside the While hands back the first row, so further rows for the
                    ' same pair are ignored. No row, or a query failure, gives Nothing.
                    Return GetClassDriverFromReader(r, True, True, True)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetSingleDriverFromVehicle")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for the full join below; Init calls this form.
    ''' </summary>
    Public Function GetAllDriverVehicleListFromVehicle(dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllDriverVehicleListFromVehicle(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAllDriverVehicleListFromVehicle")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one ClassDriver per DriverVehicle row. A driver linked to three vehicles comes back
    ''' as three objects that differ in VehicleSN, VehicleNO and TerminalID. Drivers without a link,
    ''' and links to missing vehicles, drop out of the inner joins.
    ''' </summary>
    Public Function GetAllDriverVehicleListFromVehicle(sqlCon As IDbConnection) As List(Of ClassDriver)
        Dim sqlStr As String
        sqlStr = "SELECT Driver.*, Vehicle.TerminalID,Vehicle.VehicleNO,Vehicle.VehicleSN " _
       & " FROM Driver INNER JOIN " _
       & " DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN " _
       & " Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN"

        Try
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllDriverVehicleListFromVehicle")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    ' A row that fails mapping is logged by the mapper and skipped, while the
                    ' remaining rows still load.
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, True, True, True)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAllDriverVehicleListFromVehicle")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Linear search for the first entry whose DriverID equals cd's, returning its index or -1. A
    ''' Nothing list or a Nothing cd throws inside the Try; the error is logged and the result is
    ''' also -1.
    ''' </summary>
    Public Function IsContainsCDByDriverID(cd As ClassDriver, ByVal tmpList As List(Of ClassDriver)) As Integer
        Try
            Dim index As Integer = 0
            For Each item As ClassDriver In tmpList
                If item.DriverID = cd.DriverID Then
                    Return index
                End If
                index += 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "IsContainsCDByDriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same search by a bare DriverID. Only the first match counts, so later duplicates in the list
    ''' are not found.
    ''' </summary>
    Public Function IsContainsCDByDriverID(driverID As Integer, ByVal tmpList As List(Of ClassDriver)) As Integer
        Try
            Dim index As Integer = 0
            For Each item As ClassDriver In tmpList
                If item.DriverID = driverID Then
                    Return index
                End If
                index += 1
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "IsContainsCDByDriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts a link for the driver's DriverID and Vehiclesn. Returns True only when the helper
    ''' reports at least one row, and False when opening the connection or running the statement
    ''' fails.
    ''' </summary>
    Public Function insertDriverVehicle(cd As ClassDriver, dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return insertDriverVehicle(cd, sqlCon) > 0
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "insertDriverVehicle")
        End Try
        Return False
    End Function
    Public Function insertDriverVehicle(cd As ClassDriver, sqlCon As IDbConnection) As Integer
        ' Uses cd.Vehiclesn as stored. A driver read without vehicle columns carries -2 there (see
        ' GetClassDriverFromReader).
        Return insertDriverVehicle(cd.DriverID, cd.Vehiclesn, sqlCon)
    End Function
    ''' <summary>
    ''' Integer form of the pair insert over a connection opened from dbStr, returning -1 when
    ''' opening fails.
    ''' </summary>
    Public Function insertDriverVehicle(driverID As Integer, vehicelSn As Integer, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return insertDriverVehicle(driverID, vehicelSn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "insertDriverVehicle2")
        End Try
        Return -1
    End Function

    Public Function insertDriverVehicle(driverID As Integer, vehicleSn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            ' Both values are Integers, so the formatted SQL only contains digits and signs in
            ' those places.
            sqlStr = String.Format("INSERT INTO DriverVehicle(DriverID, VehicleSN) VALUES({0},{1}) ", driverID, vehicleSn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "insertDriverVehicle1")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Fetches the DriverVehicle row for an exact pair through a connection of its own.
    ''' </summary>
    Public Function GetDriverVehicleByDriverIDVsn(driverID As Integer, vsn As Integer, dbStr As String) As ClassDriverVehicle
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverVehicleByDriverIDVsn(driverID, vsn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleByDriverIDVsn")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverVehicleByDriverIDVsn(driverID As Integer, vsn As Integer, sqlCon As IDbConnection) As ClassDriverVehicle
        Dim sqlStr As String
        ' Rows are mapped without OprState (False). The first matching row wins, and no match
        ' gives Nothing.
        sqlStr = "SELECT * FROM DriverVehicle WHERE   (DriverID = " & driverID & ") AND (VehicleSN = " & vsn & ")"

        Try
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverVehicleByDriverIDVsn")
                While r.Read
                    Return GetDriverVehicleFromReader(r, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleByDriverIDVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' All link rows of one driver over a connection of its own. An empty list means the driver has
    ''' no links; Nothing means the query failed.
    ''' </summary>
    Public Function GetDriverVehicleByDriverID(driverID As Integer, dbStr As String) As List(Of ClassDriverVehicle)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverVehicleByDriverID(driverID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleByDriverID")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverVehicleByDriverID(driverID As Integer, sqlCon As IDbConnection) As List(Of ClassDriverVehicle)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT    * from  DriverVehicle where driverId=" & driverID)
            Dim dvList As New List(Of ClassDriverVehicle)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverVehicleByDriverID")
                While r.Read
                    Dim item As ClassDriverVehicle = GetDriverVehicleFromReader(r, False)
                    If item IsNot Nothing Then
                        dvList.Add(item)
                    End If
                End While
            End Using
            Return dvList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleByDriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr for the sn-keyed update below, returning -1 if that fails.
    ''' </summary>
    Public Function UpdateDriverVehicleByDriverID(driverID As Integer, vehiclesn As Integer, sn As Integer, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriverVehicleByDriverID(driverID, vehiclesn, sn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverVehicleByDriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Keyed by the link's sn rather than by DriverID, and rewrites both DriverID and VehicleSN of
    ''' that one row. For example, (7, 12, 30) sets row sn 30 to driver 7 and vehicle 12.
    ''' </summary>
    Public Function UpdateDriverVehicleByDriverID(driverID As Integer, vehicleSn As Integer, sn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            sqlStr = String.Format("UPDATE  DriverVehicle SET DriverID ={0}, VehicleSN ={1} where sn={2}", driverID, vehicleSn, sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverVehicleByDriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Maps a DriverVehicle-shaped row by column name. vehicleSn, driverID and sn must be present
    ''' and not null, and OprState is read only when asked for. Any conversion failure is logged and
    ''' returns Nothing, which the list readers skip.
    ''' </summary>
    Public Function GetDriverVehicleFromReader(r As IDataReader, isContainsOprState As Boolean) As ClassDriverVehicle
        Try
            Dim item As New ClassDriverVehicle
            With item
                .vehiclesn = r("vehicleSn")
                .DriverID = r("driverID")
                .sn = r("sn")
                If isContainsOprState Then
                    .OprState = r("OprState")
                End If
            End With
            Return item
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverVehicleFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr and inserts. errorMsg is only filled by the inner overload, so
    ''' a failure to open leaves it as the caller passed it.
    ''' </summary>
    Public Function insertDriverNew(cd As ClassDriver, dbStr As String, Optional ByRef errorMsg As String = "") As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return insertDriverNew(cd, sqlCon, errorMsg)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "insertDriver")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Inserts the basic fields and DriverCardId. DriverID is left to the database. errorMsg
    ''' receives the exception message and stack trace on failure.
    ''' </summary>
    Public Function insertDriverNew(cd As ClassDriver, sqlCon As IDbConnection, Optional ByRef errorMsg As String = "") As Integer
        Try
            ' Text values are trimmed and quote-doubled, while CenterSN is written unquoted.
            ' String.Format writes endDate inside quotes as current-culture date text, so the
            ' database has to accept that form.
            Dim sqlStr As String = String.Format("INSERT INTO Driver
                                (CenterSN,  DriverName, DriverAddress, DriverMobileTelephone, DriverPhone, DriverICCard, 
                                 endDate,Other,DriverCardId )
                VALUES   ({0},'{1}','{2}','{3}','{4}','{5}',
                '{6}','{7}','{8}')", cd.CenterSN, SqlQuote(Trim(cd.DriverName)), SqlQuote(Trim(cd.DriverAddress)), SqlQuote(Trim(cd.DriverMobileTelephone)), SqlQuote(Trim(cd.DriverPhone)), SqlQuote(Trim(cd.DriverICCard)), cd.endDate, SqlQuote(Trim(cd.Other)), SqlQuote(Trim(cd.DriverCardId)))
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "insertDriver1")
            errorMsg = ex.Message & ex.StackTrace
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes one link, identified by its sn, over a new connection.
    ''' </summary>
    Public Function deleteDriverVehicle(sn As Integer, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return deleteDriverVehicle(sn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "deleteDriverVehiclerByDriverID")
        End Try
        Return -1
    End Function

    Public Function deleteDriverVehicle(sn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            ' The driverListHash cache is not changed here; it only follows the delete through the
            ' change monitor, if Init enabled one.
            sqlStr = String.Format("delete from drivervehicle where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "deleteDriverVehiclerByDriverID1")
        End Try
        Return -1
    End Function

    Public Function deleteDriverVehicle(driverID As Integer, vehiclesn As Integer, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return deleteDriverVehicle(driverID, vehiclesn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "deleteDriverVehiclerByDriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every link row for the pair, whereas the sn overload removes only the row with that
    ''' sn.
    ''' </summary>
    Public Function deleteDriverVehicle(driverID As Integer, vehiclesn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String
            sqlStr = String.Format("delete from drivervehicle where driverID={0} and vehicleSn={1}", driverID, vehiclesn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "deleteDriverVehiclerByDriverID1")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' True when at least one Driver row was deleted; False when none was deleted or the call
    ''' failed.
    ''' </summary>
    Public Function DeleteDriverByDriverID(driverID As Integer, dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteDriverByDriverID(driverID, sqlCon) > 0
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDriverByDriverID")
        End Try
        Return False
    End Function
    Public Function DeleteDriverByDriverID(driverID As Integer, sqlCon As IDbConnection) As Integer

        Try
            Dim sqlStr As String
            ' Only the Driver row is deleted; this statement does not touch the DriverVehicle rows
            ' for that ID.
            sqlStr = String.Format("delete from Driver where DriverID={0}", driverID)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDriverByDriverID1")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs UpdateDriver over its own connection, returning -1 if opening fails.
    ''' </summary>
    Public Function UpdateDriver(cd As ClassDriver, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriver(cd, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriver")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites CenterSN, name, address, both phones, IC card, Other and endDate of the driver with
    ''' cd.DriverID. DriverCardId is not among these columns, which is why ImportFromExcel follows
    ''' this call with UpdateByColumn. An ID with no row updates nothing.
    ''' </summary>
    Public Function UpdateDriver(cd As ClassDriver, sqlCon As IDbConnection) As Integer
        Dim sqlStr As String
        Try
            sqlStr = String.Format("UPDATE  Driver
SET         CenterSN ={0}, DriverName ='{1}', DriverAddress ='{2}', DriverMobileTelephone ='{3}',
DriverPhone ='{4}', DriverICCard ='{5}', 
                 Other ='{6}', endDate ='{7}' where driverID={8}", cd.CenterSN, SqlQuote(Trim(cd.DriverName)), SqlQuote(Trim(cd.DriverAddress)), SqlQuote(Trim(cd.DriverMobileTelephone)), SqlQuote(Trim(cd.DriverPhone)), SqlQuote(Trim(cd.DriverICCard)), SqlQuote(Trim(cd.Other)), cd.endDate, cd.DriverID)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriver")
        End Try
        Return -1
    End Function

    Public Function GetDriverByDriverCard(DriverICCard As String, dbStr As String) As ClassDriver
        Try
            ' The card number is trimmed here before forwarding. The connection overload compares
            ' the text as given, so its callers must trim themselves.
            DriverICCard = Trim(DriverICCard)
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverCard(DriverICCard, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverCard")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on DriverICCard. If several drivers share the card, only the first row the
    ''' database returns is mapped, without vehicle columns.
    ''' </summary>
    Public Function GetDriverByDriverCard(DriverICCard As String, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT  Driver.* FROM  Driver WHERE  (Driver.DriverICCard = '{0}')", SqlQuote(DriverICCard))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverCard")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverCard")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverZhengShu(zhengShu As String, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverZhengShu(zhengShu, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverZhengShu")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches the driverZhengShu column and returns only the first match. The mapper does not copy
    ''' that column into ClassDriver.
    ''' </summary>
    Public Function GetDriverByDriverZhengShu(zhengShu As String, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (driverZhengShu = '" & SqlQuote(Trim(zhengShu)) & "') "
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverZhengShu")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverZhengShu")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverPhone(dbStr As String, phone As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverPhone(sqlCon, phone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches DriverPhone only, not DriverMobileTelephone, and returns the first match or Nothing.
    ''' </summary>
    Public Function GetDriverByDriverPhone(sqlCon As IDbConnection, phone As String) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (driverPhone = '" & SqlQuote(Trim(phone)) & "') "
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverPhone")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverPhone")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByDriverName(driverName As String, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverName(driverName, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every driver with exactly this trimmed name, using the same query as
    ''' GetDriverListByDriverName. An empty list means no match; Nothing means the query failed.
    ''' </summary>
    Public Function GetDriverByDriverName(driverName As String, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (DriverName = '" & SqlQuote(Trim(driverName)) & "') "
            Dim drList As New List(Of ClassDriver)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverName")
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, False, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
            End Using
            Return drList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverName")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Drivers whose CenterSN belongs to a UserInfo row with this orgCode. The join repeats a
    ''' driver once per matching UserInfo row, so two users of the same centre with that orgCode
    ''' return each driver twice.
    ''' </summary>
    Public Function GetDriverListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT   Driver.* 
 FROM      Driver INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn
 where UserInfo.orgCode='{0}'", SqlQuote(Trim(orgCode)))
            Dim drList As New List(Of ClassDriver)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByOrgCode")
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, False, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
            End Using
            Return drList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByOther(other As String, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByOther(other, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByOther")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' First driver whose Other column equals the trimmed text. UpdateDriverPhoneAddrByOther uses
    ''' the same column as its key.
    ''' </summary>
    Public Function GetDriverByOther(other As String, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (other = '" & SqlQuote(Trim(other)) & "') "
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByOther")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByOther")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverByDriverCardID(driverCardID As String, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverCardID(driverCardID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverCardID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' First driver with that ID-card number in DriverCardId, or Nothing when there is none or the
    ''' query fails.
    ''' </summary>
    Public Function GetDriverByDriverCardID(driverCardID As String, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (driverCardID = '" & SqlQuote(Trim(driverCardID)) & "') "

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverCardID")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverCardID")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverList(dbStr As String, centersn As Integer) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverList(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverList")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverList(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  where centersn= " & centersn

            ' A centersn of -1 removes the filter and returns every driver of every centre. Any
            ' other value filters by CenterSN, so 5 returns only centre 5's drivers.
            If centersn = -1 Then
                sqlStr = "SELECT * FROM  Driver "
            End If

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverList")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, False, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverList")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByDriverName(driverName As String, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByDriverName(driverName, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByDriverName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same query and result shape as GetDriverByDriverName, with the list built inside the
    ''' reader's Using.
    ''' </summary>
    Public Function GetDriverListByDriverName(driverName As String, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM  Driver  WHERE (DriverName = '" & SqlQuote(Trim(driverName)) & "') "
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByDriverName")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, False, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByDriverName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for the three-field match below.
    ''' </summary>
    Public Function GetDriverByDriverNameDriverPhoneCsn(driverName As String, driverPhone As String, csn As Integer, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverNameDriverPhoneCsn(driverName, driverPhone, csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverNameVehicleNo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverByDriverNameDriverPhoneCsn(driverName As String, driverPhone As String, csn As Integer, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            ' Name and phone are quote-doubled but not trimmed, so leading or trailing spaces must
            ' match the stored text exactly. A Nothing argument concatenates as an empty string.
            sqlStr = "SELECT * FROM  Driver WHERE (DriverName = '" & SqlQuote(driverName) & "') AND (DriverPhone = '" & SqlQuote(driverPhone) & "') AND (CenterSN = " & csn & ")"

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverNameDriverPhoneCsn")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverNameDriverPhoneCsn")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByDriverid(driverId As Integer, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByDriverid(driverId, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverid")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' ImportFromExcel uses this to choose between insert and update; no matching row returns
    ''' Nothing.
    ''' </summary>
    Public Function GetDriverByDriverid(driverID As Integer, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = String.Format("select * from Driver where Driverid={0}", driverID)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByDriverid")
                While r.Read
                    Return GetClassDriverFromReader(r, False, False, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByDriverid11")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverByVehicleSnFromVehicleReginfo(vsn As Integer, dbStr As String) As ClassDriver
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverByVehicleSnFromVehicleReginfo(vsn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first driver linked to vsn, with vehicle data taken from VehicleReginfo rather
    ''' than Vehicle, so no TerminalID is read. If mapping fails, item is Nothing and the next line
    ''' throws inside the Try, so the result is Nothing after logging.
    ''' </summary>
    Public Function GetDriverByVehicleSnFromVehicleReginfo(vsn As Integer, sqlCon As IDbConnection) As ClassDriver
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT Driver.*, VehicleReginfo.VehicleSN, VehicleReginfo.VehicleNO
FROM  Driver INNER JOIN
               DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN
               VehicleReginfo ON DriverVehicle.VehicleSN = VehicleReginfo.VehicleSN
WHERE (DriverVehicle.VehicleSN = {0})", vsn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverByVehicleSnFromVehicleReginfo")
                While r.Read
                    Dim item As ClassDriver = GetClassDriverFromReader(r, True, True, False)
                    item.Vehiclesn = vsn
                    Return item
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByVehicleSnFromVehicleReginfo(vsn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByVehicleSnFromVehicleReginfo(vsn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Every driver linked to vsn through VehicleReginfo. Each one carries Vehiclesn = vsn and
    ''' VehicleNO, but no TerminalID.
    ''' </summary>
    Public Function GetDriverListByVehicleSnFromVehicleReginfo(vsn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT Driver.*, VehicleReginfo.VehicleSN, VehicleReginfo.VehicleNO
FROM  Driver INNER JOIN
               DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN
               VehicleReginfo ON DriverVehicle.VehicleSN = VehicleReginfo.VehicleSN
WHERE (DriverVehicle.VehicleSN = {0})", vsn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByVehicleSnFromVehicleReginfo")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, True, True, False)
                    If cd IsNot Nothing Then
                        cd.Vehiclesn = vsn
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicleReginfo")
        End Try
        Return Nothing
    End Function


    Public Function GetDriverListByVehicleSnFromVehicle(vsn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByVehicleSnFromVehicle(vsn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same shape as the VehicleReginfo list, but joined to Vehicle: VehicleSN comes from
    ''' DriverVehicle and VehicleNO from Vehicle, with no TerminalID.
    ''' </summary>
    Public Function GetDriverListByVehicleSnFromVehicle(vsn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT Driver.*, DriverVehicle.VehicleSN, Vehicle.VehicleNO 
FROM  DriverVehicle INNER JOIN
               Driver ON DriverVehicle.DriverID = Driver.DriverID INNER JOIN
               Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN where Vehicle.VehicleSN={0}", vsn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByVehicleSnFromVehicle")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, True, True, False)
                    If cd IsNot Nothing Then
                        cd.Vehiclesn = vsn
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByVehicleSnFromVehicle")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSN(csn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSN(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' All drivers of a centre without vehicle columns, so each has Vehiclesn -2. Both NoLink
    ''' merges use this as their base list.
    ''' </summary>
    Public Function GetDriverListByCenterSN(csn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT * from driver where CenterSN={0}", csn)
            Dim drList As New List(Of ClassDriver)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByCenterSN")
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, False, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
            End Using
            Return drList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSN")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNNoLinkForVehicleRegInfo(csn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNNoLinkForVehicleRegInfo(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicleRegInfo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every driver of the centre, replacing each one that has a VehicleRegInfo link with
    ''' its linked copy, which carries VehicleSN. With several links the later row overwrites the
    ''' earlier one, so one entry per driver remains. For example, driver 7 linked to vehicles 3 and
    ''' 5 ends with whichever row came last. Unlinked drivers keep Vehiclesn -2.
    ''' </summary>
    Public Function GetDriverListByCenterSNNoLinkForVehicleRegInfo(csn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim driverList1 As List(Of ClassDriver) = GetDriverListByCenterSN(csn, sqlCon)
            Dim driverList2 As List(Of ClassDriver) = GetDriverListByCenterSNFromVehicleReginfo(csn, sqlCon)
            Dim iExist As Integer = 0
            For Each item As ClassDriver In driverList2
                ' If either query failed, the result is Nothing. A Nothing driverList2 throws in
                ' the For Each. A Nothing driverList1 makes every search return -1, and that
                ' Nothing is returned.
                iExist = IsContainsCDByDriverID(item, driverList1)
                If iExist <> -1 Then
                    driverList1(iExist) = item
                End If
            Next
            Return driverList1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicleRegInfo")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNNoLinkForVehicle(csn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNNoLinkForVehicle(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicle")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same merge, but against Vehicle links, so the replaced entries also carry VehicleNO and
    ''' TerminalID.
    ''' </summary>
    Public Function GetDriverListByCenterSNNoLinkForVehicle(csn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim driverList1 As List(Of ClassDriver) = GetDriverListByCenterSN(csn, sqlCon)
            Dim driverList2 As List(Of ClassDriver) = GetDriverListByCenterSNFromVehicle(csn, sqlCon)
            Dim iExist As Integer = 0

            For Each item As ClassDriver In driverList2
                iExist = IsContainsCDByDriverID(item, driverList1)
                If iExist <> -1 Then
                    driverList1(iExist) = item
                End If
            Next
            Return driverList1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNNoLinkForVehicle1")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNFromVehicleReginfo(csn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNFromVehicleReginfo(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNFromVehicleReginfo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Drivers of the centre joined through their links to VehicleRegInfo. Besides the driver
    ''' fields only VehicleSN is mapped (True, False, False), and a driver appears once per link.
    ''' </summary>
    Public Function GetDriverListByCenterSNFromVehicleReginfo(csn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            sqlStr = String.Format("SELECT   Driver.* ,DriverVehicle.*,VehicleRegInfo.* 
FROM      DriverVehicle INNER JOIN
                Driver ON DriverVehicle.DriverID = Driver.DriverID INNER JOIN
                VehicleRegInfo ON DriverVehicle.VehicleSN = VehicleRegInfo.VehicleSN
WHERE   (Driver.CenterSN = {0})", csn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByCenterSNFromVehicleReginfo")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, True, False, False)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNFromVehicleReginfo")
        End Try
        Return Nothing
    End Function
    Public Function GetDriverListByCenterSNFromVehicle(csn As Integer, dbStr As String) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverListByCenterSNFromVehicle(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNFromVehicle")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverListByCenterSNFromVehicle(csn As Integer, sqlCon As IDbConnection) As List(Of ClassDriver)
        Try
            Dim sqlStr As String
            ' distinct only drops joined rows whose selected columns all match, so a driver still
            ' appears once per link. VehicleNO and TerminalID are mapped as well.
            sqlStr = String.Format("SELECT  distinct   Driver.* ,DriverVehicle.*,Vehicle.*  
FROM         DriverVehicle INNER JOIN
                      Driver ON DriverVehicle.DriverID = Driver.DriverID INNER JOIN
                      Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN
WHERE     (Driver.CenterSN = {0})", csn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDriverListByCenterSNFromVehicle")
                Dim drList As New List(Of ClassDriver)
                While r.Read
                    Dim cd As ClassDriver = GetClassDriverFromReader(r, True, True, True)
                    If cd IsNot Nothing Then
                        drList.Add(cd)
                    End If
                End While
                Return drList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDriverListByCenterSNFromVehicle")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a Driver row, plus the requested vehicle columns, into a ClassDriver. The plain columns
    ''' are converted directly, so a database null in any of them throws inside the Try and the
    ''' whole row yields Nothing, which the list readers skip. DriverCardId and TerminalID go
    ''' through ModuleIsDBNull.isStrDbNull instead.
    ''' </summary>
    Public Function GetClassDriverFromReader(r As IDataReader, containsVsn As Boolean, containsVno As Boolean, containsTid As Boolean) As ClassDriver
        Try
            Dim cd As New ClassDriver
            With cd
                .CenterSN = r("CenterSN")
                .DriverAddress = Trim(r("DriverAddress"))
                .DriverICCard = Trim(r("DriverICCard"))
                .DriverID = r("DriverID")
                .DriverMobileTelephone = Trim(r("DriverMobileTelephone"))
                .DriverName = Trim(r("DriverName"))
                .DriverPhone = Trim(r("DriverPhone"))
                .Other = Trim(r("Other"))
                .DriverCardId = ModuleIsDBNull.isStrDbNull(r, "DriverCardId")
                .endDate = r("endDate")
                If containsVsn Then
                    .Vehiclesn = r("VehicleSN")
                Else
                    ' -2 marks that the query carried no vehicle column, as opposed to a real
                    ' VehicleSN.
                    .Vehiclesn = -2
                End If

                If containsVno Then
                    ' VehicleNo and TerminalID keep ClassDriver's defaults when their flags are
                    ' False.
                    .VehicleNo = CType(r("VehicleNo"), String)
                End If

                If containsTid Then
                    .TerminalID = ModuleIsDBNull.isStrDbNull(r, "TerminalID")
                End If
            End With
            Return cd
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetClassDriverFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 修改司机的电话
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByDriverName(dbStr As String, driverName As String, phone As String, addr As String, other As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriverPhoneAddrByDriverName(sqlCon, driverName, phone, addr, other)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverPhoneAddrByDriverName")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 修改司机的电话
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByDriverName(sqlCon As IDbConnection, driverName As String, phone As String, addr As String, other As String) As Integer
        Try
            Dim sqlStr As String
            ' Updates every driver with this exact trimmed name: address, Other, and the same
            ' phone text in both DriverMobileTelephone and DriverPhone. Two drivers who share a
            ' name both change.
            sqlStr = "UPDATE    Driver SET  DriverAddress ='" & SqlQuote(Trim(addr)) & "', DriverMobileTelephone ='" & SqlQuote(Trim(phone)) & "', " _
                   & "DriverPhone ='" & SqlQuote(Trim(phone)) & "',Other ='" & SqlQuote(Trim(other)) & "'  where DriverName ='" & SqlQuote(Trim(driverName)) & "'"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverPhoneAddrByDriverName")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the newest driver of the centre by createDate, first row only. Unlike the other
    ''' readers it has no Try, so query errors reach the caller.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDriver
        Dim sqlStr As String
        sqlStr = String.Format("select top 1 * from Driver where centersn='{0}' order by createDate desc", centersn)
        Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "")
            While r.Read
                Return GetClassDriverFromReader(r, False, False, False)
            End While
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr for the Other-keyed update below, returning -1 if that fails.
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByOther(dbStr As String, driverName As String, phone As String, addr As String, otmKey As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriverPhoneAddrByOther(sqlCon, driverName, phone, addr, otmKey)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverPhoneAddrByOther")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 修改司机的电话
    ''' </summary>
    Public Function UpdateDriverPhoneAddrByOther(sqlCon As IDbConnection, driverName As String, phone As String, addr As String, otmKey As String) As Integer
        Try
            Dim sqlStr As String
            ' Keyed by Other: every driver whose Other equals the trimmed otmKey gets the new
            ' address and name, and the phone text in both phone columns.
            sqlStr = "UPDATE    Driver SET  DriverAddress ='" & SqlQuote(Trim(addr)) & "', DriverMobileTelephone ='" & SqlQuote(Trim(phone)) & "', " _
                   & "DriverPhone ='" & SqlQuote(Trim(phone)) & "',DriverName ='" & SqlQuote(Trim(driverName)) & "'  where Other ='" & SqlQuote(Trim(otmKey)) & "'"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDriverPhoneAddrByOther")
        End Try
        Return -1
    End Function
    Public Function GetEndServiceList(dbStr As String, centersn As Integer, lastMonth As Integer) As List(Of ClassDriver)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceList(sqlCon, centersn, lastMonth)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassDriverManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function

    Public Function GetEndServiceList(sqlCon As IDbConnection, centersn As Integer, lastMonth As Integer) As List(Of ClassDriver)
        Try
            Dim dls As List(Of ClassDriver) = GetDriverListByCenterSN(centersn, sqlCon)
            Dim drList As New List(Of ClassDriver)
            Return drList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassDriverManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets one text column of one driver. The column name goes through
    ''' SqlCommandBuilder.QuoteIdentifier, which wraps it in brackets and doubles any closing
    ''' bracket, so DriverCardId becomes [DriverCardId]. The value is trimmed and quote-doubled.
    ''' ImportFromExcel uses this for DriverCardId, which UpdateDriver does not write.
    ''' </summary>
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, DriverID As Integer) As Integer
        Try
            Dim sSql As String
            Dim quotedColName As String
            ' The builder is only used for its identifier quoting and is disposed straight
            ' afterwards.
            Using cb As New System.Data.SqlClient.SqlCommandBuilder()
                quotedColName = cb.QuoteIdentifier(colName)
            End Using
            sSql = String.Format("UPDATE  Driver SET {0} ='{1}'  where DriverID={2}", quotedColName, SqlQuote(Trim(colVal)), DriverID)
            Return SqlExecuteNonQuery(sqlCon, sSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverManager_ UpdateByColumn")
        End Try
        Return -1
    End Function


End Class
