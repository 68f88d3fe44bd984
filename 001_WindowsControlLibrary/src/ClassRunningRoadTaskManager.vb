' Stores and reads running-road task rows in the runningRoadTask table. It builds SQL text, runs
' it through the ModuleSql helpers and maps each result onto ClassRunningRoadTask, and it moves
' tasks in and out of Excel workbooks with ClosedXML. Most operations come in pairs: the overload
' taking a connection string opens a connection, calls the overload taking an open IDbConnection,
' disposes the connection, and on any exception logs it and returns -1, Nothing or an empty
' string. Every task query except the driver-name list inner-joins Vehicle on vehicle number and
' runningRoad on road sn, so a task whose vehicle or road row is missing never comes back. Quoted
' text values reach the SQL through SqlText.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Windows.Forms.ListView
Imports ClosedXML.Excel
Imports CommonDll
Imports NetLibrary
Public Class ClassRunningRoadTaskManager
    Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask)

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example a'b
    ''' becomes a''b. Quoted text values in this class pass through here, while numbers, booleans,
    ''' enums and dates are formatted into the SQL directly.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Reads every worksheet of the workbook in sr and skips the first row of each sheet as a
    ''' header. Each later row becomes a task built from columns 2 to 18, in the order ExportToExcel
    ''' writes them; column 1 is ignored. A row is rejected, with a message naming its row and
    ''' column, when its task number already exists, its vehicle number is empty or unknown for
    ''' centersn, or its road name is unknown for centersn. Accepted rows are inserted only after
    ''' all sheets are read.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer, viManager As ClassVehicleInfoManager) As String
        Try

            ' Collects every per-row message. Messages from the lookup checks end with a line
            ' break, while those from the catch and from failed inserts are appended without one.
            Dim sbError = New Text.StringBuilder

            Dim wb As New XLWorkbook(sr)
            Dim ls As New List(Of ClassRunningRoadTask)
            ' One road manager serves all rows, and each road name is looked up within centersn.
            Dim rrdm = New ClassRunningRoadManager
            For Each w As IXLWorksheet In wb.Worksheets
                Dim colCount = w.ColumnCount()
                ' j is the 1-based row number within the current sheet. It restarts at 1 for each
                ' worksheet because a Dim with an initializer runs on every pass, and it only
                ' feeds the header check and the messages.
                Dim j = 1
                For Each r As IXLRow In w.Rows
                    ' k is the column cursor and starts at 2. Each field read is followed by k = k
                    ' + 1, so a message that reports k names the column being checked.
                    Dim k As Integer = 2
                    ' Row 1 of each sheet is the header row and produces no task.
                    If j > 1 Then
                        Try
                            Dim c = New ClassRunningRoadTask
                            With c
                                ' The task number is checked against the database and against
                                ' the rows already read from this file. GetClassByFlag uses inner
                                ' joins, so a stored task whose vehicle or road row is gone is not
                                ' found.
                                .taskNo = Trim(r.Cell(k).Value)
                                '检查编号是否存在
                                If GetClassByFlag(sqlCon, .taskNo) IsNot Nothing OrElse ls.Exists(Function(x) x.taskNo = c.taskNo) Then
                                    sbError.AppendLine(String.Format("第{0}第{1}列错误，任务编号已存在", j, k))
                                    ' A rejected row must advance j itself, because Continue For
                                    ' jumps past the j += 1 at the bottom of the loop. The row
                                    ' never reaches ls, so it is not inserted.
                                    j += 1
                                    Continue For
                                End If
                                k = k + 1
                                .driver = Trim(r.Cell(k).Value)

                                k = k + 1
                                .driverPhone = Trim(r.Cell(k).Value)
                                k = k + 1
                                .driverEvalLevel = ConvertStringToInt(Trim(r.Cell(k).Value))
                                k = k + 1
                                .vehicleNo = Trim(r.Cell(k).Value)
                                ' An empty vehicle number is rejected before any lookup, so
                                ' GetVehicleInfoByVno only runs with a non-empty value.
                                If .vehicleNo.Length = 0 Then
                                    sbError.AppendLine(String.Format("第{0}第{1}列错误，车牌号不能为空", j, k))
                                    j += 1
                                    Continue For
                                End If
                                ' The vehicle must be found for centersn. Its vehiclesn is copied
                                ' onto the task so that Insert can store vehicleSn without another
                                ' lookup.
                                Dim vi = viManager.GetVehicleInfoByVno(.vehicleNo, sqlCon, False, False, centersn)
                                If vi Is Nothing Then
                                    sbError.AppendLine(String.Format("第{0}第{1}列错误，车牌号不存在", j, k))
                                    j += 1
                                    Continue For
                                End If
                                .vehicleSn = vi.vehiclesn
                                k = k + 1
                                .roadName = Trim(r.Cell(k).Value)

                                ' The road name resolves to its sn within the same center. Insert
                                ' writes only roadSn; roadName serves this lookup and the error
                                ' text.
                                Dim cr = rrdm.GetClassByCentersnRoadName(sqlCon, centersn, .roadName)
                                If cr Is Nothing Then
                                    sbError.AppendLine(String.Format("第{0}第{1}列错误，线路名称{2}不存在", j, k, .roadName))
                                    j += 1
                                    Continue For
                                End If
                                .roadSn = cr.sn

                                k = k + 1
                                .goodsName = Trim(r.Cell(k).Value)
                                k = k + 1
                                .logisticsCode = Trim(r.Cell(k).Value)
                                k = k + 1
                                .loadWeight = ConvertStringToInt(Trim(r.Cell(k).Value))
                                k = k + 1
                                .tag = Trim(r.Cell(k).Value)

                                ' k is advanced here, before the fixed fields are set, so the next
                                ' cell read, loadingGoodsWeightUnit, comes from column 12.
                                k = k + 1
                                ' createDate is set here, but Insert writes the current time again
                                ' rather than this value.
                                .createDate = Now
                                ' Every imported task gets createSrc FLASH, is marked not over and
                                ' starts in status 未知, whatever the sheet holds.
                                .createSrc = EnumUserLoginMode.FLASH
                                .isOver = False
                                .runningStatus = EnumRunningRoadStatus.未知

                                .loadingGoodsWeightUnit = Trim(r.Cell(k).Value)
                                k = k + 1
                                .unloadingGoodsNum = ConvertStringToInt(Trim(r.Cell(k).Value))
                                k = k + 1
                                .unloadingGoodsNumUnit = Trim(r.Cell(k).Value)
                                k = k + 1
                                .platformTruckCode = Trim(r.Cell(k).Value)
                                k = k + 1
                                .platformDriverCode = Trim(r.Cell(k).Value)
                                k = k + 1
                                .ownerOrgCode = Trim(r.Cell(k).Value)
                                k = k + 1
                                .ownerOrgName = Trim(r.Cell(k).Value)
                                k = k + 1

                            End With
                            ' A task is added only when every check passed and no cell read threw,
                            ' so the ls.Exists check above sees only accepted rows. A task number
                            ' repeated later in the file is reported against the later row.
                            ls.Add(c)
                        Catch ex As Exception
                            ' Any exception while reading a row, including one from the lookups,
                            ' is logged and reported with the row number, and the loop moves on to
                            ' the next row.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_  ImportFromExcel")
                            sbError.AppendFormat("第{0}行,{1}", j, ex.Message)
                        End Try
                    End If
                    j += 1
                Next
            Next
            ' Inserts run one at a time with no transaction. Insert does not throw (a failed
            ' statement returns -1); a failed row is reported with the row errors, and the other
            ' rows are still inserted.
            If ls IsNot Nothing AndAlso ls.Count > 0 Then
                For Each s In ls
                    ' The failure message names the vehicle number, not the task number.
                    If Insert(sqlCon, s) < 0 Then sbError.AppendFormat("{0},{1}", s.vehicleNo, "保存失败")
                Next
            End If
            ' Example: with two rows, one naming an unknown road, the result is 存在错误： followed by
            ' that row's message, and the other row is still inserted. With no data rows and no
            ' errors, the result is 成功.
            Dim b = sbError.ToString
            If b.Length > 0 Then
                b = "存在错误：" & b
            Else
                b = "成功"
            End If
            Return b
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection for the export and disposes it afterwards. Returns the saved file's
    ''' full path, or an empty string when opening the connection or the export fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds one sheet named pageHeader. Row 1 holds 18 header cells, and rows 2 onward hold one
    ''' task each from GetListByFlag for centersn. The column order matches what ImportFromExcel
    ''' reads, with column 1 carrying the task sn that the import skips.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try

            Dim t = Now
            Dim wb As New XLWorkbook()
            Dim ws = wb.Worksheets.Add(pageHeader)
            ws.Name = pageHeader
            ' i is the sheet row and j the column. Each cell is written at (i, j) and then j is
            ' advanced, so a new column must be added at the same position in the header block,
            ' the width block and the data block.
            Dim j = 0
            Dim i = 1
            j = 1
            ' The start and end cell are the same, so each header occupies a single cell.
            ExcelMergeESheet(ws, i, j, i, j, "序号", 10, True, "")
            '设置内容
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "任务编号", 10, True, "")
            '设置内容
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "司机姓名", 10, True, "")
            '设置内容
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "司机电话", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "司机等级", 10, True, "")
            '设置内容
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "车牌号", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "线路名称", 10, True, "")


            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "货物名称", 10, True, "")

            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "订单编码", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "装载重量", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "其它信息", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "货物重量单位编码", 10, True, "")
            '卸货数量
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "卸货数量", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "卸货数量单位", 10, True, "")

            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "平台级车辆编码", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "平台级主驾编码", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "所属公司编码", 10, True, "")

            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "所属公司名字", 10, True, "")

            j = j + 1
            '设置列宽
            Dim c = 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ws.Columns(c, c).Width = 20
            c = c + 1
            ' Data starts on row 2, right below the headers.
            i = i + 1
            ' Only tasks whose vehicle is grouped under centersn are exported. When the query
            ' returns Nothing, the sheet keeps just the header row.
            Dim l = GetListByFlag(sqlCon, centersn)
            If l IsNot Nothing Then
                For Each r In l
                    j = 1
                    ' Column 1 holds the task's sn, its database key.
                    ws.Cell(i, j).Value = r.sn
                    j = j + 1
                    ' Task number, driver phone, driver level, logistics code and the two platform
                    ' codes are written with a leading apostrophe; the other columns take the raw
                    ' values.
                    ws.Cell(i, j).Value = "'" & r.taskNo
                    '设置内容
                    j = j + 1
                    ws.Cell(i, j).Value = r.driver
                    '设置内容
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & r.driverPhone
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & r.driverEvalLevel
                    '设置内容
                    j = j + 1
                    ws.Cell(i, j).Value = r.vehicleNo
                    j = j + 1
                    ws.Cell(i, j).Value = r.roadName


                    j = j + 1
                    ws.Cell(i, j).Value = r.goodsName
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & r.logisticsCode
                    j = j + 1
                    ws.Cell(i, j).Value = r.loadWeight
                    j = j + 1
                    ws.Cell(i, j).Value = r.tag

                    '卸货数量
                    j = j + 1
                    ws.Cell(i, j).Value = r.loadingGoodsWeightUnit
                    j = j + 1
                    ws.Cell(i, j).Value = r.unloadingGoodsNum
                    j = j + 1
                    ws.Cell(i, j).Value = r.unloadingGoodsNumUnit
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & r.platformTruckCode
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & r.platformDriverCode
                    j = j + 1
                    ws.Cell(i, j).Value = r.ownerOrgCode
                    j = j + 1
                    ws.Cell(i, j).Value = r.ownerOrgName
                    j = j + 1
                    ' After the 18 columns, i moves to the next sheet row. The leftover j
                    ' increment is reset by j = 1 for the next task.
                    i = i + 1

                Next
            End If
            ' RangeUsed covers the header row and every data row written, so the thick border
            ' surrounds the whole table and thin lines separate the cells inside.
            ws.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            ws.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The path is dirSaveTo, a backslash and fileName, and this exact string is returned
            ' to the caller.
            Dim fileFullName = dirSaveTo & "\" & fileName
            wb.SaveAs(fileFullName)
            Return fileFullName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Maps the result of cmdTxt onto a single task through ModuleSql. Each caller passes its own
    ''' name as tag.
    ''' </summary>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadTask)(sqlConn, cmdTxt, tag)
    End Function


    ''' <summary>
    ''' Connection-string form of Insert. It also returns -1 when the connection cannot be opened.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassRunningRoadTask) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of Update. It also returns -1 when the connection cannot be opened.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassRunningRoadTask) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only isOver and runningStatus on the rows with the given task number. isOver is set
    ''' from True only for 已到达 and from False for every other status, so moving a task from 已到达 to
    ''' another status makes it unfinished again. Every row sharing that task number is updated.
    ''' </summary>
    Public Function UpdateStatus(sqlCon As IDbConnection, taskNo As String, runningStatus As EnumRunningRoadStatus) As Integer
        Try
            Dim b = CByte(runningStatus)
            Dim isOver = ConvertBooleanToByte(False)
            Dim cmdTxt As String = ""
            If runningStatus = EnumRunningRoadStatus.已到达 Then
                isOver = ConvertBooleanToByte(True)
            End If
            cmdTxt = String.Format("UPDATE  runningRoadTask 
SET  isOver={0},runningStatus={1} where taskNo='{2}'", isOver, b, SqlText(taskNo))
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ UpdateStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of UpdateStatus. It returns -1 when the connection cannot be opened;
    ''' otherwise it returns whatever the connection overload returns.
    ''' </summary>
    Public Function UpdateStatus(dbStr As String, taskNo As String, runningStatus As EnumRunningRoadStatus) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateStatus(sqlCon, taskNo, runningStatus)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ UpdateStatus")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassRunningRoadTask) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the task whose sn matches, through DeleteByFlag. Returns -1 if the connection cannot
    ''' be opened.
    ''' </summary>
    Public Function DeleteBySn(dbStr As String, sn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByFlag(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    '根据车牌号查找
    Public Function GetListByVehicleNo(dbStr As String, vehicleNo As String) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleNo(sqlCon, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByVehicleNo")
        End Try
        Return Nothing
    End Function
    '根据车牌号查找
    Public Function GetListByVehicleNo(sqlCon As IDbConnection, vehicleNo As String) As List(Of ClassRunningRoadTask)
        Try
            ' Returns every task with this vehicle number, finished or not. Each row carries the
            ' vehicle's sn as vsn, its terminal id as tid, and the road name.
            Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where runningRoadTask.vehicleNo='{0}'", SqlText(vehicleNo))
            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByUser")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByVehicleNo")
        End Try
        Return Nothing
    End Function

    '根据车牌号查找
    Public Function GetClassByVehicleNoCreateDate(sqlCon As IDbConnection, vehicleNo As String, createDate As Date) As ClassRunningRoadTask
        Try
            ' Matches on the inporttime column, compared with createDate as String.Format renders
            ' it. A task with the same vehicle number but a different inporttime is not returned.
            Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where runningRoadTask.vehicleNo='{0}' and runningRoadTask.inporttime='{1}'", SqlText(vehicleNo), createDate)
            Return GetClassFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByUser")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetClassByVehicleNoCreateDate")
        End Try
        Return Nothing
    End Function

    Public Function GetListByRoadSn(dbStr As String, roadSn As Integer, isOver As Boolean, createSrc As EnumUserLoginMode, logisticscode As String, Optional vehicleNo As String = "") As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByRoadSn(sqlCon, roadSn, isOver, createSrc, logisticscode, vehicleNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByRoadSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists tasks on one road with the given finished state. It narrows further only by the
    ''' filters that are set: logisticscode and vehicleNo when not empty, and createSrc unless it is
    ''' 所有. Example: roadSn 3, isOver False, createSrc 所有, logisticscode empty and vehicleNo V1 give
    ''' where runningRoadTask.roadSn=3 and runningRoadTask.isOver='False' and
    ''' runningRoadTask.vehicleNo='V1'.
    ''' </summary>
    Public Function GetListByRoadSn(sqlCon As IDbConnection, roadSn As Integer, isOver As Boolean, createSrc As EnumUserLoginMode, logisticscode As String, Optional vehicleNo As String = "") As List(Of ClassRunningRoadTask)
        Try
            Dim createSrc1 As Integer = createSrc

            Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
