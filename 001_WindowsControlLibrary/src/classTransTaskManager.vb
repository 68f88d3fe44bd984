' Stores and reads transport task records in the transTask table, and moves them to and from a
' 40-column Excel sheet. Most database methods come in pairs: one takes a connection string, opens
' a connection and passes it to the one that takes an open IDbConnection, where the SQL text is
' built with String.Format from values quoted through SqlText. GetClassFromReader turns each
' result row into a ClassTransTask for every query method. ImportFromExcel parses sheet rows into
' tasks and checks names and plates through other managers, then inserts new tasks or fully
' updates stored ones. ExportToExcel writes the same column layout, so an exported file can be
' edited and imported back. Most failures are logged and reported as -1, Nothing or an empty
' string rather than thrown.
Imports NetLibrary
Imports CommonDll
Imports ClosedXML.Excel
Imports System.Text
Imports System.IO
''' <summary>
''' Holds no fields, so each method works only on the connection or connection string it receives,
''' and instances can be created per call, as ImportFromExcel does with the other managers. The
''' connection-string overloads open their connection inside Using, so it is closed when the call
''' returns.
''' </summary>
Public Class ClassTransTaskManager
    Implements InterfaceSqlCommon(Of ClassTransTask)
    ''' <summary>
    ''' Imports tasks from an .xlsx stream in two phases. First, every row of every sheet is parsed
    ''' and checked into lst. Only then are the tasks saved: new ones with Insert, stored ones with
    ''' the full Update. Rows rejected by a check are not saved, but the other rows still are. The
    ''' result is an empty string when every row parsed and saved, otherwise the collected messages.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As MemoryStream, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As String
        Try

            ' These managers are used only to check that a named user, vehicle or driver exists
            ' and to take its serial. Nothing is written through them.
            Dim driverManager = New ClassDriverManager
            Dim vehicleManager = New ClassVehicleInfoManager
            Dim userManager = New ClassUserInfoManager
            Dim sBuider = New System.Text.StringBuilder
            ' Opening the workbook reads the stream. An unreadable stream throws here, and the
            ' outer Catch returns its message before any row is saved.
            Dim reader = New ClosedXML.Excel.XLWorkbook(sr)

            Dim lst = New List(Of ClassTransTask)
            ' Every sheet is read with one column layout, A to AN as ExportToExcel writes it. The
            ' first row enumerated on each sheet is taken as its header and skipped.
            For Each sheet In reader.Worksheets
                Dim col = sheet.ColumnCount
                ' indexRow restarts on each sheet, so the row numbers in messages are per sheet.
                ' In a workbook with several sheets, the same number can refer to rows on
                ' different sheets.
                Dim indexRow = 0
                For Each r In sheet.Rows
                    indexRow += 1
                    Dim cols = sheet.RowCount
                    ' c is the 1-based column cursor. It is advanced once for every column from A
                    ' to AN, skipped columns included, so each letter comment matches the cell
                    ' read. Adding or removing a step shifts every field after it.
                    Dim c = 1
                    If indexRow > 1 Then
                        ' Per-row handler: an exception anywhere in the row, such as a value that
                        ' cannot be assigned to its field, is logged and reported with the
                        ' exception text. The loop then goes on with the next row.
                        Try
                            Dim m = New ClassTransTask
                            ' A row whose AN cell names a stored task starts from that task, so the
                            ' fields the sheet does not carry keep their stored values.
                            If IsNumeric(Trim(r.Cell(40).Value)) Then m = If(GetClassBySn(sqlCon, CInt(Trim(r.Cell(40).Value))), m)
                            With m
                                'A 任务编号
                                .taskNo = Trim(r.Cell(c).Value)

                                ' Column A must hold at least 10 characters, even though a new
                                ' task later gets a generated number; only tasks that are updated
                                ' keep the number from the sheet. Continue For jumps to the next
                                ' row of the For Each r loop, so the row never reaches lst.
                                If .taskNo.Length < 10 Then
                                    ' Each message is the row number followed by the value and a
                                    ' reason. Messages are appended back to back with no
                                    ' separator, so an empty value leaves only the row number and
                                    ' the reason.
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .taskNo & "长度不够")
                                    Continue For
                                End If
                                'B 合同编号
                                c += 1
                                .contractNo = Trim(r.Cell(c).Value)

                                'C任务名称
                                c += 1
                                .taskName = Trim(r.Cell(c).Value)
                                'D申请人
                                c += 1
                                'E申请人姓名
                                c += 1
                                .requisitionerName = Trim(r.Cell(c).Value)
                                ' The footer note that ExportToExcel writes below the data has
                                ' text only in column A, long enough to pass the check above. If
                                ' it is left in the sheet it stops here: column E trims to an
                                ' empty string, length 0 is below 2, and the row is reported
                                ' instead of imported.
                                If .requisitionerName.Length < 2 Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .requisitionerName & "长度不够")

                                    Continue For
                                End If
                                ' Column D is skipped, and the requisitioner serial is taken from
                                ' the user found by the name in column E, so editing D in a sheet
                                ' has no effect. A name with no matching user rejects the row.
                                Dim rInfo = userManager.GetUserinfoByUsername(.requisitionerName, sqlCon, False)
                                If rInfo Is Nothing Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .requisitionerName & "不存在")

                                    Continue For
                                End If
                                .requisitioner = rInfo.CenterSN

                                'F申请时间
                                c += 1
                                ' Dates and other values are assigned as trimmed text and
                                ' converted to the field's type on assignment. Text that does not
                                ' convert raises an exception, which the row's handler reports.
                                .requestDate = Trim(r.Cell(c).Value)
                                'G申请人所属单位编码
                                c += 1
                                .requesterOrgCode = Trim(r.Cell(c).Value)
                                'H出发地
                                c += 1
                                .departAddr = Trim(r.Cell(c).Value)
                                'I目的地
                                c += 1
                                .dstAddr = Trim(r.Cell(c).Value)
                                'J事由
                                c += 1
                                .requestMemo = Trim(r.Cell(c).Value)
                                'K人员数量
                                c += 1
                                .humanCount = Trim(r.Cell(c).Value)
                                'L货物数量
                                c += 1
                                .materialCount = Trim(r.Cell(c).Value)
                                'M预计出发时间
                                c += 1
                                .expectedDepartDate = Trim(r.Cell(c).Value)
                                'N要求到达时间
                                c += 1
                                .mustArrDate = Trim(r.Cell(c).Value)
                                'O用车联系人
                                c += 1
                                .contactHuman = Trim(r.Cell(c).Value)
                                'p用车联系人电话
                                c += 1
                                .contactPhone = Trim(r.Cell(c).Value)
                                'Q 预计在途时间
                                c += 1
                                ' Defaults to 0 so that a blank or non-numeric cell does not
                                ' reject the row. For example, "2.5" passes IsNumeric and is
                                ' assigned, while an empty cell or "abc" fails it and leaves 0.
                                .expectedOnlineHour = 0
                                Dim tmp = Trim(r.Cell(c).Value)
                                If IsNumeric(tmp) Then
                                    .expectedOnlineHour = tmp
                                End If

                                'R 工作状态
                                c += 1
                                'S 审批人
                                c += 1
                                ' Column R is skipped, so workStatus is the stored task's value
                                ' when column AN named one, or the value a new ClassTransTask
                                ' starts with. The approver name must match a user, whose serial
                                ' becomes approver.
                                .approverName = Trim(r.Cell(c).Value)
                                Dim appInfo = userManager.GetUserinfoByUsername(.approverName, sqlCon, False)
                                If appInfo Is Nothing Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .approverName & "不存在")

                                    Continue For
                                End If
                                .approver = appInfo.CenterSN
                                'T 审批时间
                                c += 1
                                .approveDate = Trim(r.Cell(c).Value)
                                'U 审批意见
                                c += 1
                                .approveMemo = Trim(r.Cell(c).Value)
                                'V 审批状态
                                c += 1
                                ' The export writes the status name; a number is read as well.
                                .approveStatus = [Enum].Parse(GetType(EnumApproveStatus), Trim(r.Cell(c).Value))
                                'w 派车人
                                c += 1
                                .dispatcherName = Trim(r.Cell(c).Value)
                                ' The dispatcher name is checked the same way as the approver, and
                                ' the matched user's serial becomes dispatcher.
                                Dim dspInfo = userManager.GetUserinfoByUsername(.dispatcherName, sqlCon, False)
                                If dspInfo Is Nothing Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .dispatcherName & "不存在")

                                    Continue For
                                End If
                                .dispatcher = dspInfo.CenterSN
                                'x 派车电话
                                c += 1
                                .dispatcherPhone = Trim(r.Cell(c).Value)
                                'Y 车牌号
                                c += 1
                                Dim tmpvhcNO = Trim(r.Cell(c).Value)
                                ' A blank plate number is rejected before the lookup, so its
                                ' message carries only the row number and the reason.
                                If tmpvhcNO.Length = 0 Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, tmpvhcNO & "长度不够")

                                    Continue For

                                End If
                                ' Only the plate's existence is checked. The found record is not
                                ' kept, so vehicleSn is not taken from it and stays whatever m
                                ' already held.
                                If vehicleManager.GetVehicleInfoByVno(tmpvhcNO, sqlCon, False, False, -1) Is Nothing Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, tmpvhcNO & "不存在")

                                    Continue For
                                End If
                                .vehicleNo = tmpvhcNO
                                'Z 派车时间
                                c += 1
                                .dispatchDate = Trim(r.Cell(c).Value)
                                'AA 派车意见
                                c += 1
                                .dispatchMemo = Trim(r.Cell(c).Value)
                                'AB 司机
                                c += 1
                                .driverName = Trim(r.Cell(c).Value)
                                ' Lookup is by driver name. A missing list or an empty one rejects
                                ' the row.
                                Dim l = driverManager.GetDriverListByDriverName(.driverName, sqlCon)
                                If l Is Nothing OrElse l.Count = 0 Then
                                    sBuider.AppendFormat("第{0}行,{1}", indexRow, .driverName & "不存在")

                                    Continue For
                                End If
                                ' When several drivers share the name, the first entry of the
                                ' returned list supplies driverSn.
                                Dim driver = l(0)
                                .driverSn = driver.DriverID
                                'AC司机电话
                                c += 1
                                .driverPhone = Trim(r.Cell(c).Value)
                                'AD 接单时间
                                c += 1
                                .driverAckDate = Trim(r.Cell(c).Value)
                                'AE 出发前里程
                                c += 1
                                ' Mileage and fuel figures are assigned as text like the dates
                                ' above. The fee columns AJ to AM are only stepped over, so values
                                ' there are not stored.
                                .distanceBef = Trim(r.Cell(c).Value)
                                'AF 出发前油量
                                c += 1
                                .oilBef = Trim(r.Cell(c).Value)
                                'AG 回程里程
                                c += 1
                                .distanceAf = Trim(r.Cell(c).Value)
                                'AH 回程油量
                                c += 1
                                .oilAf = Trim(r.Cell(c).Value)
                                'AI加油量
                                c += 1
                                .oilAdd = Trim(r.Cell(c).Value)
                                'AJ停车费
                                c += 1
                                'AK路桥费
                                c += 1
                                'AL违章费
                                c += 1
                                'AM其它费用
                                c += 1
                                'AN存储序号
                                c += 1
                                ' AN is column 40, the same cell read before the With block. Blank
                                ' or non-numeric text sets sn to -1, which phase two treats as a
                                ' new task unless a stored task has that serial. A number whose
                                ' task no longer exists is also inserted: the early lookup finds
                                ' nothing, m stays new, sn is set here, and the second lookup
                                ' again finds nothing.
                                Dim tmpSN = Trim(r.Cell(c).Value)
                                If tmpSN.Length = 0 Then
                                    .sn = -1
                                ElseIf IsNumeric(tmpSN) Then
                                    .sn = tmpSN
                                Else
                                    .sn = -1
                                End If

                                c += 1

                            End With
                            ' Reached only when every check passed. Any Continue For above skips
                            ' this line, so rejected rows are neither added nor saved.
                            lst.Add(m)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_  ImportFromExcel")
                            sBuider.AppendFormat("第{0}行,{1}", indexRow, ex.Message)
                        End Try
                    End If
                Next
            Next
            ' Phase two saves tasks in the order they were parsed. A failed save adds a message
            ' and the loop carries on, so tasks saved before and after it stay saved.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                ' Generated task numbers are the current date as yyyyMMdd followed by indexLst
                ' padded to ten digits, 18 characters in all. The first candidate is the date
                ' followed by 0000099999. The loop below steps past numbers already stored, and
                ' indexLst is raised after every task, updated ones included. With an updated row
                ' first and a new row second, the new row starts trying at 0000100000.
                Dim indexLst = 99999
                For Each m In lst
                    ' A serial with no stored task, including -1 from a blank AN cell, makes this
                    ' a new task.
                    If GetClassBySn(sqlCon, m.sn) Is Nothing Then
                        ' A number already stored, e.g. by an earlier import that day, is skipped.
                        Do While GetClassByTaskNo(sqlCon, String.Format("{0}{1}", Now.ToString("yyyyMMdd"), indexLst.ToString("d10"))) IsNot Nothing
                            indexLst += 1
                        Loop
                        ' The number built here replaces whatever column A held for this row.
                        m.taskNo = String.Format("{0}{1}", Now.ToString("yyyyMMdd"), indexLst.ToString("d10"))
                        ' Insert and Update report failure only through their return value; a row
                        ' that fails to save adds a message to the result.
                        If Insert(sqlCon, m) < 0 Then sBuider.AppendFormat("{0},{1}", m.taskNo, "保存失败")
                    Else
                        ' The full update overwrites every column it lists from the imported
                        ' object. vehicleSn, the coordinates, workStatus and other fields the
                        ' sheet never fills keep the stored task's values, and updateDate is now.
                        m.updateDate = Now
                        If Update(sqlCon, m, EnumTransTaskUpdateMode.全部更新) < 0 Then sBuider.AppendFormat("{0},{1}", m.taskNo, "保存失败")
                    End If
                    ' Raised after every task, so a later new task always starts at a higher
                    ' candidate than any number tried before it in this import.
                    indexLst += 1
                Next

            End If
            ' When any message was collected, the text gets a fixed prefix; otherwise the empty
            ' string is the result.
            Dim buffer = sBuider.ToString
            If buffer.Length > 0 Then

                buffer = "存在错误：" & buffer
            End If
            Return buffer

        Catch ex As Exception
            ' Errors outside the per-row handler, such as an unreadable workbook, return the bare
            ' exception text, without the prefix and without logging. Tasks saved before the
            ' failure stay saved.
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr, passes all filters to the overload below and returns its
    ''' path. If the connection cannot be opened, the error is logged and the result is an empty
    ''' string.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal driverName As String, ByVal vehicleNO As String, ByVal taskNo As String, ByVal departAddr As String, ByVal dstAddr As String, ByVal contactHuman As String, ByVal contactPhone As String, ByVal workStatus As EnumTransTaskWorkStatus, ByVal approverName As String, ByVal approveStatus As EnumApproveStatus, ByVal dispatcherName As String, ByVal contractNo As String, ByVal driverSn As Integer) As String
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, driverName, vehicleNO, taskNo, departAddr, dstAddr, contactHuman, contactPhone, workStatus, approverName, approveStatus, dispatcherName, contractNo, driverSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Writes a header row, one row per task that GetListBy returns for the same filters, and a
    ''' footer note. It then saves the workbook and returns the full path, or an empty string when
    ''' anything throws. The 40 columns match the A to AN layout ImportFromExcel reads.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal driverName As String, ByVal vehicleNO As String, ByVal taskNo As String, ByVal departAddr As String, ByVal dstAddr As String, ByVal contactHuman As String, ByVal contactPhone As String, ByVal workStatus As EnumTransTaskWorkStatus, ByVal approverName As String, ByVal approveStatus As EnumApproveStatus, ByVal dispatcherName As String, ByVal contractNo As String, ByVal driverSn As Integer) As String
        Try

            Dim t = Now
            Dim xls = New XLWorkbook
            Dim per = xls.Worksheets.Add(pageHeader)
            per.Name = pageHeader
            ' cIndex and rIndex are the 1-based column and row cursors. Each header call below
            ' passes the same cell as start and end, so it fills one cell of row 1. The header
            ' order must stay in step with the data writes further down and with the import's
            ' column steps.
            Dim cIndex = 0
            Dim rIndex = 1

            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "任务编号", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "合同编号", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "任务名称", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "申请人", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "申请人姓名", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "申请时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "申请人单位", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "出发地", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "目的地", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "事由", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "人员数量", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "货物数量", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "预计出发时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "要求到达时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "用车联系人", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "用车联系人电话", 10, True, "")
            cIndex += 1

            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "预计在途时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "工作状态", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "审批人", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "审批时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "审批意见", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "审批状态", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "派车人", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "派车电话", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "车牌号", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "派车时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "派车意见", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "司机", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "司机电话", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "接单时间", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "出发前里程", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "出发前油量", 10, True, "")

            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "回车里程", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "回车油量", 10, True, "")

            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "加油量", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "停车费", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "路桥费", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "违章费用", 10, True, "")
            cIndex += 1
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "其它费用", 10, True, "")


            cIndex += 1
            ' Column 40, AN, holds the stored serial that ImportFromExcel uses to decide between
            ' updating a stored task and inserting a new one.
            ExcelMergeESheet(per, rIndex, cIndex, rIndex, cIndex, "存储序号", 10, True, "")


            cIndex += 1

            ' Widths are set for columns 1 to 36; the last four header columns keep the default
            ' width.
            Dim iIndex = 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20
            iIndex += 1
            per.Columns(iIndex, iIndex).Width = 20


            iIndex += 1
            ' Data starts on row 2, right under the header.
            rIndex += 1
            ' If the query fails it returns Nothing. The sheet then gets only the header and the
            ' footer note, and is still saved and its path returned.
            Dim lst = GetListBy(sqlCon, centersn, beginDate, endDate, driverName, vehicleNO, taskNo, departAddr, dstAddr, contactHuman, contactPhone, workStatus, approverName, approveStatus, dispatcherName, contractNo, driverSn)
            If lst IsNot Nothing Then
                For Each m In lst
                    ' cIndex restarts at 1 for each task, and every write below moves one column
                    ' right, so the order of these writes must match the header order above.
                    cIndex = 1
                    ' Code-like values such as numbers, counts, readings and phone numbers get a
                    ' leading apostrophe, the usual spreadsheet prefix for entering a value as
                    ' text.
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.taskNo)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.contractNo)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.taskName)
                    cIndex += 1
                    ' The requisitioner serial goes in column D, which ImportFromExcel steps over;
                    ' the import takes the serial from the name in column E instead.
                    per.Cell(rIndex, cIndex).Value = "'" & m.requisitioner
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.requisitionerName)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.requestDate)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.requesterOrgCode)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.departAddr)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.dstAddr)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.requestMemo)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.humanCount)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.materialCount)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "" & Trim(m.expectedDepartDate)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "" & Trim(m.mustArrDate)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.contactHuman)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.contactPhone)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & m.expectedOnlineHour
                    cIndex += 1
                    ' workStatus is written by name. The import skips column R, so a change made
                    ' here is not read back.
                    per.Cell(rIndex, cIndex).Value = "'" & Trim([Enum].GetName(GetType(EnumTransTaskWorkStatus), m.workStatus))
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.approverName)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.approveDate)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.approveMemo)
                    cIndex += 1
                    ' approveStatus is written as its enum name, which is the form Enum.Parse
                    ' reads back on import.
                    per.Cell(rIndex, cIndex).Value = [Enum].GetName(GetType(EnumApproveStatus), m.approveStatus)

                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.dispatcherName)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.dispatcherPhone)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.vehicleNo)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.dispatchDate)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.dispatchMemo)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.driverName)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = Trim(m.driverPhone)
                    cIndex += 1
                    ' driverAckDate is written as the value itself, without trimming or an
                    ' apostrophe.
                    per.Cell(rIndex, cIndex).Value = m.driverAckDate
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.distanceBef)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.oilBef)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.distanceAf)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.oilAf)
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & Trim(m.oilAdd)

                    'AJ停车费
                    cIndex += 1
                    ' The four fee columns are always written as 0 and are skipped on import; they
                    ' keep the layout aligned up to AN.
                    per.Cell(rIndex, cIndex).Value = "'" & 0
                    'AK路桥费
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & 0
                    'AL违章费
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & 0
                    'AM其它费用
                    cIndex += 1
                    per.Cell(rIndex, cIndex).Value = "'" & 0

                    'AN存储序号
                    cIndex += 1
                    ' The serial written here is what lets a re-imported row update this task
                    ' instead of creating a new one.
                    per.Cell(rIndex, cIndex).Value = "'" & m.sn

                    cIndex += 1
                    rIndex += 1
                Next

            End If
            ' The footer note lands on the row after the last task, or on row 2 when there are
            ' none. It asks users to keep the AN serial of an edited row, leave it blank for a new
            ' one, and delete the note row before importing.
            per.Cell(rIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
            ' RangeUsed spans the header, the data rows and the note row, so all of them get the
            ' thick outer and thin inner borders.
            per.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            per.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(per, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The file is saved under dirSaveTo joined to fileName with a backslash, and that same
            ' string is returned.
            Dim savePath = dirSaveTo & "\" & fileName
            xls.SaveAs(savePath)
            Return savePath
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Maps the current row of r to a new ClassTransTask by column name. A missing column, or a
    ''' value that cannot be assigned to its field, throws; the error is logged and Nothing is
    ''' returned. The list queries skip such rows, while the single-row queries return Nothing, the
    ''' same result as when no row exists.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTransTask Implements InterfaceSqlCommon(Of ClassTransTask).GetClassFromReader
        Try

            Dim m = New ClassTransTask
            With m


                .actArriveDate = r("actArriveDate")
                .approveDate = r("approveDate")
                .approveMemo = r("approveMemo")
                .approver = r("approver")
                .approverName = r("approverName")
                .approveStatus = r("approveStatus")
                .arriveDateReport = r("arriveDateReport")
                .arriveToCustomer = r("arriveToCustomer")
                .contactHuman = r("contactHuman")
                .contactPhone = r("contactPhone")
                .createDate = r("createDate")
                .departAddr = r("departAddr")
                .departDateReport = r("departDateReport")
                .departLat = r("departLat")
                .departLng = r("departLng")
                .departToCustomer = r("departToCustomer")
                .dispatchDate = r("dispatchDate")
                .dispatcher = r("dispatcher")
                .dispatcherName = r("dispatcherName")
                .dispatchMemo = r("dispatchMemo")
                .distanceAf = r("distanceAf")
                .distanceBef = r("distanceBef")
                .distanceReport = r("distanceReport")
                .driverAckDate = r("driverAckDate")
                .driverName = r("driverName")
                .driverSn = r("driverSn")
                .dstAddr = r("dstAddr")
                .dstLat = r("dstLat")
                .dstLng = r("dstLng")
                .expectedDepartDate = r("expectedDepartDate")
                .expectedOnlineHour = r("expectedOnlineHour")
                .humanCount = r("humanCount")
                .materialCount = r("materialCount")
                .mustArrDate = r("mustArrDate")
                .oilAdd = r("oilAdd")
                .oilAf = r("oilAf")
                .oilBef = r("oilBef")
                .oilReport = r("oilReport")
                .oilReportPer = r("oilReportPer")
                .parkAddr = r("parkAddr")
                .parkLat = r("parkLat")
                .parkLng = r("parkLng")
                .requestDate = r("requestDate")
                .requestMemo = r("requestMemo")
                .requisitioner = r("requisitioner")
                .requisitionerName = r("requisitionerName")
                .returnDate = r("returnDate")
                .sn = r("sn")
                .taskNo = r("taskNo")
                .vehicleNo = r("vehicleNo")
                .vehicleSn = r("vehicleSn")
                .workStatus = r("workStatus")
                .taskCancelMan = r("taskCancelMan")
                .updateDate = r("updateDate")
                .requesterOrgCode = r("requesterOrgCode")
                .driverPhone = r("driverPhone")
                .dispatcherPhone = r("dispatcherPhone")
                .smsToDriver = r("smsToDriver")

                .actDepartDate = r("actDepartDate")

                .taskName = r("taskName")
                .contractNo = r("contractNo")
            End With
            Return m
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function



    ''' <summary>
    ''' Converts value to text and doubles each single quote, so the result can sit between quotes
    ''' in the SQL text as one literal; for example, it's becomes it''s. Nothing becomes an empty
    ''' string, and dates take the current culture's format.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts one task as a single INSERT statement built with String.Format. Text and date values
    ''' go through SqlText inside quotes; numbers are placed without quotes. sn is not among the 60
    ''' columns listed, and updateDate is set to the current time rather than t.updateDate. Returns
    ''' the result of SqlExecuteNonQuery, or -1 when building or running the statement throws.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Insert
        Try
            With t
                ' The enums are copied to Integer first because String.Format writes an enum by
                ' its name, while the column needs the number.
                Dim workStatus As Integer = .workStatus
                Dim approveStatus As Integer = .approveStatus
                Dim sql = String.Format("INSERT INTO transTask
                (taskNo, departAddr, dstAddr, humanCount, materialCount, 
expectedDepartDate, expectedOnlineHour, mustArrDate, contactHuman, contactPhone, 
departLng, departLat, dstLng, dstLat, departToCustomer, 
arriveToCustomer, workStatus, approver, approverName, requisitioner, 
requisitionerName, requestDate, requestMemo, approveDate, approveMemo, 
                approveStatus, dispatcher, dispatcherName, vehicleSn, vehicleNo, 
dispatchDate, dispatchMemo, driverSn, driverName, smsToDriver, 

driverAckDate, distanceBef, distanceAf, actDepartDate, actArriveDate, 
departDateReport, arriveDateReport, oilBef, oilAf, oilAdd, 
distanceReport, oilReport, oilReportPer, returnDate, parkAddr, 
parkLng, parkLat, createDate, taskCancelMan, updateDate,
requesterOrgCode,driverPhone,dispatcherPhone,taskName,contractNo)
VALUES   ('{0}','{1}','{2}',{3},{4},
'{5}',{6},'{7}','{8}','{9}',
{10},{11},{12},{13},'{14}',
'{15}',{16},{17},'{18}',{19},
'{20}','{21}','{22}','{23}','{24}',
{25},{26},'{27}',{28},'{29}',
'{30}','{31}',{32},'{33}','{34}',
'{35}',{36},{37},'{38}','{39}',
'{40}','{41}',{42},{43},{44},
{45},{46},{47},'{48}','{49}',
{50},{51},'{52}','{53}','{54}',
'{55}','{56}','{57}','{58}','{59}')",
SqlText(Trim(.taskNo)), SqlText(Trim(.departAddr)), SqlText(Trim(.dstAddr)), .humanCount, .materialCount,
SqlText(.expectedDepartDate), .expectedOnlineHour, SqlText(.mustArrDate), SqlText(Trim(.contactHuman)), SqlText(Trim(.contactPhone)),
.departLng, .departLat, .dstLng, .dstLat, SqlText(.departToCustomer),
SqlText(Trim(.arriveToCustomer)), workStatus, .approver, SqlText(Trim(.approverName)), .requisitioner,
SqlText(Trim(.requisitionerName)), SqlText(.requestDate), SqlText(Trim(.requestMemo)), SqlText(.approveDate), SqlText(Trim(.approveMemo)),
approveStatus, .dispatcher, SqlText(Trim(.dispatcherName)), .vehicleSn, SqlText(Trim(.vehicleNo)),
SqlText(.dispatchDate), SqlText(Trim(.dispatchMemo)), .driverSn, SqlText(Trim(.driverName)), SqlText(.smsToDriver),
SqlText(.driverAckDate), .distanceBef, .distanceAf, SqlText(.actDepartDate), SqlText(.actArriveDate),
SqlText(.departDateReport), SqlText(.arriveDateReport), .oilBef, .oilAf, .oilAdd,
.distanceReport, .oilReport, .oilReportPer, SqlText(.returnDate), SqlText(Trim(.parkAddr)),
.parkLng, .parkLat, SqlText(.createDate), SqlText(Trim(.taskCancelMan)), Now(),
SqlText(Trim(.requesterOrgCode)), SqlText(Trim(.driverPhone)), SqlText(Trim(.dispatcherPhone)), SqlText(Trim(.taskName)), SqlText(Trim(.contractNo)))
                ' Placeholders {0} to {59} follow the order of the column list and of the argument
                ' list. A column added to one of the three must be added to all of them at the
                ' same position.
                Return SqlExecuteNonQuery(sqlCon, sql)

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Insert")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr for a single insert; returns -1 when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Insert
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Update
        Return -1
    End Function
    Public Function UpdateNotUse(ByVal dbStr As String, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Update

    End Function
    ''' <summary>
    ''' Writes only the columns that belong to updateMode, always for the row whose sn equals t.sn.
    ''' Every mode except the full update sets updateDate to the current time. A mode with no Case
    ''' here falls out of the Select and returns -1, as does any exception.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTransTask, ByVal updateMode As EnumTransTaskUpdateMode) As Integer
        Try
            Dim sql = ""

            With t
                ' Integer copies of the enums, for the same reason as in Insert: String.Format
                ' would otherwise write the member name into a numeric column.
                Dim workStatus As Integer
                Dim approveStatus As Integer
                workStatus = .workStatus
                approveStatus = .approveStatus
                Select Case updateMode
                    ' Request edit: addresses, counts, dates, contact details, coordinates, the
                    ' departToCustomer and arriveToCustomer columns, workStatus, requisitioner,
                    ' memo, org code and approver.
                    Case EnumTransTaskUpdateMode.用车申请更新


                        sql = String.Format("UPDATE  transTask
SET          departAddr ='{1}', dstAddr ='{2}', humanCount ={3}, materialCount ={4}, expectedDepartDate ='{5}',
expectedOnlineHour ={6},mustArrDate ='{7}', contactHuman ='{8}', contactPhone ='{9}', departLng ={10},
departLat ={11}, dstLng ={12}, dstLat ={13}, departToCustomer ='{14}',arriveToCustomer ='{15}', 
workStatus ={16}, requisitioner ={17}, requisitionerName ='{18}', requestDate ='{19}',requestMemo ='{20}',updateDate='{21}',requesterOrgCode='{22}', 
approver={23},approverName='{24}' 
where sn={0}",
                       .sn, SqlText(Trim(.departAddr)), SqlText(Trim(.dstAddr)), .humanCount, .materialCount,
SqlText(.expectedDepartDate), .expectedOnlineHour, SqlText(.mustArrDate), SqlText(Trim(.contactHuman)), SqlText(Trim(.contactPhone)),
.departLng, .departLat, .dstLng, .dstLat, SqlText(.departToCustomer),
SqlText(.arriveToCustomer), workStatus, .requisitioner, SqlText(Trim(.requisitionerName)), SqlText(.requestDate),
SqlText(Trim(.requestMemo)), Now(), SqlText(Trim(.requesterOrgCode)), .approver, SqlText(.approverName))
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    Case EnumTransTaskUpdateMode.用车审批更新
                        ' This mode always writes workStatus 0, whatever t.workStatus holds,
                        ' together with the approval fields and the dispatcher.
                        workStatus = 0
                        ' Placeholder {7} is sn, and {8} and {9} are the dispatcher fields, so the
                        ' argument list puts .sn before .dispatcher.
                        sql = String.Format("UPDATE  transTask 
 SET          workStatus ={0}, approver ={1}, approverName ='{2}',  approveDate ='{3}', approveMemo ='{4}', approveStatus ={5},updateDate='{6}',
dispatcher={8}, dispatcherName='{9}' 
 where sn={7}",
                       workStatus, .approver, SqlText(Trim(.approverName)), SqlText(.approveDate), SqlText(Trim(.approveMemo)), approveStatus, Now, .sn, .dispatcher, SqlText(.dispatcherName))
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    ' Dispatch: dispatcher, vehicle, driver, smsToDriver, both phones, the
                    ' departToCustomer and arriveToCustomer columns, and workStatus taken from t.
                    Case EnumTransTaskUpdateMode.派车更新
                        sql = String.Format("UPDATE  transTask
 SET  dispatcher ={1}, dispatcherName ='{2}', vehicleSn ={3},vehicleNo ='{4}', dispatchDate ='{5}', 
dispatchMemo ='{6}', driverSn ={7}, driverName ='{8}', smsToDriver ='{9}',updateDate='{10}',
driverPhone='{11}',dispatcherPhone='{12}',workStatus ={13}, arriveToCustomer='{14}',departToCustomer='{15}'  
where sn={0}",
                       .sn, .dispatcher, SqlText(Trim(.dispatcherName)), .vehicleSn, SqlText(Trim(.vehicleNo)), SqlText(.dispatchDate),
SqlText(Trim(.dispatchMemo)), .driverSn, SqlText(Trim(.driverName)), SqlText(.smsToDriver), Now(), SqlText(Trim(.driverPhone)), SqlText(Trim(.dispatcherPhone)), workStatus, SqlText(.arriveToCustomer), SqlText(.departToCustomer))
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    ' Driver acceptance writes driverAckDate and workStatus from t. The start and
                    ' arrival modes below follow the same pattern, each with its own date column.
                    Case EnumTransTaskUpdateMode.司机接单更新
                        sql = String.Format("UPDATE  transTask
 SET   driverAckDate ='{1}', workStatus ={2},updateDate='{3}'   
where sn={0}",
                       .sn, SqlText(.driverAckDate), workStatus, Now)
                        Return SqlExecuteNonQuery(sqlCon, sql)

                    Case EnumTransTaskUpdateMode.开始运行更新
                        sql = String.Format("UPDATE  transTask
 SET         departDateReport ='{1}', workStatus ={2},updateDate='{3}'   
 where sn={0}",
                       .sn, SqlText(.departDateReport), workStatus, Now)
                        Return SqlExecuteNonQuery(sqlCon, sql)

                    Case EnumTransTaskUpdateMode.到达目的地更新
                        sql = String.Format("UPDATE  transTask
 SET      arriveDateReport ='{1}', workStatus ={2},updateDate='{3}'    
where sn={0}",
                           .sn, SqlText(.arriveDateReport), workStatus, Now)
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    ' Cancellation stores workStatus from t and taskCancelMan; apart from
                    ' updateDate, no other column changes.
                    Case EnumTransTaskUpdateMode.任务取消更新
                        sql = String.Format("UPDATE  transTask
 SET   workStatus ={1},updateDate='{2}',taskCancelMan='{3}' 
where sn={0}",
                           .sn, workStatus, Now, SqlText(.taskCancelMan))
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    ' Trip end: both mileage readings, actual departure and arrival, the fuel
                    ' figures, return date, parking place and coordinates, and workStatus.
                    Case EnumTransTaskUpdateMode.任务结束更新
                        sql = String.Format("UPDATE  transTask
 SET  distanceBef ={1}, distanceAf ={2}, actDepartDate ='{3}', actArriveDate ='{4}', oilBef ={5}, oilAf ={6}, 
                oilAdd ={7}, returnDate ='{8}', parkAddr ='{9}', parkLng ={10}, parkLat ={11} , workStatus ={12},updateDate='{13}' 
 where sn={0}",
                            .sn, .distanceBef, .distanceAf, SqlText(.actDepartDate), SqlText(.actArriveDate), .oilBef, .oilAf, .oilAdd, SqlText(.returnDate), SqlText(Trim(.parkAddr)), .parkLng, .parkLat, workStatus, Now)
                        Return SqlExecuteNonQuery(sqlCon, sql)
                    ' Unlike the other modes, updateDate comes from t.updateDate rather than Now.
                    ' createDate is not among the columns written.
                    Case EnumTransTaskUpdateMode.全部更新
                        sql = String.Format("UPDATE  transTask
                    SET         taskNo ='{1}', departAddr ='{2}', dstAddr ='{3}', humanCount ={4}, materialCount ={5}, 
expectedDepartDate ='{6}', expectedOnlineHour ={7},  mustArrDate ='{8}', contactHuman ='{9}', contactPhone ='{10}', 
departLng ={11}, departLat ={12}, dstLng ={13}, dstLat ={14}, departToCustomer ='{15}', 
 arriveToCustomer ='{16}', workStatus ={17}, approver ={18}, approverName ='{19}', requisitioner ={20}, 
requisitionerName ='{21}', requestDate ='{22}', requestMemo ='{23}', approveDate ='{24}', approveMemo ='{25}', 
approveStatus ={26}, dispatcher ={27}, dispatcherName ='{28}', vehicleSn ={29}, vehicleNo ='{30}', 
dispatchDate ='{31}', dispatchMemo ='{32}', driverSn ={33}, driverName ='{34}', smsToDriver ='{35}', 
driverAckDate ='{36}',  distanceBef ={37}, distanceAf ={38}, actDepartDate ='{39}', actArriveDate ='{40}', 
departDateReport ='{41}', arriveDateReport ='{42}', oilBef ={43}, oilAf ={44}, oilAdd ={45}, 
distanceReport ={46}, oilReport ={47}, oilReportPer ={48}, returnDate ='{49}', parkAddr ='{50}',
parkLng ={51}, parkLat ={52}, taskCancelMan='{53}',updateDate='{54}',taskName='{55}',contractNo='{56}',
requesterOrgCode='{57}',driverPhone='{58}',dispatcherPhone='{59}' 
                    where sn={0}",
                        .sn, SqlText(Trim(.taskNo)), SqlText(Trim(.departAddr)), SqlText(Trim(.dstAddr)), .humanCount, .materialCount, SqlText(.expectedDepartDate), .expectedOnlineHour, SqlText(.mustArrDate), SqlText(Trim(.contactHuman)), SqlText(Trim(.contactPhone)), .departLng, .departLat, .dstLng, .dstLat, SqlText(.departToCustomer),
 SqlText(.arriveToCustomer), workStatus, .approver, SqlText(Trim(.approverName)), .requisitioner, SqlText(Trim(.requisitionerName)), SqlText(.requestDate), SqlText(Trim(.requestMemo)), SqlText(.approveDate), SqlText(Trim(.approveMemo)), approveStatus, .dispatcher, SqlText(Trim(.dispatcherName)), .vehicleSn, SqlText(Trim(.vehicleNo)), SqlText(Trim(.dispatchDate)), SqlText(Trim(.dispatchMemo)), .driverSn, SqlText(Trim(.driverName)), SqlText(.smsToDriver), SqlText(Trim(.driverAckDate)), .distanceBef, .distanceAf, SqlText(.actDepartDate), SqlText(.actArriveDate), SqlText(.departDateReport), SqlText(.arriveDateReport), .oilBef, .oilAf, .oilAdd, .distanceReport, .oilReport, .oilReportPer, SqlText(.returnDate), SqlText(Trim(.parkAddr)), .parkLng, .parkLat, SqlText(Trim(.taskCancelMan)), SqlText(.updateDate), SqlText(Trim(.taskName)), SqlText(Trim(.contractNo)), SqlText(Trim(.requesterOrgCode)), SqlText(Trim(.driverPhone)), SqlText(Trim(.dispatcherPhone)))
                        Return SqlExecuteNonQuery(sqlCon, sql)
                End Select
            End With


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Update")

        End Try
        ' Reached when a mode matches no Case or the statement throws.
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr for one update; returns -1 when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTransTask, ByVal updateMode As EnumTransTaskUpdateMode) As Integer

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t, updateMode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Update")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr and runs the filtered query; returns Nothing when the
    ''' connection fails.
    ''' </summary>
    Public Function GetListBy(ByVal dbStr As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal driverName As String, ByVal vehicleNO As String, ByVal taskNo As String, ByVal departAddr As String, ByVal dstAddr As String, ByVal contactHuman As String, ByVal contactPhone As String, ByVal workStatus As EnumTransTaskWorkStatus, ByVal approverName As String, ByVal approveStatus As EnumApproveStatus, ByVal dispatcherName As String, ByVal contractNo As String, ByVal driverSn As Integer) As List(Of ClassTransTask)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, beginDate, endDate, driverName, vehicleNO, taskNo, departAddr, dstAddr, contactHuman, contactPhone, workStatus, approverName, approveStatus, dispatcherName, contractNo, driverSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetListBy")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one SELECT over transTask from the filters that are set, joined with AND; with no
    ''' filter set, every task is returned. Returns an empty list when nothing matches and Nothing
    ''' when the query throws, so the caller can tell the two apart.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal driverName As String, ByVal vehicleNO As String, ByVal taskNo As String, ByVal departAddr As String, ByVal dstAddr As String, ByVal contactHuman As String, ByVal contactPhone As String, ByVal workStatus As EnumTransTaskWorkStatus, ByVal approverName As String, ByVal approveStatus As EnumApproveStatus, ByVal dispatcherName As String, ByVal contractNo As String, ByVal driverSn As Integer) As List(Of ClassTransTask)
        Try
            ' Nothing for a text filter counts as not set. contractNo is not handled here; Trim
            ' below turns Nothing into an empty string.
            If driverName Is Nothing Then
                driverName = ""
            End If
            If vehicleNO Is Nothing Then
                vehicleNO = ""
            End If
            If taskNo Is Nothing Then
                taskNo = ""
            End If
            If departAddr Is Nothing Then
                departAddr = ""
            End If
            If dstAddr Is Nothing Then
                dstAddr = ""
            End If
            If contactHuman Is Nothing Then
                contactHuman = ""
            End If
            If contactPhone Is Nothing Then
                contactPhone = ""
            End If
            If approverName Is Nothing Then
                approverName = ""
            End If
            If dispatcherName Is Nothing Then
                dispatcherName = ""
            End If

            Dim sql = String.Format("SELECT   transTask.*  FROM transTask  ")
            Dim lst = New List(Of String)

            ' The date range applies only when beginDate is earlier than endDate; equal dates or a
            ' reversed range drop it. Both ends are formatted with the current culture, and
            ' BETWEEN includes both ends.
            If beginDate < endDate Then
                lst.Add(String.Format(" transTask.requestDate between '{0}' and '{1}' ", beginDate, endDate))

            End If

            ' Only driverName, vehicleNO, taskNo and contractNo are trimmed. The other text
            ' filters are matched as given, spaces included.
            driverName = Trim(driverName)

            vehicleNO = Trim(vehicleNO)
            taskNo = Trim(taskNo)


            ' centersn -1 means no role filter, and then driverSn is ignored too. Any other value
            ' limits the result to tasks where that user is approver, requisitioner or dispatcher,
            ' or whose driverSn equals the separate driverSn argument. For example, centersn 5 and
            ' driverSn 12 give (approver=5 or requisitioner=5 or dispatcher=5 or driverSn=12).
            If centersn <> -1 Then

                Dim lstc = New List(Of String)
                lstc.Add(String.Format(" transTask.approver={0} ", centersn))
                lstc.Add(String.Format(" transTask.requisitioner={0} ", centersn))
                lstc.Add(String.Format(" transTask.dispatcher={0} ", centersn))
                lstc.Add(String.Format(" transTask.driverSn={0} ", driverSn))
                lst.Add(String.Format(" ({0}) ", String.Join(" or ", lstc)))
            End If

            contractNo = Trim(contractNo)

            ' Each text filter is a substring match, LIKE '%value%', with single quotes doubled. A
            ' % or _ inside the value acts as a wildcard.
            If contractNo.Length > 0 Then
                lst.Add(String.Format(" transTask.contractNo like '%{0}%' ", contractNo.Replace("'", "''")))
            End If
            If driverName.Length > 0 Then
                lst.Add(String.Format(" transTask.driverName like '%{0}%' ", driverName.Replace("'", "''")))
            End If
            If vehicleNO.Length > 0 Then
                lst.Add(String.Format(" transTask.vehicleNO like '%{0}%' ", vehicleNO.Replace("'", "''")))
            End If

            If taskNo.Length > 0 Then
                lst.Add(String.Format(" transTask.taskNo like '%{0}%' ", taskNo.Replace("'", "''")))
            End If

            If departAddr.Length > 0 Then
                lst.Add(String.Format(" transTask.departAddr like '%{0}%' ", departAddr.Replace("'", "''")))
            End If

            If dstAddr.Length > 0 Then
                lst.Add(String.Format(" transTask.dstAddr like '%{0}%' ", dstAddr.Replace("'", "''")))
            End If
            If contactHuman.Length > 0 Then
                lst.Add(String.Format(" transTask.contactHuman like '%{0}%' ", contactHuman.Replace("'", "''")))
            End If
            If contactPhone.Length > 0 Then

                lst.Add(String.Format(" transTask.contactPhone like '%{0}%' ", contactPhone.Replace("'", "''")))
            End If
            If approverName.Length > 0 Then
                lst.Add(String.Format(" transTask.approverName like '%{0}%' ", approverName.Replace("'", "''")))
            End If
            If dispatcherName.Length > 0 Then
                lst.Add(String.Format(" transTask.dispatcherName like '%{0}%' ", dispatcherName.Replace("'", "''")))
            End If

            ' The 所有状态 member of each status enum means no filter; any other member is compared as
            ' its integer value.
            If workStatus <> EnumTransTaskWorkStatus.所有状态 Then
                Dim p1 As Integer = workStatus
                lst.Add(String.Format(" transTask.workStatus={0} ", p1))
            End If
            If approveStatus <> EnumApproveStatus.所有状态 Then
                Dim p2 As Integer = approveStatus
                lst.Add(String.Format(" transTask.approveStatus={0} ", p2))
            End If

            Dim wh = String.Join(" and ", lst)
            If wh.Length > 0 Then
                sql = String.Format("{0} where {1}", sql, wh)
            End If
            ' Rows for which GetClassFromReader returns Nothing are left out, and the read
            ' continues.
            Dim m = New List(Of ClassTransTask)
            Using reader = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTransTaskManager_ GetListBy")
                While reader.Read
                    Dim s = GetClassFromReader(reader)
                    If s IsNot Nothing Then
                        m.Add(s)
                    End If
                End While
            End Using
            Return m



        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetListBy")

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Deletes the row whose sn equals t.sn; no other field of t is used. Returns the result of
    ''' SqlExecuteNonQuery, or -1 on an exception.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Delete
        Try
            Dim sql As String
            sql = String.Format("delete from transTask where sn ={0}", t.sn)

            Return SqlExecuteNonQuery(sqlCon, sql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Update")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr for one delete; returns -1 when the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTransTask) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).Delete
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of DeleteBydriverID.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).DeleteByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBydriverID(sqlCon, driverID)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes, in one statement, every row whose driverID column equals driverID.
    ''' </summary>
    Public Function DeleteBydriverID(ByVal sqlCon As IDbConnection, ByVal driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransTask).DeleteByFlag
        Try
            Dim sql As String
            sql = String.Format("delete from transTask where driverID ={0}", driverID)
            Return SqlExecuteNonQuery(sqlCon, sql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of GetListByCentersn; returns Nothing when the connection fails.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassTransTask) Implements InterfaceSqlCommon(Of ClassTransTask).GetListByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every task in which centersn is the approver, requisitioner, dispatcher or driver.
    ''' Unlike GetListBy, the same value is compared with driverSn, and no other filter applies. For
    ''' example, centersn 5 gives approver=5 or requisitioner=5 or dispatcher=5 or driverSn=5.
    ''' </summary>
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassTransTask) Implements InterfaceSqlCommon(Of ClassTransTask).GetListByFlag
        Try
            Dim sql = String.Format("SELECT   transTask.*  FROM transTask  ")
            Dim lst = New List(Of String)

            lst.Add(String.Format(" transTask.approver={0} ", centersn))
            lst.Add(String.Format(" transTask.requisitioner={0} ", centersn))
            lst.Add(String.Format(" transTask.dispatcher={0} ", centersn))
            lst.Add(String.Format(" transTask.driverSn={0} ", centersn))

            sql = String.Format(" {0} where {1} ", sql, String.Join(" or ", lst))



            ' As in GetListBy: an empty list when nothing matches, Nothing when the query throws,
            ' and rows that fail to map are left out.
            Dim m = New List(Of ClassTransTask)
            Using reader = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTransTaskManager_ GetListByCentersn")
                While reader.Read
                    Dim s = GetClassFromReader(reader)
                    If s IsNot Nothing Then
                        m.Add(s)
                    End If
                End While
            End Using
            Return m


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the org-code query; returns Nothing when the connection fails.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As System.Collections.Generic.List(Of ClassTransTask) Implements InterfaceSqlCommon(Of ClassTransTask).GetListByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_  GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on requesterOrgCode, after trimming orgCode and doubling its quotes. Passing
    ''' Nothing trims to an empty string, which matches tasks with an empty code.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassTransTask) Implements InterfaceSqlCommon(Of ClassTransTask).GetListByFlag
        Try
            Dim m = New List(Of ClassTransTask)
            Dim sql = String.Format("SELECT   transTask.*  FROM transTask  where requesterOrgCode='{0}'", Trim(orgCode).Replace("'", "''"))
            Using reader = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTransTaskManager_  GetListByOrgCode")
                While reader.Read
                    Dim s = GetClassFromReader(reader)
                    If s IsNot Nothing Then
                        m.Add(s)
                    End If
                End While
            End Using
            Return m
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_  GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of GetClassByTaskNo.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal taskNo As String) As ClassTransTask Implements InterfaceSqlCommon(Of ClassTransTask).GetClassByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a task by exact task number. It returns Nothing when there is no match, when the query
    ''' throws, and when the row fails to map. ImportFromExcel relies on the no-match result to pick
    ''' a free generated number.
    ''' </summary>
    Public Function GetClassByTaskNo(ByVal sqlCon As IDbConnection, ByVal taskNo As String) As ClassTransTask Implements InterfaceSqlCommon(Of ClassTransTask).GetClassByFlag
        Try
            Dim sql = String.Format("SELECT * FROM transTask where taskNo='{0}' ", If(taskNo, "").Replace("'", "''"))
            Using reader = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTransTaskManager_ GetClassByTaskNo")
                While reader.Read
                    ' Returns on the first row read, so any further rows with the same task number
                    ' are not looked at.
                    Return GetClassFromReader(reader)

                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function

    Public Function GetLastByNotUse(ByVal dbStr As String, ByVal driverID As Integer) As ClassTransTask Implements InterfaceSqlCommon(Of ClassTransTask).GetClassByFlag

    End Function

    Public Function GetLastByNotUse(ByVal sqlCon As IDbConnection, ByVal driverID As Integer) As ClassTransTask Implements InterfaceSqlCommon(Of ClassTransTask).GetClassByFlag

    End Function

    ''' <summary>
    ''' Connection-string form of GetClassBySn.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassTransTask
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a task by its serial, and returns Nothing when there is no such row or the read fails.
    ''' ImportFromExcel calls it both to start a row from its stored task and to choose between
    ''' insert and full update.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassTransTask
        Try
            Dim sql = String.Format("SELECT   transTask.*  
FROM      transTask  WHERE   (transTask.sn = {0} )", sn)

            Using reader = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTransTaskManager_ GetClassBySn")
                While reader.Read
                    ' Returns on the first row read.
                    Return GetClassFromReader(reader)
                End While
            End Using


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTransTaskManager_ GetClassBySn")

        End Try
        Return Nothing
    End Function
End Class
