' Builds per-vehicle transport line reports from zone entry/exit alert logs and exports a list of
' them to an Excel workbook through ClosedXML. GetRoadTransPoints turns a terminal's alert logs in
' a time window into stay points, each an entry paired with the following exit from the same zone.
' BatchRoadTransReport hands those points to ClassRoadTransReport.FromPts, adds the vehicle's
' group and plate, then fills each line's stationary time from work-state records.
' ExportDataGridViewToExcelRoadTransDetail lays out a two-row header and writes one row per line,
' merging cells so each day and each vehicle span their rows. Failures are logged, and the methods
' return an empty string or Nothing.
Imports ClosedXML
Imports ClosedXML.Attributes
Imports ClosedXML.Excel
Imports CommonDll
Imports NetLibrary
Public Class ClassRoadTransReportManager
    Private Delegate Sub recSingleLineEventHandler(ByVal o As Object, ByVal rtpsList() As ClassRoadTransPoint)
    Private Event recSingleLine As recSingleLineEventHandler
    ''' <summary>
    ''' Supplies the alert logs that GetRoadTransPoints pairs into stay points.
    ''' </summary>
    Private zoneAlertLogManager As New ClassZoneAlertLogManager
    ''' <summary>
    ''' Runs the whole chain for one terminal: points, report grouping, vehicle lookup, then
    ''' per-line stay times. csn is passed only to the vehicle lookup. When no vehicle is found, the
    ''' report keeps its own GroupName and VehicleNo.
    ''' </summary>
    Function BatchRoadTransReport(ByVal sqlCon As System.Data.IDbConnection, ByVal terminalid As String, _
        ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer) As ClassRoadTransReport
        Dim rtpList As List(Of ClassRoadTransPoint) = GetRoadTransPoints(sqlCon, terminalid, startTime, endTime)
        Dim rtr As New ClassRoadTransReport
        rtr.FromPts(rtpList)
        Dim vim As New ClassVehicleInfoManager
        Dim vi As ClassVehicleInfo = vim.GetVehicleInfoByTid(terminalid, sqlCon, True, True, csn)
        If Not vi Is Nothing Then
            rtr.GroupName = vi.groupName
            rtr.VehicleNo = vi.VehicleNO
        End If
        For i1 As Integer = 0 To rtr.SingleLineTotalList.Count - 1
            Dim sld As ClassRoadTransSingleLineDaily = rtr.SingleLineTotalList(i1)
            For i2 As Integer = 0 To sld.SingleLineList.Count - 1
                ' Each line receives the stationary time between leaving its start point and
                ' arriving at its destination, so the query runs once per line for that line's span.
                Dim sl As ClassRoadTransSingleLine = sld.SingleLineList(i2)
                sl.OnlineStayTime = workStateManager.GetWorkStateTimeByTid(sqlCon, terminalid, sl.BeginRegion.LeaveTime, sl.DstRegion.ArriveTime, EnumCarRunState.静止)
            Next
        Next
        Return rtr
    End Function
    ''' <summary>
    ''' Writes one sheet with one row per single line, grouped by vehicle and then by day. It saves
    ''' the sheet as dirSaveTo\fileName and returns that path. Any exception is logged and an empty
    ''' string is returned, so callers test for an empty result rather than catching. pageHeader
    ''' only becomes part of the sheet name.
    ''' </summary>
    Function ExportDataGridViewToExcelRoadTransDetail( _
        ByVal rrpList As List(Of ClassRoadTransReport), ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, _
        ByVal startTime As Date, ByVal endTime As Date) As String
        Dim begin As Date = Now
        Try
            Dim tstr As String = ""

            Dim workbook As New XLWorkbook
            Dim worksheet As IXLWorksheet = workbook.Worksheets.Add(Now.ToString("yyyy年MM月dd日"))
            ' Renaming can throw when the date plus pageHeader breaks Excel's sheet-name rules,
            ' such as the 31-character limit. The sheet then keeps the bare date name.
            Try
                worksheet.Name = Now.ToString("yyyy年MM月dd日") & pageHeader
            Catch ex As Exception
                worksheet.Name = Now.ToString("yyyy年MM月dd日")
            End Try
            Dim lsnum As Integer = 0
            Dim lnum As Integer = 1
            Dim col As Integer
            Dim drNum As Integer
            '1.以下是填写表头部位，这EXCEL生成最主要就在这一段-------begin
            ExcelMergeESheet(worksheet, 1, 1, 1, 21, String.Format("运输线路明细报表从{0}到{1}", startTime.ToString("yyyy-MM-dd"), endTime.ToString("yyyy-MM-dd")), 18, False, "")
            '设置第一行第二行行高
            ExcelSetRowFontESheet(worksheet, 2, 38, True, 13, "宋体")
            ' Rows 2 and 3 are the two header rows. The title sits alone in row 1 across columns 1
            ' to 21.
            ExcelSetRowFontESheet(worksheet, 3, 29, True, 9, "宋体")
            ' lnum moves to row 2. Headings that have no sub-headings are merged down through row
            ' 3.
            lnum += 1
            lsnum = 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "序号", 10, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "部门", 10, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "车牌号", 10, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "日期", 10, True, "")
            lsnum += 1
            ' The start-point group spans columns 5 to 8 in row 2 only, leaving room for its four
            ' sub-headings beneath it in row 3. The destination group likewise takes columns 9 to
            ' 12.
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum + 3, "出发点", 10, True, "")
            lsnum += 4
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum + 3, "目的点", 10, True, "")
            lsnum += 4
            ' Columns 13 to 17 hold per-line values, 18 to 20 the per-day totals and 21 the
            ' per-vehicle total, matching the data loop below.
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "在途持续时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "在途停留时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "运行距离（KM）", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "油耗", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "百公里油耗", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "总在途持续时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "总在途停留时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "总运行距离（KM）", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum + 1, lsnum, "汇总距离（KM）", 9, True, "")
            lsnum += 1
            ' Back to column 5 for the row-3 sub-headings under the two groups. The increment just
            ' above is overwritten.
            lsnum = 5
            lnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "出发点", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "进入时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "出发时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "停留时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "目的点", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "到达时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "离开时间", 9, True, "")
            lsnum += 1
            ExcelMergeESheet(worksheet, lnum, lsnum, lnum, lsnum, "停留时间", 9, True, "")
            lsnum += 1

            ' One width per column, 1 through 21, in header order.
            col = 1
            worksheet.Columns(col, col).Width = 3.44
            col += 1
            worksheet.Columns(col, col).Width = 25.33
            col += 1
            worksheet.Columns(col, col).Width = 12.67
            col += 1
            worksheet.Columns(col, col).Width = 12.89
            col += 1
            worksheet.Columns(col, col).Width = 15.3
            col += 1

            worksheet.Columns(col, col).Width = 23.29
            col += 1
            worksheet.Columns(col, col).Width = 23.29
            col += 1
            worksheet.Columns(col, col).Width = 15.3
            col += 1
            worksheet.Columns(col, col).Width = 15.3
            col += 1

            worksheet.Columns(col, col).Width = 23.29
            col += 1
            worksheet.Columns(col, col).Width = 23.29
            col += 1
            worksheet.Columns(col, col).Width = 15.3
            col += 1
            worksheet.Columns(col, col).Width = 13.44
            col += 1
            worksheet.Columns(col, col).Width = 13.44
            col += 1

            worksheet.Columns(col, col).Width = 20.86
            col += 1
            worksheet.Columns(col, col).Width = 10.86
            col += 1
            worksheet.Columns(col, col).Width = 11.14
            col += 1
            worksheet.Columns(col, col).Width = 15.71
            col += 1
            worksheet.Columns(col, col).Width = 15.71
            col += 1
            worksheet.Columns(col, col).Width = 15.71
            col += 1
            worksheet.Columns(col, col).Width = 15.71
            col += 1


            ' Data starts on row 4. drNum is the vehicle's sequence number shown in column 1.
            lnum += 1
            drNum = 1
            For Each rrp As ClassRoadTransReport In rrpList
                Dim lineCount As Integer = 0
                ' vehicleRow and dayRow record where the vehicle and the day begin. This is needed
                ' because lnum advances one row per line, and the merges for columns 1 to 3, 4 and
                ' 18 to 21 are drawn only after those rows are written.
                Dim vehicleRow As Integer = lnum
                For Each sld As ClassRoadTransSingleLineDaily In rrp.SingleLineTotalList
                    Dim dayRow As Integer = lnum
                    lsnum = 4
                    ' This is the number of rows the day spans, minus one, used as the merge
                    ' offset. For example, 3 lines on a day starting at row 10 merge rows 10 to
                    ' 12.
                    Dim dayOffset As Integer = sld.SingleLineList.Count - 1
                    ExcelMergeESheet(worksheet, lnum, lsnum, lnum + dayOffset, lsnum, sld.CurrentDate.ToString("MM月dd日"), 10, True, "")
                    For Each sl As ClassRoadTransSingleLine In sld.SingleLineList
                        lsnum = 5
                        worksheet.Cell(lnum, lsnum).Value = sl.BeginRegion.zoneName
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.BeginRegion.ArriveTime
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.BeginRegion.LeaveTime
                        ' A point whose zone was never left has LeaveTime set to the moment of the
                        ' query. So the leave time shows '--' and the stay time is blanked,
                        ' instead of showing a duration measured up to now.
                        If sl.BeginRegion.LastIsInZone Then
                            worksheet.Cell(lnum, lsnum).Value = "--"
                        End If
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).DataType = XLDataType.Text
                        worksheet.Cell(lnum, lsnum).Value = ConvertSecondToHourStrChinese(CLng(sl.BeginRegion.StayTime))
                        If sl.BeginRegion.LastIsInZone Then
                            worksheet.Cell(lnum, lsnum).Value = ""
                        End If
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.DstRegion.zoneName
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.DstRegion.ArriveTime
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.DstRegion.LeaveTime
                        If sl.DstRegion.LastIsInZone Then
                            worksheet.Cell(lnum, lsnum).Value = "--"
                        End If
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).DataType = XLDataType.Text
                        worksheet.Cell(lnum, lsnum).Value = ConvertSecondToHourStrChinese(CLng(sl.DstRegion.StayTime))
                        If sl.DstRegion.LastIsInZone Then
                            worksheet.Cell(lnum, lsnum).Value = ""
                        End If
                        lsnum += 1
                        ' Columns 13 to 17 hold in-transit time and stationary time converted from
                        ' seconds, then distance, oil and oil per hundred km as the line holds
                        ' them.
                        worksheet.Cell(lnum, lsnum).Value = ConvertSecondToHourStrChinese(sl.OnlineTime)
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = ConvertSecondToHourStrChinese(sl.OnlineStayTime)
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.Distance
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.Oil
                        lsnum += 1
                        worksheet.Cell(lnum, lsnum).Value = sl.OilPerHundred
                        lsnum += 1
                        ' The next line goes on the next row. lsnum is now 18, ready for the day
                        ' totals.
                        lnum += 1
                    Next
                    ' Day totals go in columns 18 to 20, merged over the same rows as the date in
                    ' column 4.
                    ExcelMergeESheet(worksheet, dayRow, lsnum, dayOffset + dayRow, lsnum, ConvertSecondToHourStrChinese(sld.TotalOnlineTime), 10, True, "")
                    lsnum += 1
                    ExcelMergeESheet(worksheet, dayRow, lsnum, dayOffset + dayRow, lsnum, ConvertSecondToHourStrChinese(sld.TotalOnlineStayTime), 10, True, "")
                    lsnum += 1
                    ExcelMergeESheet(worksheet, dayRow, lsnum, dayOffset + dayRow, lsnum, sld.TotalDistance, 10, True, "")
                    lsnum += 1
                    lineCount += sld.SingleLineList.Count
                Next
                ' lineCount becomes the vehicle's merge offset. For example, days with 3 and 2
                ' lines give 5, then 4, so columns 1 to 3 and the total cover vehicleRow to
                ' vehicleRow+4, the same five rows the lines filled.
                If lineCount > 0 Then
                    lineCount -= 1
                End If
                ExcelMergeESheet(worksheet, vehicleRow, 1, vehicleRow + lineCount, 1, drNum, 10, True, "")
                ExcelMergeESheet(worksheet, vehicleRow, 2, vehicleRow + lineCount, 2, rrp.GroupName, 10, True, "")
                ExcelMergeESheet(worksheet, vehicleRow, 3, vehicleRow + lineCount, 3, rrp.VehicleNo, 10, True, "")
                ' Once at least one day has been written, lsnum is 21 here, so the vehicle's total
                ' distance lands in the summary column.
                ExcelMergeESheet(worksheet, vehicleRow, lsnum, vehicleRow + lineCount, lsnum, rrp.TotalDistance, 10, True, "")

                drNum += 1
            Next

            ' Borders are applied after all writing, so RangeUsed covers the title, the headers
            ' and every data row.
            worksheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            worksheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin

            ' Shades the title and both header rows across all 21 columns.
            ExcelSetCellBackGroundESheet(worksheet, 1, 1, 3, 21, XLColor.Periwinkle)

            ' The full path is returned so the caller can open the file. An empty return means the
            ' save, or an earlier step, failed.
            tstr = dirSaveTo & "\" & fileName

            workbook.SaveAs(tstr)
            Return tstr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ExportDataGridViewToExcelRoadTransDetail")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Turns the terminal's zone alert logs between startTime and endTime into stay points, taking
    ''' ArriveTime from an entry log and LeaveTime from the exit log directly after it in the same
    ''' zone. If anything throws, including the log query, the error is logged and Nothing is
    ''' returned.
    ''' </summary>
    Function GetRoadTransPoints(ByVal sqlCon As System.Data.IDbConnection, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassRoadTransPoint)
        Try
            Dim zoneLogList As List(Of ClassZoneAlertLog) = zoneAlertLogManager.GetAlertLogList(sqlCon, terminalid, startTime, endTime)
            Dim resultList As New List(Of ClassRoadTransPoint)
            ' The upper bound is Count - 3 so log2 always exists and the final pair is left to the
            ' check after the loop; it is computed once when the loop starts. With fewer than three
            ' logs the loop does not run.
            For i1 As Integer = 0 To zoneLogList.Count - 3
                Dim log1 As ClassZoneAlertLog = zoneLogList(i1)
                Dim log2 As ClassZoneAlertLog = zoneLogList(i1 + 1)
                ' Only an entry followed directly by an exit from the same zone yields a point.
                ' Every other pair (unknown states, two entries, an exit first, or different zone
                ' names) adds nothing, and the loop steps on to the next log.
                If log1.zoneName = log2.zoneName Then
                    Select Case log1.ZoneState
                        Case EnumZoneState.未知

                        Case EnumZoneState.入区域
                            Select Case log2.ZoneState
                                Case EnumZoneState.入区域

                                Case EnumZoneState.出区域
                                    Dim rtp As New ClassRoadTransPoint
                                    rtp.FromLog(log1)
                                    rtp.ArriveTime = log1.SystemTime
                                    rtp.LeaveTime = log2.SystemTime
                                    resultList.Add(rtp)
                                    ' In VB, changing the For counter inside the body carries into
                                    ' the next step, so together with Next the loop skips past the
                                    ' consumed exit log. For example, with logs A in, A out, B in,
                                    ' B out, C in, the bound is 2. At i1 = 0 the loop makes A and
                                    ' moves to 2; at i1 = 2 it makes B and ends. C is handled
                                    ' after the loop.
                                    i1 += 1
                            End Select

                        Case EnumZoneState.出区域
                            Select Case log2.ZoneState
                                Case EnumZoneState.未知

                                Case EnumZoneState.入区域

                                Case EnumZoneState.出区域

                            End Select
                    End Select
                Else
                    Select Case log1.ZoneState
                        Case EnumZoneState.未知

                        Case EnumZoneState.入区域
                            Select Case log2.ZoneState
                                Case EnumZoneState.入区域

                                Case EnumZoneState.出区域

                            End Select

                        Case EnumZoneState.出区域
                            Select Case log2.ZoneState
                                Case EnumZoneState.未知

                                Case EnumZoneState.入区域

                                Case EnumZoneState.出区域

                            End Select
                    End Select
                End If
            Next
            ' The loop's last pair ends at Count-2, so the final log is only examined here. If
            ' that log is an entry, the vehicle is still in the zone: the point is left open with
            ' LeaveTime = Now and LastIsInZone set, which the export shows as '--'.
            If zoneLogList.Count > 0 Then
                Dim lastIndex As Integer = zoneLogList.Count
                Select Case zoneLogList(lastIndex - 1).ZoneState
                    Case EnumZoneState.入区域

                        Dim rtp As New ClassRoadTransPoint
                        rtp.FromLog(zoneLogList(lastIndex - 1))
                        rtp.ArriveTime = zoneLogList(lastIndex - 1).SystemTime
                        rtp.LeaveTime = Now
                        rtp.LastIsInZone = True
                        resultList.Add(rtp)


                    Case Else
                        ' If the final log is an exit and the one before it is an entry into the
                        ' same zone, that closing pair becomes a point. The loop never reaches
                        ' Count-2 as log1, so a log there that it consumed was an exit, and
                        ' nothing is added twice. For example, A in, A out, B in, B out: the loop
                        ' makes A and this branch makes B.
                        If zoneLogList.Count > 1 Then
                            If zoneLogList(lastIndex - 2).ZoneState = EnumZoneState.入区域 And zoneLogList(lastIndex - 2).zoneName = zoneLogList(lastIndex - 1).zoneName Then
                                Dim rtp As New ClassRoadTransPoint
                                rtp.FromLog(zoneLogList(lastIndex - 2))
                                rtp.ArriveTime = zoneLogList(lastIndex - 2).SystemTime
                                rtp.LeaveTime = zoneLogList(lastIndex - 1).SystemTime
                                resultList.Add(rtp)
                            End If
                        End If
                End Select
            End If

            Return resultList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRoadTransPoints")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Used by BatchRoadTransReport to get each line's stationary time.
    ''' </summary>
    Private workStateManager As New ClassWorkStateManager


End Class