where runningRoadTask.roadSn={0} and runningRoadTask.isOver='{1}' ", roadSn, isOver)
            ' A Nothing logisticscode throws here, and the catch turns that into a Nothing result.
            ' Callers pass an empty string to skip the filter.
            If logisticscode.Length > 0 Then
                cmdTxt = String.Format("{0}  and runningRoadTask.logisticscode='{1}'", cmdTxt, SqlText(logisticscode))
            End If
            ' 所有 means no source filter. Any other value is compared by its integer value.
            If createSrc <> EnumUserLoginMode.所有 Then

                cmdTxt = String.Format("{0}  and runningRoadTask.createSrc={1}", cmdTxt, createSrc1)
            End If
            If vehicleNo.Length > 0 Then
                cmdTxt = String.Format("{0}  and runningRoadTask.vehicleNo='{1}'", cmdTxt, SqlText(vehicleNo))
            End If

            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByRoadSn1")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByRoadSn")
        End Try
        Return Nothing
    End Function

    Public Function GetDriverNameList(dbStr As String, isContainsOver As Boolean) As List(Of String)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDriverNameList(sqlCon, isContainsOver)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetDriverNameList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list when no task matches, and Nothing when the query or the reading fails.
    ''' </summary>
    Public Function GetDriverNameList(sqlCon As IDbConnection, isContainsOver As Boolean) As List(Of String)
        Try
            Dim bIsOver As Byte = ConvertBooleanToByte(isContainsOver)
            ' True lists drivers of all tasks, finished or not, and False lists drivers of
            ' unfinished ones only. Names come out distinct and sorted.
            Dim cmdTxt = If(isContainsOver, "select distinct driver from runningRoadTask order by driver", String.Format("select distinct driver from runningRoadTask where isOver ={0} order by driver", bIsOver))
            Dim result As New List(Of String)
            Using sdr As IDataReader = SqlGetReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetDriverNameList")
                Do While sdr.Read
                    ' A NULL driver arrives as DBNull, which cannot convert to String. One such
                    ' row therefore sends the method through the catch to a Nothing result.
                    result.Add(sdr("driver"))
                Loop
            End Using
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetDriverNameList")
        End Try
        Return Nothing
    End Function


    Public Function GetListAll(dbStr As String, isContainsOver As Boolean, createSrc As EnumUserLoginMode) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListAll(sqlCon, isContainsOver, createSrc)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListAll")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists tasks across all roads. isContainsOver False keeps only rows with isOver=0, and any
    ''' createSrc other than 所有 keeps only that source. Each condition carries its own spaces, so
    ''' for source 2 with both set, String.Join gives where  runningRoadTask.isOver=0 and
    ''' runningRoadTask.createSrc=2 . With neither set, no where clause is added.
    ''' </summary>
    Public Function GetListAll(sqlCon As IDbConnection, isContainsOver As Boolean, createSrc As EnumUserLoginMode) As List(Of ClassRunningRoadTask)
        Try

            Dim createSrc1 As Integer = createSrc
            Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn")
            Dim ary = New List(Of String)
            If isContainsOver = False Then
                ary.Add(" runningRoadTask.isOver=0 ")
            End If
            If createSrc <> EnumUserLoginMode.所有 Then
                ary.Add(String.Format(" runningRoadTask.createSrc={0} ", createSrc1))
            End If
            If ary.Count > 0 Then
                cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join("and", ary))
            End If
            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByUser")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListAll")
        End Try
        Return Nothing
    End Function


    Public Function GetListByUser(dbStr As String, isContainsOver As Boolean, ui As ClassUserInfo) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUser(sqlCon, isContainsOver, ui)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the user's roles in order to pick the query. The owner role keeps tasks whose order's
    ''' clientOrgCode equals the user's OrgCode, and the carrier role keeps tasks whose
    ''' carrierOrgCode equals it. The driver role keeps tasks whose driverPhone equals the user's
    ''' Phone. The system, management and audit roles select all tasks and stop the walk. A later
    ''' matching role replaces an earlier role's query, and the four roles with empty cases leave
    ''' the query as it was.
    ''' </summary>
    Public Function GetListByUser(sqlCon As IDbConnection, isContainsOver As Boolean, ui As ClassUserInfo) As List(Of ClassRunningRoadTask)
        Try
            Dim cmdTxt = String.Format(" ")

            For Each j As Integer In ui.userRole.roleTypeList
                Select Case CType(j, EnumUserRoleType)

                    Case EnumUserRoleType.业主角色
                        ' The owner and carrier queries also inner-join runningRoadOrder on
                        ' logisticsCode. Only tasks with a matching order come back, once per
                        ' matching order.
                        cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      runningRoadOrder ON  
      runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where        runningRoadOrder.clientOrgCode='{0}'", SqlText(ui.OrgCode))
                    Case EnumUserRoleType.承运商角色
                        cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      runningRoadOrder ON  
      runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where  runningRoadTask.carrierOrgCode='{0}'", SqlText(ui.OrgCode))
                    Case EnumUserRoleType.系统角色, EnumUserRoleType.管理人员角色, EnumUserRoleType.审核角色

                        cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn ", ui.OrgCode)
                        ' Exit For makes these roles win over any role listed after them, so such
                        ' a user sees every task, subject only to the isOver filter below.
                        Exit For
                    Case EnumUserRoleType.驾驶员角色
                        cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where runningRoadTask.driverPhone='{0}'", SqlText(ui.Phone))
                    Case EnumUserRoleType.库房主管角色
                    Case EnumUserRoleType.物资专责角色
                    Case EnumUserRoleType.派车角色
                    Case EnumUserRoleType.费用录入角色
                End Select
            Next
            ' With isContainsOver False, only unfinished tasks are kept and rows whose createSrc
            ' is 98 are dropped. Whether the text already contains where decides if the condition
            ' is joined with and or opens the where clause.
            If isContainsOver = False Then
                If cmdTxt.Contains("where") Then
                    cmdTxt = String.Format(" {0} and runningRoadTask.isOver=0 and runningRoadTask.createSrc<>98 ", cmdTxt)

                Else
                    cmdTxt = String.Format(" {0} where runningRoadTask.isOver=0  and runningRoadTask.createSrc<>98 ", cmdTxt)
                End If
            End If
            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByUser")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByUser")
        End Try
        Return Nothing
    End Function


    Public Function GetListByTaskNoTopNLike(dbStr As String, taskNo As String, topN As Integer) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNoTopNLike(sqlCon, taskNo, topN)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByTaskNoTopNLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Has no catch of its own, so a query failure reaches the caller; the dbStr overload catches
    ''' it and returns Nothing. topN fills TOP, and taskNo may match anywhere in taskno. Only quotes
    ''' are doubled, so a % or _ in taskNo still acts as a LIKE wildcard. Example: taskNo 12 with
    ''' topN 5 gives the first five tasks, in taskno order, whose number contains 12.
    ''' </summary>
    Public Function GetListByTaskNoTopNLike(sqlCon As IDbConnection, taskNo As String, topN As Integer) As List(Of ClassRunningRoadTask)
        Dim cmdTxt = String.Format("SELECT top {1}  runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where runningRoadTask.taskno like '%{0}%' order by runningRoadTask.taskno ", SqlText(taskNo), topN)
        Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByTaskNoTopNLike")
    End Function

    ''' <summary>
    ''' The list queries in this class end here and hand their SQL and caller label to ModuleSql.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadTask) Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassRunningRoadTask)(sqlConn, cmdTxt, tag)
    End Function


    ''' <summary>
    ''' Deletes by sn and returns SqlExecuteNonQuery's result. There is no catch here, so any
    ''' exception reaches the caller.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).DeleteByFlag

        Dim cmdtxt = String.Format("delete from runningRoadTask where sn={0}", sn)

        Return SqlExecuteNonQuery(sqlCon, cmdtxt)
    End Function


    ''' <summary>
    ''' Delegates to GetListByFlag, which filters by centersn.
    ''' </summary>
    Public Function GetListByCentersn(dbStr As String, centersn As Integer) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByFlag(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds tasks through the vehicle's grouping: _Grouping links a VehicleSN to a CenterSN, and
    ''' only tasks whose vehicle is grouped under centersn are returned. A vehicle grouped more than
    ''' once under that center yields its task once per grouping row. The vehicle columns are
    ''' aliased TerminalID and VehicleSN rather than the vsn and tid used by the other queries.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassRunningRoadTask) Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetListByFlag
        Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.TerminalID AS TerminalID, 
      Vehicle.VehicleSN AS VehicleSN, runningRoad.roadName
FROM runningRoadTask INNER JOIN
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN
      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where _Grouping.CenterSN={0}", centersn)
        Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByCentersn")
    End Function

    Public Function GetListByTaskNoTop10Like(dbStr As String, taskNo As String) As List(Of ClassRunningRoadTask)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNoTop10Like(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetListByTaskNoTop10Like")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fixed-size form of GetListByTaskNoTopNLike with TOP (10). Like that method, it has no catch
    ''' of its own.
    ''' </summary>
    Public Function GetListByTaskNoTop10Like(sqlCon As IDbConnection, taskNo As String) As List(Of ClassRunningRoadTask) Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetListByFlag
        Dim cmdTxt = String.Format("
SELECT TOP (10) runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
 where runningRoadTask.taskno like '%{0}%' order by runningRoadTask.taskno ", SqlText(taskNo))
        Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetListByTaskNoTop10Like")
    End Function


    Public Function GetClassByTerminalId(dbStr As String, terminalId As String, isOver As Boolean) As ClassRunningRoadTask
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTerminalId(sqlCon, terminalId, isOver)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetClassByTerminalId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row whose terminalId and isOver match, read through the reader overload of
    ''' GetClassFromReader. Returning inside the loop still disposes the reader, because of Using.
    ''' Nothing comes back when no row matches or the query fails. isOver is compared as the quoted
    ''' text True or False.
    ''' </summary>
    Public Function GetClassByTerminalId(sqlCon As IDbConnection, terminalId As String, isOver As Boolean) As ClassRunningRoadTask
        Try
            Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
where runningRoadTask.terminalId='{0}' and runningRoadTask.isOver='{1}'", SqlText(terminalId), isOver)
            Using sdr As IDataReader = SqlGetReader(sqlCon, cmdTxt, "GetClassByTerminalId")
                Do While sdr.Read
                    Return GetClassFromReader(sdr)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetClassByTerminalId")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByTaskNo(dbStr As String, taskNo As String) As ClassRunningRoadTask
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByFlag(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks a task up by its task number. ImportFromExcel relies on it to refuse numbers already
    ''' stored.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, taskNo As String) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetClassByFlag
        Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
where runningRoadTask.taskNo='{0}'", SqlText(taskNo))
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetClassByTaskNo")
    End Function
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassRunningRoadTask
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same query shape as GetClassByFlag, but keyed on the numeric sn, which is formatted in
    ''' unquoted.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetClassByFlag
        Dim cmdTxt = String.Format("SELECT runningRoadTask.*, Vehicle.VehicleSN AS vsn, 
      Vehicle.TerminalID AS tid, runningRoad.roadName 
FROM runningRoadTask INNER JOIN 
      Vehicle ON runningRoadTask.vehicleNo = Vehicle.VehicleNO INNER JOIN 
      runningRoad ON runningRoadTask.roadSn = runningRoad.sn 
where runningRoadTask.sn={0}", sn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassRunningRoadTaskManager_ GetClassBySn")
    End Function


    ''' <summary>
    ''' Maps the current row of a reader that is already positioned. GetClassByTerminalId calls it
    ''' after Read has returned True.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassRunningRoadTask)(r, "ClassRunningRoadTaskManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Writes one row covering 23 columns of the task, leaving out roadName and sn. Text fields
    ''' other than terminalId are trimmed, and all quoted text passes through SqlText. isOver
    ''' becomes a byte through ConvertBooleanToByte, createSrc an Integer and runningStatus a Byte.
    ''' createDate is always the current time, not t.createDate.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassRunningRoadTask) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).Insert
        Dim createSrc1 As Integer = t.createSrc
        Dim r = t
        Dim isOver1 As Byte = ConvertBooleanToByte(t.isOver)
        Dim runStatus As Byte = t.runningStatus

        Dim cmdTxt = String.Format("INSERT INTO runningRoadTask
                (taskNo, driver, driverPhone, driverEvalLevel, vehicleNo, 
roadSn, goodsName, logisticsCode, loadWeight, tag, 
                createDate, createSrc,vehicleSn,isOver,terminalId,
runningStatus, loadingGoodsWeightUnit, unloadingGoodsNum,unloadingGoodsNumUnit, platformTruckCode, 
platformDriverCode, ownerOrgCode, ownerOrgName)
 VALUES   ('{0}','{1}','{2}',{3},'{4}',
{5},'{6}','{7}',{8},'{9}',
'{10}',{11},'{12}',{13},'{14}',
{15},'{16}',{17},'{18}','{19}',
'{20}','{21}','{22}')", SqlText(Trim(r.taskNo)), SqlText(Trim(r.driver)), SqlText(Trim(r.driverPhone)), r.driverEvalLevel, SqlText(Trim(r.vehicleNo)),
                     r.roadSn, SqlText(Trim(r.goodsName)), SqlText(Trim(r.logisticsCode)), r.loadWeight, SqlText(Trim(r.tag)),
                     Now, createSrc1, r.vehicleSn, isOver1, SqlText(r.terminalId), runStatus, SqlText(Trim(r.loadingGoodsWeightUnit)), r.unloadingGoodsNum, SqlText(Trim(r.unloadingGoodsNumUnit)), SqlText(Trim(r.platformTruckCode)),
                     SqlText(Trim(r.platformDriverCode)), SqlText(Trim(r.ownerOrgCode)), SqlText(Trim(r.ownerOrgName)))


        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    ''' <summary>
    ''' Overwrites every stored column of the row whose sn equals t.sn, so a task with fields left
    ''' unset blanks those columns. createDate is reset to the current time on each update. Unlike
    ''' Insert, vehicleNo, goodsName and logisticsCode are not trimmed, and unloadingGoodsNum is
    ''' written in quotes.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassRunningRoadTask) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).Update
        Dim r = t
        Dim createSrc1 As Integer = t.createSrc
        Dim isOver1 As Byte = ConvertBooleanToByte(t.isOver)
        Dim runStatus As Byte = r.runningStatus

        Dim cmdTxt = String.Format("UPDATE  runningRoadTask
SET         taskNo ='{0}', driver ='{1}', driverPhone ='{2}', driverEvalLevel ={3}, vehicleNo ='{4}', 
roadSn ={5}, goodsName ='{6}', logisticsCode ='{7}', loadWeight ={8}, tag ='{9}', 
createDate ='{10}', createSrc ={11},vehiclesn={12},isOver={13},terminalId='{14}',
runningStatus={15},loadingGoodsWeightUnit='{16}', unloadingGoodsNum='{17}', 
unloadingGoodsNumUnit='{18}', platformTruckCode='{19}',platformDriverCode='{20}',
ownerOrgCode='{21}', ownerOrgName='{22}' where sn={23}", SqlText(Trim(r.taskNo)), SqlText(Trim(r.driver)), SqlText(Trim(r.driverPhone)), r.driverEvalLevel, SqlText(r.vehicleNo), r.roadSn, SqlText(r.goodsName), SqlText(r.logisticsCode), r.loadWeight, SqlText(Trim(r.tag)), Now, createSrc1, r.vehicleSn, isOver1, SqlText(r.terminalId),
                     runStatus, SqlText(Trim(r.loadingGoodsWeightUnit)), r.unloadingGoodsNum, SqlText(Trim(r.unloadingGoodsNumUnit)), SqlText(Trim(r.platformTruckCode)), SqlText(Trim(r.platformDriverCode)), SqlText(Trim(r.ownerOrgCode)), SqlText(Trim(r.ownerOrgName)), r.sn)

        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t play no part.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassRunningRoadTask) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).Delete
        Dim r = t
        Dim cmdTxt = String.Format("delete from runningRoadTask where sn={0}", r.sn)
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function


End Class
