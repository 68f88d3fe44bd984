Imports CommonDll
Imports NetLibrary
Imports System.IO
Imports System.Text
Imports ClosedXML.Excel
<Serializable()> _
Public Class ClassVehicleInfoManager
    Implements InterfaceSqlCommonNew(Of ClassVehicleInfo)

    ''' <summary>
    ''' Primary cache index keyed by vehiclesn. SyncVehicleInfoList puts the same ClassVehicleInfo
    ''' object into this index and the two below, so a change made through one lookup is visible
    ''' through the others. InitVehicleList clears and refills all three together, and Remove(vsn)
    ''' takes entries out of all three.
    ''' </summary>
    Private vehicleInfoList As New ClassHashtableHelper(Of classVehicleInfo)
    ''' <summary>
    ''' Secondary index keyed by VehicleNO. It is read by GetVehicleInfoIndexFromInfoListVno and by
    ''' the cache-first branch of both GetVehicleInfoByVno overloads.
    ''' </summary>
    Private vehicleInfoListByVno As New ClassHashtableHelper(Of classVehicleInfo)
    ''' <summary>
    ''' Secondary index keyed by TerminalID. It is read by GetVehicleInfoIndexFromInfoList and the
    ''' GetVehicleInfoByTid overloads. The spreadsheet importers call GetVehicleInfoByTid with a
    ''' forced database read, and the result is written back here.
    ''' </summary>
    Private vehicleInfoListByTid As New ClassHashtableHelper(Of classVehicleInfo)

    ''' <summary>
    ''' SQL fragment appended to list queries when expired vehicles are to be left out. It keeps
    ''' enabled vehicles whose EndServerTime falls on a later calendar day than today: datediff(day,
    ''' end, now) &lt; 0, so an end date of tomorrow gives -1 and passes while today gives 0 and
    ''' fails. It also keeps vehicles whose EndServerTime and RegisterTime fall on the same day. It
    ''' starts with "and", so it is only valid after a query that already has a where clause.
    ''' </summary>
    Private vehicleAddtional As String = " and  vehicle.vehicleenablestate='true' and (datediff(day,vehicle.EndServerTime,GETDATE())<0  or datediff(day,vehicle.EndServerTime,vehicle.RegisterTime)=0 ) "

    ''' <summary>
    ''' Scans the cache rather than the database, so it sees only vehicles loaded by InitVehicleList
    ''' or by an earlier lookup that synced them. The integer form of each vehicle's VehicleType is
    ''' compared with the enum value. The result is a new list, empty when nothing matches.
    ''' </summary>
    Public Function GetVehicleInfoHashByVehicleType(ByVal t As EnumGBVehicleType) As List(Of ClassVehicleInfo)
        Dim vList As New List(Of ClassVehicleInfo)
        For Each k In vehicleInfoList.GetKeys()
            Dim cv As ClassVehicleInfo = vehicleInfoList.GetValue(k)
            If CInt(cv.VehicleType) = t Then
                vList.Add(cv)

            End If
        Next
        Return vList
    End Function

    ''' <summary>
    ''' Reads every worksheet in sr and treats row 1 of each sheet as a header. Each data row
    ''' becomes one ClassVehicleInfo built from nine columns: group name, vehicle number, terminal
    ''' ID, SIM, owner, owner phone, vehicle type, model and query password. This is the same order
    ''' the matching export writes. All sheets are parsed before anything is written to the
    ''' database. Returns "" on success, the collected row errors prefixed with 存在错误： when some rows
    ''' failed, or the bare exception message when the workbook cannot be read or the save loop
    ''' throws.
    ''' </summary>
    Public Function ImportFromExcelForZENVODEX(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String

        Try
            Dim errMsg = New StringBuilder()
            Dim workbook = New XLWorkbook(sr)
            Dim vList As New List(Of ClassVehicleInfo)
            For Each sheet As IXLWorksheet In workbook.Worksheets
                Dim colCount = sheet.ColumnCount()
                Dim rowIndex = 1
                For Each row As IXLRow In sheet.Rows()
                    Dim columnIndex = 1
                    ' Row 1 of every sheet is skipped as a header, so a sheet that holds only a
                    ' header adds nothing. Each data row is parsed inside its own Try, so one bad
                    ' cell costs only that row.
                    If rowIndex > 1 Then
                        Try

                            Dim v As New ClassVehicleInfo
                            With v
                                ' Each cell value is converted to text and trimmed by the VB Trim
                                ' function. A blank cell therefore gives "", so every string field
                                ' set from the sheet is non-null.
                                .groupName = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                .VehicleNO = Trim(row.Cell(columnIndex).Value)
                                ' The vehicle number is the one required column. When it is blank,
                                ' Continue For moves straight to the next row, so the row is
                                ' neither added nor reported as an error.
                                If .VehicleNO.Length = 0 Then
                                    Continue For
                                End If

                                columnIndex += 1
                                .TerminalID = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                .SimNo = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                .Owner = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1

                                .OwnerMobileTelephone = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                ' Type text goes through Enum.Parse, which accepts a member name
                                ' of EnumGBVehicleType or a numeric string. A blank cell, or text
                                ' that fails to parse, falls back to 中型客车, so a bad type never
                                ' rejects the row.
                                If Trim(row.Cell(columnIndex).Value).Length > 0 Then
                                    Try
                                        .VehicleType = CInt([Enum].Parse(GetType(EnumGBVehicleType), (Trim(Trim(row.Cell(columnIndex).Value)))))
                                    Catch ex As Exception
                                        .VehicleType = EnumGBVehicleType.中型客车
                                    End Try
                                Else
                                    .VehicleType = EnumGBVehicleType.中型客车
                                End If
                                columnIndex += 1
                                .CarModel = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                .QueryPwd = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1

                                ' The registration and expiry columns of an exported sheet are not
                                ' read back. Every imported vehicle is enabled, registered at the
                                ' import time and given a service end exactly one year after that
                                ' time.
                                .VehicleEnableState = True
                                .RegisterTime = Now
                                .endSerVerTime = DateAdd(DateInterval.Year, 1, Now)
                                columnIndex += 1
                            End With
                            ' Only rows that parse without an exception reach vList. An exception
                            ' on any cell drops the whole row and is logged and recorded below
                            ' with rowIndex.
                            vList.Add(v)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ImportFromExcel")
                            ' Error text accumulates as 第N行,message for each failed row, with no
                            ' separator between entries. It is returned after the save loop, so
                            ' failed rows never stop the other rows from being saved.
                            errMsg.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)

                        End Try

                    End If
                    rowIndex += 1
                Next
            Next
            Dim errStr As String
            ' Saving happens vehicle by vehicle on the caller's connection. The terminal ID
            ' decides whether the row is new or an update of an existing vehicle.
            If vList IsNot Nothing AndAlso vList.Count > 0 Then
                Dim vgm As New ClassGroupingManager
                Dim gm As New ClassGroupManager
                For Each v In vList
                    ' forceUpdateFromDB is True, so the cache is ignored and the database decides
                    ' whether the terminal ID exists. A found vehicle is also written into the
                    ' three cache indexes by SyncVehicleInfoList. isContainsGroup is False, so any
                    ' grouping of the vehicle counts.
                    Dim vInDB As ClassVehicleInfo = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                    If vInDB Is Nothing Then 'tid not in db, add it

                        ' The insert result is not checked. The vehicle is read back by terminal
                        ' ID afterwards because the vehiclesn assigned by the database is needed
                        ' for the grouping row.
                        Dim rInsert = Insert(sqlCon, v)
                        If v.groupName.Length > 0 Then
                            vInDB = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                            ' Groups are looked up by center and name and created when missing,
                            ' with belongto -1 and the center itself as GroupManager. After
                            ' InsertGroupInfo the group is read again, because its groupID only
                            ' exists once the database has assigned it.
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            ' The grouping link is written only when both the re-read vehicle and
                            ' the group were found. If either read fails, the vehicle stays
                            ' inserted but is not linked to any group.
                            If vInDB IsNot Nothing AndAlso group IsNot Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            End If
                        End If
                    Else 'vno in db, update it
                        ' For a vehicle that already exists, a group name shorter than three
                        ' characters leaves its grouping untouched. For example, "A1" is ignored
                        ' while "East" moves the vehicle. A new vehicle accepts any non-empty
                        ' name.
                        If v.groupName.Length >= 3 Then 'add group
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            ' Reads the vehicle's current link in this center. With no link, one
                            ' is inserted. With a link to another group, that link is deleted
                            ' before the new one is inserted, so a change of group moves the
                            ' vehicle rather than adding a second link.
                            Dim vg As ClassGrouping = vgm.GetGroupingByVehicleSNCenterSN(vInDB.vehiclesn, centersn, sqlCon)
                            If vg Is Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            Else
                                If vg.GroupID <> group.groupID Then
                                    vgm.DeleteGroupingByVsnGidCsn(vInDB.vehiclesn, centersn, vg.GroupID, sqlCon)
                                    vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                                End If
                            End If
                        End If
                        ' Update writes every column from the parsed row object and matches on
                        ' that object's vehiclesn field. Update has no Try of its own, so a
                        ' database error here ends the whole save loop and comes back through the
                        ' outer Catch as the returned message.
                        Update(sqlCon, v)
                    End If
                Next
            End If
            ' An empty builder gives "", which the caller can take as success. Otherwise the
            ' accumulated row errors get the 存在错误： prefix.
            errStr = errMsg.ToString
            If errStr.Length > 0 Then
                errStr = "存在错误：" & errStr
            End If
            Return errStr
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection, delegates to the overload below and returns the saved file path.
    ''' Returns "" after logging when opening the connection fails; the inner overload handles its
    ''' own failures the same way.
    ''' </summary>
    Public Function ExportToExcelForZENVODEX(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcelForZENVODEX(sqlCon, pageHeader, dirSaveTo, fileName, centersn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcelForZENVODEX")

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a one-sheet workbook named pageHeader with eleven header cells in row 1 and one row
    ''' per vehicle of the center from row 2 down. It then saves the workbook as dirSaveTo\fileName.
    ''' The first nine columns are the ones the matching importer reads back, and registration and
    ''' expiry times follow as the last two.
    ''' </summary>
    Public Function ExportToExcelForZENVODEX(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try
            Dim nowDate As DateTime = Now
            Dim wb As XLWorkbook = New XLWorkbook
            Dim tmpSheet = wb.Worksheets.Add(pageHeader)
            tmpSheet.Name = pageHeader
            Dim columnIndex = 0
            Dim rowIndex = 1
            columnIndex = 1
            ' Each header goes through ExcelMergeESheet with the same start and end cell, so every
            ' header occupies exactly one cell of row 1. columnIndex advances one column per
            ' header.
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "房间名", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备名称", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "终端号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "SIM卡号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "所有人", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "所有人联系方式", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备类型", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备型号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "查询密码", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "注册时间", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "到期时间", 10, True, "")
            columnIndex += 1

            Dim i = 1
            ' Sets a fixed width of 20 on each of the eleven columns. The number of width
            ' assignments must match the number of headers when a column is added or removed.
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            rowIndex += 1

            ' Fetches the center's vehicles with group information joined, so groupName is filled.
            ' Every review status is included, and isContainsOverDate is True, so expired vehicles
            ' are exported too.
            Dim vList As List(Of ClassVehicleInfo) = GetVehicleListByCentersn(centersn, sqlCon, True, EnumReviewStatus.所有状态, True)
            If vList IsNot Nothing Then
                For Each v In vList
                    columnIndex = 1
                    ' Each data row is written in the same column order as the headers above.
                    ' columnIndex restarts at 1 for every vehicle, and rowIndex moves down one row
                    ' per vehicle.
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.groupName
                    columnIndex += 1
                    ' Identifier-like values get a leading apostrophe, the spreadsheet convention
                    ' for marking a cell as text, so long digit strings such as terminal and SIM
                    ' numbers are not shown as numbers.
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.VehicleNO
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.TerminalID
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.SimNo
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.Owner
                    columnIndex += 1

                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.OwnerMobileTelephone
                    columnIndex += 1

                    ' The type is written as its enum member name, which the importer's Enum.Parse
                    ' turns back into the same value. A number with no named member makes GetName
                    ' return Nothing for this cell.
                    tmpSheet.Cell(rowIndex, columnIndex).Value = [Enum].GetName(GetType(EnumGBVehicleType), v.VehicleType)
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.CarModel
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.QueryPwd
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.RegisterTime
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.endSerVerTime
                    columnIndex += 1
                    rowIndex += 1
                Next
            End If

            ' Borders cover RangeUsed, which always includes the header row written above, so the
            ' range exists even for a center with no vehicles.
            tmpSheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            tmpSheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(tmpSheet, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The returned path is the same string passed to SaveAs. Any failure while building or
            ' saving is logged, and "" is returned instead.
            Dim savePathName As String = dirSaveTo & "\" & fileName
            wb.SaveAs(savePathName)
            Return savePathName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcelForZENVODEX")
        End Try
        Return ""
    End Function
#Region "runningVehicleRoadOrder"
    ''' <summary>
    ''' 获取有在路运输运单的车辆
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRunningRoadVehicleListByOrgCode(ByVal dbStr As String, orgCode As String, ui As ClassUserInfo) As List(Of ClassVehicleInfo)
        ' Opens its own connection and delegates to the overload below. Returns Nothing after
        ' logging when the connection cannot be opened or the query fails.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetRunningRoadVehicleListByOrgCode(sqlCon, orgCode, ui)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager_ GetRunningRoadVehicleListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取有在路运输运单的车辆
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRunningRoadVehicleListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String, ui As ClassUserInfo) As List(Of ClassVehicleInfo)
        ' Picks the query from the user's role types. By default it matches unfinished orders
        ' (isEnd=0) where orgCode is the platform carrier or the platform client. Each role in
        ' roleTypeList then replaces the query, so the last matching role wins. System, management
        ' and review roles are the exception: they choose an unfiltered query and stop the loop.
        ' For example, roles 业主角色 then 承运商角色 end with the carrier query, while 承运商角色 then 系统角色 end
        ' with the unfiltered one.
        Try

            Dim cmdPara As String = Trim(orgCode)
            Dim cmdTxt As String = "SELECT distinct  Vehicle.* FROM      Vehicle INNER JOIN
                runningRoadTask ON Vehicle.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode
				where (runningRoadOrder.platformCarrierOrgCode=@p0 or runningRoadOrder.platformClientOrgCode=@p0) and runningRoadOrder.isEnd=0 "
            'get the roletype
            For Each k In ui.userRole.roleTypeList
                Select Case CType(k, EnumUserRoleType)
                    ' Owner role: only orders whose clientOrgCode equals the trimmed orgCode and
                    ' that are not ended.
                    Case EnumUserRoleType.业主角色
                        cmdPara = Trim(orgCode)
                        cmdTxt = "SELECT  distinct   Vehicle.* FROM      Vehicle INNER JOIN
                runningRoadTask ON Vehicle.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode
				where (runningRoadOrder.clientOrgCode=@p0) and runningRoadOrder.isEnd=0 "
                    ' Carrier role: reads runningRoadTask alone, matching tasks of that carrier
                    ' with isOver=0. orgCode is passed untrimmed in this case.
                    Case EnumUserRoleType.承运商角色
                        cmdPara = orgCode
                        cmdTxt = "SELECT   distinct  Vehicle.* 
FROM      Vehicle INNER JOIN
                runningRoadTask ON Vehicle.VehicleSN = runningRoadTask.vehicleSn
where runningRoadTask.carrierOrgCode=@p0 and runningRoadTask.isOver=0"

                    ' These roles see every vehicle with an unfinished order. Exit For makes them
                    ' take precedence over any role listed after them in roleTypeList.
                    Case EnumUserRoleType.系统角色, EnumUserRoleType.管理人员角色, EnumUserRoleType.审核角色
                        cmdPara = Trim(orgCode)
                        cmdTxt = "SELECT  distinct   Vehicle.* FROM      Vehicle INNER JOIN
                runningRoadTask ON Vehicle.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode
				where  runningRoadOrder.isEnd=0 "
                        Exit For
                    ' Driver role: vehicles are matched by the user's trimmed phone number against
                    ' runningRoadTask.driverPhone. This query has no condition on whether the task
                    ' is over.
                    Case EnumUserRoleType.驾驶员角色
                        cmdPara = Trim(ui.Phone)
                        cmdTxt = "SELECT   distinct    Vehicle.* 
FROM         Vehicle INNER JOIN
                      runningRoadTask ON Vehicle.VehicleSN = runningRoadTask.vehicleSn
where runningRoadTask.driverPhone=@p0"
                End Select
            Next
            ' Every query uses DISTINCT, so a vehicle with several matching tasks or orders comes
            ' back once. Returns Nothing after logging when ui or the query throws.
            Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetRunningRoadVehicleListByOrgCode", cmdPara)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager_ GetRunningRoadVehicleListByOrgCode")
        End Try
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Imports vehicles of one device type. Row parsing depends on vehicleType: 摩托车 rows require an
    ''' owner, and 卡口路口 rows require a vehicle number. Any other type matches no Case, so every row
    ''' is ignored, nothing is saved and "" is returned. Parsed rows then go through the same
    ''' insert-or-update and grouping sequence as the other importers. The result string follows the
    ''' same rules: "", prefixed row errors, or an exception message.
    ''' </summary>
    Public Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer, vehicleType As EnumGBVehicleType) As String
        Try
            Dim errMsg = New StringBuilder()
            Dim workbook = New XLWorkbook(sr)
            Dim vList As New List(Of ClassVehicleInfo)
            For Each sheet As IXLWorksheet In workbook.Worksheets
                Dim colCount = sheet.ColumnCount()
                Dim rowIndex = 1
                For Each row As IXLRow In sheet.Rows()
                    Dim columnIndex = 1
                    If rowIndex > 1 Then
                        Try
                            Select Case vehicleType
                                Case EnumGBVehicleType.摩托车
                                    Dim v As New ClassVehicleInfo
                                    With v
                                        '1
                                        .Owner = Trim(row.Cell(columnIndex).Value)
                                        If .Owner.Length = 0 Then
                                            Continue For
                                        End If
                                        columnIndex += 1
                                        '2
                                        .OwnerMobileTelephone = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '3.身份证
                                        .OwnerId = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '4.标签
                                        .TerminalID = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '5
                                        .VehicleType = EnumGBVehicleType.摩托车
                                        '6.车牌
                                        .VehicleNO = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '7
                                        .Yzbm = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        ' tmpStr is "" at this point, so IsDefined is False and
                                        ' CarModel keeps the 卡车 member. The column index still
                                        ' advances past the model cell, so colour, frame and
                                        ' engine numbers line up with the export layout.
                                        Dim tmpStr = ""
                                        '8
                                        .CarModel = EnumGBVehicleType.卡车
                                        If System.Enum.IsDefined(GetType(EnumGBVehicleType), tmpStr) Then
                                            .CarModel = System.Enum.Parse(GetType(EnumGBVehicleType), tmpStr)
                                        End If
                                        columnIndex += 1
                                        '9.颜色
                                        If Trim(row.Cell(columnIndex).Value).Length > 0 Then
                                            .CarColor = Trim(row.Cell(columnIndex).Value)
                                        Else
                                            .CarColor = [Enum].GetName(GetType(EnumPlateColor), EnumPlateColor.黄色)
                                        End If
                                        columnIndex += 1
                                        '10
                                        .CheJiaoHao = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '11
                                        .FaDongJiHao = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '12
                                        .Email = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '13
                                        .FirstUserName = ""
                                        '14.备注
                                        .MemoInfo = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        '15
                                        .fullCostOil = 0
                                        '16
                                        .emptyCostOil = 0
                                        ' Fixed defaults for this type: query password 111111,
                                        ' group 无分组, enabled, registered now and expiring three
                                        ' years later, with zero oil figures. 无分组 is non-empty and
                                        ' three characters long, so every row of this type goes
                                        ' through the group lookup and is linked to that group,
                                        ' for new and existing vehicles alike.
                                        .QueryPwd = "111111"
                                        .groupName = "无分组"
                                        .VehicleEnableState = True
                                        .RegisterTime = Now
                                        .endSerVerTime = DateAdd(DateInterval.Year, 3, Now)
                                        '17
                                        .GongSi = ""
                                        '18
                                        .halfCostOil = 0
                                    End With
                                    vList.Add(v)
                                ' Base-station rows use six columns: terminal ID, name, two values
                                ' stored in SecondUserName and FirstUserPhone, SIM and memo. The
                                ' typed export labels the two stored values longitude and
                                ' latitude. A blank second column skips the row.
                                Case EnumGBVehicleType.卡口路口
                                    Dim v As New ClassVehicleInfo
                                    With v
                                        .TerminalID = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        .VehicleNO = Trim(row.Cell(columnIndex).Value)
                                        If .VehicleNO.Length = 0 Then
                                            Continue For
                                        End If
                                        columnIndex += 1
                                        .SecondUserName = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        .FirstUserPhone = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        .SimNo = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        .VehicleType = EnumGBVehicleType.卡口路口
                                        .MemoInfo = Trim(row.Cell(columnIndex).Value)
                                        columnIndex += 1
                                        ' Everything not in the sheet gets fixed defaults: yellow
                                        ' plate colour name, empty owner fields, query password
                                        ' 111111, group 无分组, three-year service and CarModel 卡车.
                                        .CarColor = [Enum].GetName(GetType(EnumPlateColor), EnumPlateColor.黄色)
                                        .Owner = ""
                                        .OwnerMobileTelephone = ""
                                        .fullCostOil = 0
                                        .emptyCostOil = 0
                                        .QueryPwd = "111111"
                                        .groupName = "无分组"
                                        .VehicleEnableState = True
                                        .RegisterTime = Now
                                        .endSerVerTime = DateAdd(DateInterval.Year, 3, Now)
                                        .CheJiaoHao = ""
                                        .FaDongJiHao = ""
                                        .GongSi = ""
                                        .CarModel = EnumGBVehicleType.卡车
                                    End With
                                    vList.Add(v)
                            End Select
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ImportFromExcel")
                            errMsg.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)

                        End Try

                    End If
                    rowIndex += 1
                Next
            Next
            Dim errStr As String
            ' The save loop below is the same terminal-ID keyed insert-or-update used by the other
            ' importers. New vehicles are re-read for their vehiclesn before grouping, and
            ' existing ones are moved to the named group when the name has at least three
            ' characters.
            If vList IsNot Nothing AndAlso vList.Count > 0 Then
                Dim vgm As New ClassGroupingManager
                Dim gm As New ClassGroupManager
                For Each v In vList
                    ' Forced database lookup by terminal ID; a found vehicle is also synced into
                    ' the cache.
                    Dim vInDB As ClassVehicleInfo = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                    If vInDB Is Nothing Then 'tid not in db, add it

                        Dim rInsert = Insert(sqlCon, v)
                        If v.groupName.Length > 0 Then
                            vInDB = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            If vInDB IsNot Nothing AndAlso group IsNot Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            End If
                        End If
                    Else 'vno in db, update it
                        ' Applies the same three-character minimum on group names as the other
                        ' importers. It is always met here, because both branches set the group to
                        ' 无分组.
                        If v.groupName.Length >= 3 Then 'add group
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            Dim vg As ClassGrouping = vgm.GetGroupingByVehicleSNCenterSN(vInDB.vehiclesn, centersn, sqlCon)
                            If vg Is Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            Else
                                If vg.GroupID <> group.groupID Then
                                    vgm.DeleteGroupingByVsnGidCsn(vInDB.vehiclesn, centersn, vg.GroupID, sqlCon)
                                    vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                                End If
                            End If
                        End If
                        ' The parsed object, including its fixed defaults, overwrites the stored
                        ' row matched by the parsed object's vehiclesn. A database error here ends
                        ' the loop and its message becomes the return value.
                        Update(sqlCon, v)
                    End If
                Next
            End If
            errStr = errMsg.ToString
            If errStr.Length > 0 Then
                errStr = "存在错误：" & errStr
            End If
            Return errStr
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection for the typed export and returns the saved path, or "" after
    ''' logging a failure.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer, vehicleType As EnumGBVehicleType) As String
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, vehicleType)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcel")

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes a sheet for one vehicle type, using the column layout the typed importer reads. All
    ''' vehicles of the center are fetched, with every review status and expired ones included, and
    ''' filtered here by comparing CInt(VehicleType) with vehicleType. For a type other than the two
    ''' handled cases, no header or row is written.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer, vehicleType As EnumGBVehicleType) As String
        Try
            Dim nowDate As DateTime = Now
            Dim wb As XLWorkbook = New XLWorkbook
            Dim tmpSheet = wb.Worksheets.Add(pageHeader)
            tmpSheet.Name = pageHeader
            Dim columnIndex = 0
            Dim rowIndex = 1
            Select Case vehicleType
                Case EnumGBVehicleType.摩托车
                    columnIndex = 1
                    ' Twelve headers in the order owner, phone, ID number, terminal, plate, Yzbm,
                    ' model, colour, frame number, engine number, Email and memo. They match the
                    ' motorcycle import column by column.
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "用户名称", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "联系电话", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "身份证号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "标签号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "牌照", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "车辆厂商", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "车辆型号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "车辆颜色", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "车架号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "电机号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "保险合同单号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "备注", 10, True, "")
                    columnIndex += 1

                    Dim i = 1
                    ' Sets a width of 20 on each of the twelve columns; keep this count equal to
                    ' the header count.
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    rowIndex += 1

                    ' The query is not filtered by type. The type test below runs in memory, so
                    ' every vehicle of the center is read even when few match.
                    Dim vList As List(Of ClassVehicleInfo) = GetVehicleListByCentersn(centersn, sqlCon, True, EnumReviewStatus.所有状态, True)
                    If vList IsNot Nothing Then
                        For Each v In vList
                            ' rowIndex only advances for matching vehicles, so the sheet has no
                            ' gaps between rows.
                            If CInt(v.VehicleType) = vehicleType Then
                                columnIndex = 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.Owner
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.OwnerMobileTelephone
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.OwnerId
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.TerminalID
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.VehicleNO
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.Yzbm
                                columnIndex += 1
                                ' CarModel holds an enum value in text or numeric form. CInt
                                ' converts it and GetName writes the member name. If the
                                ' conversion throws, the empty Catch leaves the cell blank and the
                                ' row continues.
                                Try
                                    Dim CarModel = CInt(v.CarModel)
                                    tmpSheet.Cell(rowIndex, columnIndex).Value = [Enum].GetName(GetType(EnumGBVehicleType), CarModel)
                                Catch ex2 As Exception

                                End Try
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.CarColor
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.CheJiaoHao
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.FaDongJiHao
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.Email
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.MemoInfo
                                columnIndex += 1
                                rowIndex += 1
                            End If

                        Next
                    End If
                Case EnumGBVehicleType.卡口路口
                    columnIndex = 1
                    ' Six headers for base stations. The 经度 and 纬度 columns are filled from
                    ' SecondUserName and FirstUserPhone, the fields where the importer stores
                    ' them.
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "基站设备ID", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "基站名称", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "经度", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "纬度", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "SIM卡号", 10, True, "")
                    columnIndex += 1
                    NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "备注", 10, True, "")
                    columnIndex += 1
                    Dim i = 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    tmpSheet.Columns(i, i).Width = 20
                    i += 1
                    rowIndex += 1

                    ' Same in-memory filter as the motorcycle branch. Vehicles of other types from
                    ' the same center are skipped without using a row.
                    Dim vList As List(Of ClassVehicleInfo) = GetVehicleListByCentersn(centersn, sqlCon, True, EnumReviewStatus.所有状态, True)
                    If vList IsNot Nothing Then
                        For Each v In vList
                            If CInt(v.VehicleType) = vehicleType Then
                                columnIndex = 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.TerminalID
                                columnIndex += 1
                                ' The name column holds VehicleNO and is written without the
                                ' apostrophe prefix used for the identifier columns.
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.VehicleNO
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.SecondUserName
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.FirstUserPhone
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.SimNo
                                columnIndex += 1
                                tmpSheet.Cell(rowIndex, columnIndex).Value = v.MemoInfo
                                columnIndex += 1
                                rowIndex += 1
                            End If

                        Next
                    End If
            End Select
            ' Borders and header colour are applied after either branch. The saved path is
            ' returned, or "" after logging when styling or saving throws.
            tmpSheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            tmpSheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(tmpSheet, 1, 1, 1, 2, XLColor.Periwinkle)
            Dim savePathName As String = dirSaveTo & "\" & fileName
            wb.SaveAs(savePathName)
            Return savePathName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Generic importer with nineteen columns per row: vehicle number, SIM, colour, owner, phone,
    ''' type, two oil values, password, terminal ID, group, frame number, engine number, company,
    ''' three more oil values, memo and model. These are the positions the generic ExportToExcel
    ''' writes in its first nineteen columns. The registration and expiry columns of the sheet are
    ''' not read; registration is set to now and expiry to three years later.
    ''' </summary>
    Public Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim errMsg = New StringBuilder()
            Dim workbook = New XLWorkbook(sr)
            Dim vList As New List(Of ClassVehicleInfo)
            For Each sheet As IXLWorksheet In workbook.Worksheets
                Dim colCount = sheet.ColumnCount()
                Dim rowIndex = 1
                For Each row As IXLRow In sheet.Rows()
                    Dim columnIndex = 1
                    If rowIndex > 1 Then
                        Try

                            Dim v As New ClassVehicleInfo
                            With v
                                '1
                                .VehicleNO = Trim(row.Cell(columnIndex).Value)
                                If .VehicleNO.Length = 0 Then
                                    Continue For
                                End If
                                columnIndex += 1
                                '2
                                .SimNo = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '3.颜色
                                If Trim(row.Cell(columnIndex).Value).Length > 0 Then
                                    .CarColor = Trim(row.Cell(columnIndex).Value)
                                Else
                                    .CarColor = [Enum].GetName(GetType(EnumPlateColor), EnumPlateColor.黄色)
                                End If
                                columnIndex += 1
                                '4.所有人
                                .Owner = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '5.联系方式
                                .OwnerMobileTelephone = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '6
                                Dim tmpStr = ""
                                ' Same Enum.Parse handling as the other importer, but the fallback
                                ' type here is 中型货车.
                                If Trim(row.Cell(columnIndex).Value).Length > 0 Then
                                    Try
                                        .VehicleType = CInt([Enum].Parse(GetType(EnumGBVehicleType), (Trim(Trim(row.Cell(columnIndex).Value)))))
                                    Catch ex As Exception
                                        .VehicleType = EnumGBVehicleType.中型货车
                                    End Try
                                Else
                                    .VehicleType = EnumGBVehicleType.中型货车
                                End If
                                columnIndex += 1
                                '7
                                tmpStr = Trim(row.Cell(columnIndex).Value)
                                .fullCostOil = 0
                                If tmpStr.Length > 0 Then
                                    If IsNumeric(tmpStr) Then
                                        .fullCostOil = CType(tmpStr, Decimal)
                                    End If
                                End If
                                columnIndex += 1
                                '8
                                .emptyCostOil = 0
                                tmpStr = Trim(row.Cell(columnIndex).Value)
                                If tmpStr.Length > 0 Then
                                    If IsNumeric(tmpStr) Then
                                        .emptyCostOil = CType(tmpStr, Decimal)
                                    End If
                                End If
                                columnIndex += 1
                                '9
                                .QueryPwd = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '10
                                .TerminalID = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '11
                                .groupName = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                .VehicleEnableState = True
                                .RegisterTime = Now
                                .endSerVerTime = DateAdd(DateInterval.Year, 3, Now)
                                '13
                                .CheJiaoHao = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '14
                                .FaDongJiHao = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '15.公司
                                .GongSi = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '16
                                tmpStr = Trim(row.Cell(columnIndex).Value)

                                ' Unlike columns 7 and 8, a non-numeric or blank value here does
                                ' not keep the earlier value; it sets 1.
                                If IsNumeric(tmpStr) Then
                                    .fullCostOil = CType(tmpStr, Decimal)
                                Else
                                    .fullCostOil = 1
                                End If
                                columnIndex += 1
                                '17
                                tmpStr = Trim(row.Cell(columnIndex).Value)
                                If IsNumeric(tmpStr) Then
                                    .emptyCostOil = CType(tmpStr, Decimal)
                                Else
                                    .emptyCostOil = 1
                                End If
                                columnIndex += 1
                                '18
                                tmpStr = Trim(row.Cell(columnIndex).Value)
                                ' halfCostOil is read only from column 17 and defaults to 1 when
                                ' that cell is not numeric.
                                If IsNumeric(tmpStr) Then
                                    .halfCostOil = CType(tmpStr, Decimal)
                                Else
                                    .halfCostOil = 1
                                End If
                                columnIndex += 1
                                '19.备注
                                .MemoInfo = Trim(row.Cell(columnIndex).Value)
                                columnIndex += 1
                                '20
                                tmpStr = Trim(row.Cell(columnIndex).Value)
                                ' The model column holds an enum member name as the export writes
                                ' it. IsDefined on a string compares exact, case-sensitive member
                                ' names, so any other text leaves the 卡车 default.
                                .CarModel = EnumGBVehicleType.卡车
                                If System.Enum.IsDefined(GetType(EnumGBVehicleType), tmpStr) Then
                                    .CarModel = System.Enum.Parse(GetType(EnumGBVehicleType), tmpStr)
                                End If


                            End With
                            vList.Add(v)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ImportFromExcel")
                            errMsg.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)

                        End Try

                    End If
                    rowIndex += 1
                Next
            Next
            Dim errStr As String
            ' Same insert-or-update and grouping sequence as the other importers, keyed by the
            ' terminal ID from column 10.
            If vList IsNot Nothing AndAlso vList.Count > 0 Then
                Dim vgm As New ClassGroupingManager
                Dim gm As New ClassGroupManager
                For Each v In vList
                    ' Forced database lookup by terminal ID. A found vehicle is synced into the
                    ' cache before its group is checked.
                    Dim vInDB As ClassVehicleInfo = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                    If vInDB Is Nothing Then 'tid not in db, add it

                        Dim rInsert = Insert(sqlCon, v)
                        If v.groupName.Length > 0 Then
                            vInDB = GetVehicleInfoByTid(v.TerminalID, sqlCon, True, False, -1)
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            If vInDB IsNot Nothing AndAlso group IsNot Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            End If
                        End If
                    Else 'vno in db, update it
                        ' Existing vehicles only change group when the sheet's group name has at
                        ' least three characters.
                        If v.groupName.Length >= 3 Then 'add group
                            Dim group As ClassGroup = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)
                            If group Is Nothing Then
                                group = New ClassGroup
                                group.belongto = -1
                                group.GroupName = v.groupName
                                group.Centersn = centersn
                                group.CreateDate = Now
                                group.GroupAddress = ""
                                group.GroupManager = centersn
                                group.GroupPhone = ""
                                gm.InsertGroupInfo(group, sqlCon)
                                group = gm.GetGroupInfoByCentersnGroupName(centersn, v.groupName, sqlCon)

                            End If
                            Dim vg As ClassGrouping = vgm.GetGroupingByVehicleSNCenterSN(vInDB.vehiclesn, centersn, sqlCon)
                            If vg Is Nothing Then
                                vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                            Else
                                If vg.GroupID <> group.groupID Then
                                    vgm.DeleteGroupingByVsnGidCsn(vInDB.vehiclesn, centersn, vg.GroupID, sqlCon)
                                    vgm.InsertGrouping(vInDB.vehiclesn, centersn, group.groupID, sqlCon)
                                End If
                            End If
                        End If
                        ' Writes all parsed columns over the stored row matched by the parsed
                        ' object's vehiclesn. Exceptions from here surface as the method's return
                        ' value.
                        Update(sqlCon, v)
                    End If
                Next
            End If
            errStr = errMsg.ToString
            If errStr.Length > 0 Then
                errStr = "存在错误：" & errStr
            End If
            Return errStr
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection for the generic export and returns the saved path, or "" after
    ''' logging a failure.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn)

            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcel")

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes the generic layout: twenty-one headers in row 1 and one row per vehicle of the center
    ''' below. The first nineteen columns are the ones the generic importer reads. The oil columns
    ''' appear twice, matching the two places the importer reads them, and registration and expiry
    ''' times close the row.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer) As String
        Try
            Dim nowDate As DateTime = Now
            Dim wb As XLWorkbook = New XLWorkbook
            Dim tmpSheet = wb.Worksheets.Add(pageHeader)
            tmpSheet.Name = pageHeader
            Dim columnIndex = 0
            Dim rowIndex = 1
            columnIndex = 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备名称", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "SIM卡号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备颜色", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "负责人", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "负责人联系方式", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备类型", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "油箱大小", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "理论耗油", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "查询密码", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "终端号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "分组名称", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "车架号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "发动机号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "公司", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "油箱大小", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "理论耗油", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "吨(座)位", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "备注", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "设备型号", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "注册时间", 10, True, "")
            columnIndex += 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(tmpSheet, rowIndex, columnIndex, rowIndex, columnIndex, "到期时间", 10, True, "")
            columnIndex += 1

            ' Twenty-one width assignments, one per header; keep the two counts equal.
            Dim i = 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            tmpSheet.Columns(i, i).Width = 20
            i += 1
            rowIndex += 1

            ' Same source list as the other exports: grouped vehicles of the center, every review
            ' status, expired ones included.
            Dim vList As List(Of ClassVehicleInfo) = GetVehicleListByCentersn(centersn, sqlCon, True, EnumReviewStatus.所有状态, True)
            If vList IsNot Nothing Then
                For Each v In vList
                    columnIndex = 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.VehicleNO
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.SimNo
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.CarColor
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.Owner
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.OwnerMobileTelephone
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = [Enum].GetName(GetType(EnumGBVehicleType), v.VehicleType)
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.fullCostOil
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.emptyCostOil
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.QueryPwd
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.TerminalID
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.groupName
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.CheJiaoHao
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = "'" & v.FaDongJiHao
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.GongSi
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.fullCostOil
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.emptyCostOil
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.halfCostOil
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.MemoInfo
                    columnIndex += 1
                    ' The raw CarModel value is written first, so the cell keeps it when CInt
                    ' throws. On success it is overwritten with the enum member name.
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.CarModel
                    Try
                        Dim CarModel = CInt(v.CarModel)

                        tmpSheet.Cell(rowIndex, columnIndex).Value = [Enum].GetName(GetType(EnumGBVehicleType), CarModel)
                    Catch ex2 As Exception

                    End Try
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.RegisterTime
                    columnIndex += 1
                    tmpSheet.Cell(rowIndex, columnIndex).Value = v.endSerVerTime
                    columnIndex += 1
                    rowIndex += 1
                Next
            End If
            tmpSheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            tmpSheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(tmpSheet, 1, 1, 1, 2, XLColor.Periwinkle)
            Dim savePathName As String = dirSaveTo & "\" & fileName
            wb.SaveAs(savePathName)
            Return savePathName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfoManager_ ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Returns what ClassHashtableHelper.GetList yields for the primary index. Only vehicles
    ''' already in the cache are included.
    ''' </summary>
    Public Function GetVehicleInfoList() As List(Of classVehicleInfo)
        Return vehicleInfoList.GetList()
    End Function

    ''' <summary>
    ''' Builds a search over Vehicle from optional filters and returns the matching rows with
    ''' jgNameList filled. Every filter that is empty, -1, an empty date range or 所有状态 is left out,
    ''' and the rest are joined with "and". Returns Nothing after logging when the query fails.
    ''' </summary>
    Public Function GetListBy(sqlConn As IDbConnection, centersn As Integer, terminalId As String, vehicleNo As String, vehicleType As Integer, simNo As String, vendor As String,
                              regStartDate As DateTime, regEndDate As DateTime, endStartDate As DateTime, endEndDate As DateTime, reviewStatus As EnumReviewStatus, reviewBeginDate As DateTime, reviewEndDate As DateTime,
                              Owner As String, CheJiaHao As String, FaDongJiHao As String) As List(Of ClassVehicleInfo)
        Try
            Dim tmpTxt As String = "select  distinct  vehicle.* from vehicle"
            ' centersn -1 searches every vehicle. Any other value joins grouping and group tables,
            ' adds GroupID and GroupName, and keeps only groupings of that center. DISTINCT covers
            ' the whole row including GroupID, so a vehicle in two groups of the center comes back
            ' twice.
            If centersn <> -1 Then
                tmpTxt = String.Format("SELECT  distinct   Vehicle.*, _Grouping.GroupID, GroupInfo.GroupName
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID 
			where	_Grouping.CenterSN={0} ", centersn)
            End If
            Dim sqlStrList As New List(Of String)
            Dim paraList As New List(Of Object)
            terminalId = Trim(terminalId)
            ' Owner, frame and engine numbers pass through ModuleSql.FormatQueryPara and are
            ' placed inside the LIKE text. Terminal ID, plate, SIM and vendor go in as command
            ' parameters instead.
            Owner = ModuleSql.FormatQueryPara(Owner)
            CheJiaHao = ModuleSql.FormatQueryPara(CheJiaHao)
            FaDongJiHao = ModuleSql.FormatQueryPara(FaDongJiHao)
            If Owner.Length > 0 Then
                sqlStrList.Add(String.Format(" vehicle.Owner like '%{0}%' ", Owner))
            End If
            If CheJiaHao.Length > 0 Then
                sqlStrList.Add(String.Format(" vehicle.CheJiaHao like '%{0}%' ", CheJiaHao))
            End If
            If FaDongJiHao.Length > 0 Then
                sqlStrList.Add(String.Format(" vehicle.FaDongJiHao like '%{0}%' ", FaDongJiHao))
            End If
            If terminalId.Length > 0 Then
                ' Each placeholder number is taken from paraList.Count before the value is added,
                ' so placeholders always line up with the array passed to GetListWithParameters.
                ' For example, giving only a plate and a vendor produces @p0 for the plate and @p1
                ' for the vendor.
                sqlStrList.Add(String.Format(" vehicle.terminalId like '%' + @p{0} + '%' ", paraList.Count))
                paraList.Add(terminalId)
            End If
            vehicleNo = Trim(vehicleNo)
            If vehicleNo.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.vehicleNo like '%' + @p{0} + '%'", paraList.Count))
                paraList.Add(vehicleNo)
            End If
            ' A vehicleType of -1 turns the type filter off. Any other value is compared as a
            ' quoted literal.
            If vehicleType <> -1 Then
                sqlStrList.Add(String.Format("vehicle.vehicleType='{0}'", vehicleType))
            End If
            simNo = Trim(simNo)
            If simNo.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.SimNO like '%' + @p{0} + '%'", paraList.Count))
                paraList.Add(simNo)
            End If
            vendor = Trim(vendor)
            If vendor.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.vendor like '%' + @p{0} + '%'", paraList.Count))
                paraList.Add(vendor)
            End If

            ' A date range applies only when its end is strictly later than its start, so passing
            ' two equal values, such as two DateTime.MinValue, turns that filter off. Both bounds
            ' are inclusive and are formatted with the current culture by String.Format.
            If regEndDate > regStartDate Then
                sqlStrList.Add(String.Format("vehicle.RegisterTime>='{0}' and vehicle.RegisterTime<='{1}'", regStartDate, regEndDate))
            End If

            If endEndDate > endStartDate Then
                sqlStrList.Add(String.Format("vehicle.EndServerTime>='{0}' and vehicle.EndServerTime<='{1}'", endStartDate, endEndDate))
            End If
            If reviewEndDate > reviewBeginDate Then
                sqlStrList.Add(String.Format("vehicle.reviewDate>='{0}' and vehicle.reviewDate<='{1}'", reviewBeginDate, reviewEndDate))
            End If

            ' 所有状态 means no review filter. Any other status is compared by its integer value.
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim rvs = CInt(reviewStatus)
                sqlStrList.Add(String.Format("vehicle.reviewStatus={0}", rvs))

            End If

            Dim str As String = ""
            If sqlStrList.Count > 0 Then
                str = String.Join(" and ", sqlStrList)
            End If

            If str.Length > 0 Then
                ' The check for "where" is case-sensitive. It finds the lowercase where of the
                ' center query, while the plain query has none and gets its own where added.
                If tmpTxt.Contains("where") Then
                    tmpTxt = String.Format("{0} and {1}", tmpTxt, str)
                Else
                    tmpTxt = String.Format("{0} where {1}", tmpTxt, str)
                End If
            End If
            Return GetListWithParameters(sqlConn, tmpTxt, "classVehicleInfoManager_ getlistBy", paraList.ToArray())
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleinfoManager_ getlistBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the primary index object itself, so callers share and can change the live cache.
    ''' </summary>
    Public Function GetVehicleInfoHash() As ClassHashtableHelper(Of classVehicleInfo)
        Return vehicleInfoList
    End Function

    ''' <summary>
    ''' Count of the primary index, which is also the figure InitVehicleList writes to the log.
    ''' </summary>
    Public Function GetVehicleInfoCount() As Integer
        Return vehicleInfoList.GetCount()
    End Function

    ''' <summary>
    ''' Removes entries using the keys of the object passed in. If its TerminalID or VehicleNO
    ''' differ from the ones the cached copy was indexed under, those index entries stay in place.
    ''' Remove(vsn) reads the keys from the cached object instead.
    ''' </summary>
    Public Sub Remove(v As ClassVehicleInfo)
        If vehicleInfoList.GetValue(v.vehiclesn) IsNot Nothing Then
            vehicleInfoList.Remove(v.vehiclesn)

        End If
        If vehicleInfoListByTid.GetValue(v.TerminalID) IsNot Nothing Then
            vehicleInfoListByTid.Remove(v.TerminalID)

        End If
        If vehicleInfoListByVno.GetValue(v.VehicleNO) IsNot Nothing Then
            vehicleInfoListByVno.Remove(v.VehicleNO)

        End If
    End Sub

    ''' <summary>
    ''' Looks the vehicle up in the primary index first and uses that cached object's terminal ID
    ''' and plate as keys, so all three entries created by SyncVehicleInfoList are removed. A vsn
    ''' not in the cache does nothing.
    ''' </summary>
    Public Sub Remove(vsn As Integer)
        Dim v = vehicleInfoList.GetValue(vsn)
        If v IsNot Nothing Then
            If vehicleInfoListByTid.GetValue(v.TerminalID) IsNot Nothing Then
                vehicleInfoListByTid.Remove(v.TerminalID)

            End If
            If vehicleInfoListByVno.GetValue(v.VehicleNO) IsNot Nothing Then
                vehicleInfoListByVno.Remove(v.VehicleNO)

            End If
            vehicleInfoList.Remove(vsn)

        End If
    End Sub

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging when the connection or query fails.
    ''' </summary>
    Public Function GetRegisterVehicleInAccountByContactUser(dbStr As String, companyId As String, vno As String) As List(Of ClassVehicleInfo)
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetRegisterVehicleInAccountByContactUser(sqlCon, companyId, vno)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRegisterVehicleInAccountByContactUser")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles grouped under any center whose UserInfo.ContactUser equals companyID and
    ''' whose plate contains the trimmed vno. An empty vno gives LIKE '%%', which matches every
    ''' non-null plate.
    ''' </summary>
    Public Function GetRegisterVehicleInAccountByContactUser(sqlCon As IDbConnection, companyID As String, vno As String) As List(Of ClassVehicleInfo)

        Dim tmpTxt As String = "SELECT  distinct   Vehicle.*  " & _
            "FROM         Vehicle INNER JOIN " & _
            " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
            " UserInfo ON _Grouping.CenterSN = UserInfo.Centersn " & _
            " where UserInfo.ContactUser=@p0 " & _
            " and vehicle.VehicleNO like '%' + @p1 + '%'"

        Return GetListWithParameters(sqlCon, tmpTxt, "classVehicleInfoManager_ GetUnRegisterVehicleInAccountForTaxiCall", companyID, Trim(vno))
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetUnRegisterVehicleInAccountForTaxiCall(dbStr As String, centersn As Integer, companyId As String, startTime As DateTime, endTime As DateTime) As List(Of ClassVehicleInfo)
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUnRegisterVehicleInAccountForTaxiCall(sqlCon, centersn, companyId, startTime, endTime)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUnRegisterVehicleInAccountForTaxiCall")

        End Try
        Return Nothing
    End Function

    Public Function GetUnRegisterVehicleInAccountForTaxiCall(sqlCon As IDbConnection, centersn As Integer, companyId As String, startTime As DateTime, endTime As DateTime) As List(Of ClassVehicleInfo)
        Dim tmpTxt As String = "SELECT     vehicle.*  " &
            "FROM         (SELECT DISTINCT TaxiDriverAckInfo.ackTid AS tid " &
                       "FROM          TaxiVoiceCallMsg INNER JOIN  " &
                                              " TaxiDriverAckInfo ON TaxiVoiceCallMsg.callPhone = TaxiDriverAckInfo.callPhoneNum AND TaxiVoiceCallMsg.callID = TaxiDriverAckInfo.callId AND  " &
                                               " TaxiVoiceCallMsg.companyID = TaxiDriverAckInfo.companyID " &
                       "WHERE      (TaxiVoiceCallMsg.companyID = @p0) AND (TaxiVoiceCallMsg.callDate >= '" & CStr(startTime) & "') AND  " &
                                               " (TaxiVoiceCallMsg.callDate <= '" & CStr(endTime) & "') AND (TaxiVoiceCallMsg.callSrc = 1) AND (TaxiVoiceCallMsg.isAcked = 1)) AS p INNER JOIN " &
                      " Vehicle ON right(p.tid,12) = Vehicle.TerminalID " &
" WHERE     (p.tid NOT IN " &
                          " (SELECT DISTINCT TaxiDriverAckInfo_1.ackTid AS tid  " &
                                                     " FROM          _Grouping INNER JOIN " &
                                                                            " Vehicle AS Vehicle_1 ON _Grouping.VehicleSN = Vehicle_1.VehicleSN INNER JOIN " &
                                                                            " TaxiDriverAckInfo AS TaxiDriverAckInfo_1 ON Vehicle_1.TerminalID = SUBSTRING(TaxiDriverAckInfo_1.ackTid,  " &
                                                                            " LEN(TaxiDriverAckInfo_1.ackTid) - 11, 12) " &
                                                     " WHERE      (TaxiDriverAckInfo_1.createDate >= '" & CStr(startTime) & "') AND (TaxiDriverAckInfo_1.createDate <= '" & CStr(endTime) & "') AND  " &
                                                                            " (_Grouping.CenterSN IN (" & centersn & "))))"

        Return GetListWithParameters(sqlCon, tmpTxt, "classVehicleInfoManager_ GetUnRegisterVehicleInAccountForTaxiCall", companyId)
    End Function

    ''' <summary>
    ''' 获取未注册的车辆信息(需管理端车辆绑定)
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns>未注册Vehicle Info的list列表</returns>
    Public Function GetAllUnRegisterVehicles(dbStr As String) As List(Of ClassVehicleInfo)
        ' Opens its own connection; returns Nothing after logging on failure.
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllUnRegisterVehicles(sqlCon)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllUnRegisterVehicles")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles that have no _grouping row in any center, meaning vehicles not bound to any
    ''' account.
    ''' </summary>
    Public Function GetAllUnRegisterVehicles(sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Dim tmpTxt As String = "select * from vehicle where vehiclesn not in " & _
            " (select vehiclesn from _grouping) "

        Return GetListFromReader(sqlCon, tmpTxt, "classVehicleInfoManager_ GetAllUnRegisterVehicles")
    End Function

    Public Function InsertNewVehicleGB(myTerminalid As String, vno As String, simNo As String, carColor As UInt16, manuId As String,
                                 syID As Integer, xyID As Integer, terminalModel As String, dbStr As String) As Boolean
        Try

            If Trim(myTerminalid).Length = 0 Then
                Return False
            End If
            ' vehicleInfo is a new ClassVehicleInfo used only to supply its default Owner as @p4.
            ' It is disposed by the Using block.
            Using vehicleInfo As New ClassVehicleInfo

                Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                    sqlCon.Open()
                    ' Most columns get the placeholder value 1. RegisterTime and EndServerTime are
                    ' written as invariant yyyy-MM-dd HH:mm:ss text for now and for one year
                    ' later, and QueryPWD is 111111.
                    Dim s As String = "INSERT INTO Vehicle  " & _
                                " (TerminalId, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, GongSi, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState,vendor) VALUES " & _
                                " (@p0,@p1,@p2,@p3,1,1,@p4,1,1,'" & 1 & "',1,1,'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & DateAdd(DateInterval.Year, 1, Now).ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "',1,111111,1,1,1,1,@p5)"
                    Dim rint = ExecuteNonQueryWithParameters(sqlCon, s, myTerminalid, terminalModel, simNo, vno, vehicleInfo.Owner, manuId)
                    s = Nothing
                    If rint > 0 Then
                        Return True
                    End If
                End Using
            End Using
            Return False
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Failures are only logged, so the caller cannot tell
    ''' whether a row was added.
    ''' </summary>
    Public Sub InsertNewVehicle(myTerminalid As String, vno As String, simNo As String, dbStr As String)
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                InsertNewVehicle(myTerminalid, vno, simNo, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")
        End Try
    End Sub

    Public Sub InsertNewVehicle(myTerminalid As String, vno As String, simNo As String, sqlCon As IDbConnection)
        Try
            If Trim(myTerminalid).Length = 0 Then
                Return
            End If

            Dim s As String = "INSERT INTO Vehicle  " & _
                        " (TerminalId, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, GongSi, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState) VALUES " & _
                        " (@p0,1,@p1,@p2,1,1,1,1,1,1,1,1,'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & DateAdd(DateInterval.Year, 1, Now).ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "',1,111111,1,1,1,1)"
            ExecuteNonQueryWithParameters(sqlCon, s, myTerminalid, simNo, vno)
            s = Nothing


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection; returns -1 after logging on failure.
    ''' </summary>
    Public Function UpdateVehicleInfoTag(vehicleNo As String, dbStr As String, tag As String) As Integer
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateVehicleInfoTag(vehicleNo, sqlCon, tag)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfoTag")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets tag on every vehicle whose VehicleNo equals vehicleNo exactly. The plate is not
    ''' trimmed, while the tag is. Returns the number of affected rows, or -1 after logging.
    ''' </summary>
    Public Function UpdateVehicleInfoTag(vehicleNo As String, sqlCon As IDbConnection, tag As String) As Integer
        Try


            Dim cmdTxt As String = String.Empty
            cmdTxt = "UPDATE  Vehicle
SET     tag=@p0 where VehicleNo=@p1"
            Return ExecuteNonQueryWithParameters(sqlCon, cmdTxt, Trim(tag), vehicleNo)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfoTag")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Opens its own connection and runs the full-row Update. Returns its row count, or -1 after
    ''' logging.
    ''' </summary>
    Public Function UpdateVehicleInfo(vi As ClassVehicleInfo, dbStr As String) As Integer
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, vi)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Cache-first lookup by vehiclesn. With forceUpdateFromDB False, a cached entry is returned
    ''' without a query. Otherwise, or on a miss, the row is read (restricted to groupings under csn
    ''' when isContainsGroup is set) and written back into all three indexes. When the database has
    ''' no row, Nothing is returned and any cached entry is left unchanged.
    ''' </summary>
    Public Function GetVehicleInfoByVsn(vsn As Integer, dbStr As String, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try

            Dim isContainsKey As Boolean = vehicleInfoList.isContainsKey(CStr(vsn))
            If Not forceUpdateFromDB Then
                If isContainsKey Then
                    Return vehicleInfoList.GetValue(vsn)
                End If
            End If
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim vi As ClassVehicleInfo = GetVehicleInfoFromDB(sqlCon, vsn, isContainsGroup, csn, "GetVehicleInfoByVsn")
                If vi IsNot Nothing Then
                    SyncVehicleInfoList(vi)
                    Return vi
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same cache-first lookup by vehiclesn on a connection the caller already opened. A found row
    ''' refreshes all three indexes.
    ''' </summary>
    Public Function GetVehicleInfoByVsn(vsn As Integer, sqlCon As IDbConnection, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try

            Dim isContainsKey As Boolean = vehicleInfoList.isContainsKey(CStr(vsn))
            If Not forceUpdateFromDB Then
                If isContainsKey Then
                    Return vehicleInfoList.GetValue(vsn)
                End If
            End If
            Dim vi As ClassVehicleInfo = GetVehicleInfoFromDB(sqlCon, vsn, isContainsGroup, csn, "GetVehicleInfoByVsn1")
            If vi IsNot Nothing Then
                SyncVehicleInfoList(vi)
                Return vi
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Cache-first lookup by plate through the VehicleNO index. A database hit is synced into all
    ''' three indexes. A miss in both places returns Nothing.
    ''' </summary>
    Public Function GetVehicleInfoByVno(vno As String, dbStr As String, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim viFromDB As ClassVehicleInfo = GetVehicleInfoFromDBByVno(sqlCon, vno, isContainsGroup, csn)
                If viFromDB IsNot Nothing Then
                    SyncVehicleInfoList(viFromDB)
                    Return viFromDB
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoBySIM(sim As String, dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoBySIM(sim, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoBySIM")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring match on SIM number, so a short fragment can return many vehicles. Only the
    ''' argument is trimmed, not the stored values.
    ''' </summary>
    Public Function GetVehicleInfoBySIM(sim As String, sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "select * from vehicle where simno like '%' + @p0 + '%'"
        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoBySIM", Trim(sim))
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoListByRegDate(dbStr As String, startDate As DateTime, endDate As DateTime) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoListByRegDate(sqlCon, startDate, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoListByRegDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Registration time between the two bounds, both inclusive. The dates are embedded as
    ''' current-culture text by String.Format.
    ''' </summary>
    Public Function GetVehicleInfoListByRegDate(sqlCon As IDbConnection, startDate As DateTime, endDate As DateTime) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = String.Format("select * from vehicle where RegisterTime>='{0}' and  RegisterTime<='{1}'", startDate, endDate)
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoListByBindingDate")
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoListByBindingDate(dbStr As String, startDate As DateTime, endDate As DateTime) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoListByBindingDate(sqlCon, startDate, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoListByBindingDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles whose grouping row was created in the range, with both ends inclusive.
    ''' There is no DISTINCT, so a vehicle bound several times in the range appears once per
    ''' binding.
    ''' </summary>
    Public Function GetVehicleInfoListByBindingDate(sqlCon As IDbConnection, startDate As DateTime, endDate As DateTime) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = String.Format("SELECT   Vehicle.* FROM      Vehicle INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
 where _Grouping.createDate>='{0}' and  _Grouping.createDate<='{1}' ", startDate, endDate)
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoListByBindingDate")
    End Function

    ''' <summary>
    ''' Cache-first plate lookup on an open connection. A database hit replaces the cached entries
    ''' through SyncVehicleInfoList.
    ''' </summary>
    Public Function GetVehicleInfoByVno(vno As String, sqlCon As IDbConnection, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            Dim viFromDB As ClassVehicleInfo = GetVehicleInfoFromDBByVno(sqlCon, vno, isContainsGroup, csn)
            If viFromDB IsNot Nothing Then
                SyncVehicleInfoList(viFromDB)
                Return viFromDB
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoByVno")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Cache-first lookup by terminal ID through the TerminalID index. It opens a connection only
    ''' when the cache misses or a forced refresh is requested, and a hit from the database is
    ''' synced into all three indexes.
    ''' </summary>
    Public Function GetVehicleInfoByTid(tid As String, dbStr As String, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(tid)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim viFromDB As ClassVehicleInfo = GetVehicleInfoFromDB(sqlCon, tid, isContainsGroup, csn, String.Format("GetVehicleInfoByTid,src:{0},tid:{1}", "", tid))
                If viFromDB IsNot Nothing Then
                    SyncVehicleInfoList(viFromDB)
                    Return viFromDB
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoByTid122")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the object under its vehiclesn, TerminalID and VehicleNO keys. Whether an existing
    ''' key is replaced or kept depends on ClassHashtableHelper.Add. Nothing is ignored.
    ''' </summary>
    Private Sub SyncVehicleInfoList(vi As ClassVehicleInfo)
        If vi IsNot Nothing Then
            vehicleInfoList.Add(vi.vehiclesn, vi, 0)
            vehicleInfoListByTid.Add(vi.TerminalID, vi, 0)
            vehicleInfoListByVno.Add(vi.VehicleNO, vi, 0)

        End If
    End Sub

    ''' <summary>
    ''' Terminal-ID lookup on an open connection. The importers call it with forceUpdateFromDB True,
    ''' so the database always decides and the cache is refreshed with what it finds.
    ''' </summary>
    Public Function GetVehicleInfoByTid(tid As String, sqlCon As IDbConnection, forceUpdateFromDB As Boolean, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try

            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(tid)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If


            Dim viFromDB As ClassVehicleInfo = GetVehicleInfoFromDB(sqlCon, tid, isContainsGroup, csn, "classVehicleInfoManager_ GetVehicleInfoByTid11")
            If viFromDB IsNot Nothing Then
                SyncVehicleInfoList(viFromDB)
                Return viFromDB
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoByTid111")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A Nothing plate returns Nothing without consulting the index. Any exception from the index
    ''' is logged and also yields Nothing.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoListVno(vno As String) As ClassVehicleInfo
        Try
            If vno Is Nothing Then
                Return Nothing
            End If
            Return vehicleInfoListByVno.GetValue(vno)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoIndexFromInfoListVno")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A Nothing terminal ID returns Nothing without consulting the index. Exceptions are logged
    ''' and yield Nothing.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoList(tid As String) As ClassVehicleInfo
        Try
            If tid Is Nothing Then
                Return Nothing
            End If
            Return vehicleInfoListByTid.GetValue(tid)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoIndexFromInfoList")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection; returns -1 after logging on failure.
    ''' </summary>
    Public Function DeleteVehicleInfoTmp(dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteVehicleInfoTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ DeleteVehicleInfoTmp")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Empties vehicleTmp completely with TRUNCATE. Returns what ModuleSql.SqlExecuteNonQuery
    ''' reports, or -1 after logging.
    ''' </summary>
    Public Function DeleteVehicleInfoTmp(sqlCon As IDbConnection) As Integer
        Try
            Dim cmdTxt As String = "truncate table vehicleTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ DeleteVehicleInfoTmp")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoTmpListFromDB(dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoTmpListFromDB(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoTmpListFromDB")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Reads every row of VehicleTmp and maps it as ClassVehicleInfo, with jgNameList filled by
    ''' GetListFromReader.
    ''' </summary>
    Public Function GetVehicleInfoTmpListFromDB(sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "SELECT * FROM   VehicleTmp"
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoTmpListFromDB")

    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByTidLike(dbStr As String, tid As String, isContainsGroup As Boolean, csn As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoFromDBByTidLike(sqlCon, tid, isContainsGroup, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoFromDBByTidLike")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring match on terminal ID. With isContainsGroup, the grouping and group tables are
    ''' joined on both GroupID and CenterSN and restricted to csn, so only vehicles grouped under
    ''' that center are returned, with group name, ID and belongto.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByTidLike(sqlCon As IDbConnection, tid As String, isContainsGroup As Boolean, csn As Integer) As List(Of ClassVehicleInfo)

        Dim cmdTxt As String = "SELECT     Vehicle.* FROM   Vehicle  where terminalid like '%' + @p0 + '%'"
        If isContainsGroup Then
            cmdTxt = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN " & _
            " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN " & _
            " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
            "  where Vehicle.terminalid like '%' + @p0 + '%' and GroupInfo.CenterSN=" & csn
        End If
        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDBByTidLike", tid)
    End Function
    ''' <summary>
    ''' Reads one vehicle by vehiclesn. Both vsn and csn are integers concatenated into the SQL
    ''' text. With isContainsGroup, the vehicle is found only if it has a grouping under csn.
    ''' GetClassFromReader fills jgNameList.
    ''' </summary>
    Public Function GetVehicleInfoFromDB(sqlCon As IDbConnection, vsn As Integer, isContainsGroup As Boolean, csn As Integer, src As String) As ClassVehicleInfo
        Dim cmdTxt As String = "SELECT     Vehicle.* FROM   Vehicle  where vehiclesn=" & vsn & ""
        If isContainsGroup Then
            cmdTxt = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN " & _
            " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN " & _
            " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
            "  where Vehicle.vehiclesn=" & vsn & " and GroupInfo.CenterSN=" & csn
        End If

        Return GetClassFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDB")

    End Function

    ''' <summary>
    ''' Exact match on the trimmed plate. With isContainsGroup, only groupings under csn count.
    ''' GetClassWithParameters returns the first row, so for a vehicle in two groups of csn the
    ''' group chosen follows the database's row order.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(sqlCon As IDbConnection, vno As String, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Dim cmdTxt As String = "SELECT     Vehicle.* FROM   Vehicle  where vehicleno=@p0"
        If isContainsGroup Then
            cmdTxt = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN " & _
            " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN " & _
            " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
            " where  vehicleno=@p0 and GroupInfo.CenterSN=" & csn

        End If
        Return GetClassWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDBByVno", Trim(vno))

    End Function
    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(dbStr As String, vno As String, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoFromDBByVno(sqlCon, vno, isContainsGroup, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoFromDBByVno")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles whose service ends within endDays days, including ones already expired,
    ''' since those give a negative datediff. For example, with endDays 30, an end 10 days ahead
    ''' (10) and one 5 days past (-5) both match. csn -1 drops the grouping join and covers every
    ''' vehicle, without group columns.
    ''' </summary>
    Public Function GetVehicleInfoListEndServiceFromDB(sqlCon As IDbConnection, endDays As Integer, csn As Integer) As List(Of ClassVehicleInfo)

        Dim cmdTxt As String = " SELECT Vehicle.*, GroupInfo.GroupID, GroupInfo.GroupName, Groupinfo.belongto " & _
                                " FROM         Vehicle INNER JOIN " & _
                                " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                                " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " & _
                                " WHERE     (datediff(day,getdate(),Vehicle.endservertime)<" & endDays & ") and _Grouping.centersn=" & csn
        If csn = -1 Then
            cmdTxt = " SELECT * FROM Vehicle " & _
        " WHERE datediff(day,getdate(),Vehicle.endservertime)<" & endDays
        End If
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoListEndServiceFromDB")

    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoListEndServiceFromDB(dbStr As String, endDays As Integer, csn As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoListEndServiceFromDB(sqlCon, endDays, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoListEndServiceFromDB")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring plate search restricted to groupings under csn, with group ID, name and belongto.
    ''' There is no DISTINCT, so a vehicle in two groups of the center appears twice.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVnoLike(sqlCon As IDbConnection, vno As String, csn As Integer) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = " SELECT Vehicle.*, GroupInfo.GroupID, GroupInfo.GroupName, Groupinfo.belongto " & _
                                " FROM         Vehicle INNER JOIN " & _
                                " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                                " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " & _
                                " WHERE     (Vehicle.VehicleNO LIKE '%' + @p0 + '%') and _Grouping.centersn=" & csn

        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDBByVnoLike", Trim(vno))
    End Function

    Public Function GetVehicleInfoFromDBByVnoLike(dbStr As String, vno As String, csn As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoFromDBByVnoLike(sqlCon, vno, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring plate search over all vehicles, without group columns. An empty vno matches every
    ''' non-null plate.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVnoLike(sqlCon As IDbConnection, vno As String) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = " SELECT  Vehicle.*  " &
                                " FROM         Vehicle " &
                                " WHERE     (Vehicle.VehicleNO LIKE '%' + @p0 + '%') "

        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDBByVnoLike", Trim(vno))
    End Function

    Public Function GetVehicleInfoFromDBByVnoLike(dbStr As String, vno As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoFromDBByVnoLike(sqlCon, vno)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Private lookup by exact terminal ID used by the GetVehicleInfoByTid overloads. It is picked
    ''' over the public vsn overload because tid is a String. With isContainsGroup, only a grouping
    ''' under csn makes the vehicle visible.
    ''' </summary>
    Private Function GetVehicleInfoFromDB(sqlCon As IDbConnection, tid As String, isContainsGroup As Boolean, csn As Integer, src As String) As ClassVehicleInfo
        Dim cmdTxt As String = String.Empty
        If isContainsGroup Then
            cmdTxt = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN " & _
            " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN " & _
            " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN where terminalid=@p0 and GroupInfo.CenterSN=" & csn

        Else
            cmdTxt = "Select  DISTINCT  Vehicle.* from vehicle where terminalid=@p0"

        End If
        Return GetClassWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleInfoFromDB", tid)
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleInfoFromDB(dbStr As String, tid As String, isContainsGroup As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleInfoFromDB(sqlCon, tid, isContainsGroup, csn, "classVehicleInfoManager_ GetVehicleInfoFromDB")

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleInfoFromDB")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles of center csn whose service has ended but ended after now plus
    ''' endServiceMonth months. A row can only match when endServiceMonth is negative. For example,
    ''' -3 gives vehicles that expired within the last three months, while 0 or a positive value
    ''' returns nothing.
    ''' </summary>
    Public Function GetEndServiceVehicleFromDB(sqlCon As IDbConnection, csn As Integer, endServiceMonth As Integer) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = String.Empty
        cmdTxt = "SELECT Vehicle.*, GroupInfo.*  " & _
                    "FROM  Vehicle INNER JOIN  " & _
                            "_Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                            "GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " & _
                    "WHERE (Vehicle.EndServerTime <= GETDATE()) AND (Vehicle.EndServerTime > DATEADD(month, " & endServiceMonth & ", GETDATE())) AND (_Grouping.CenterSN = " & csn & ")"
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetEndServiceVehicleFromDB")
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetEndServiceVehicleFromDB(dbStr As String, csn As Integer, endServiceMonth As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceVehicleFromDB(sqlCon, csn, endServiceMonth)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEndServiceVehicleFromDB")

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens its own connection for a full cache reload; failures are only logged.
    ''' </summary>
    Public Sub InitVehicleList(dbStr As String, isContainsGroup As Boolean)
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                InitVehicleList(sqlCon, isContainsGroup)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitVehicleList")

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the cache from the database. All three indexes are cleared first, so during the
    ''' reload, or after a failure part way through, the cache is empty or partly filled. Every row
    ''' is passed through SyncVehicleInfoList, and the final log entry reports the size of the
    ''' primary index.
    ''' </summary>
    Public Sub InitVehicleList(sqlCon As IDbConnection, isContainsGroup As Boolean)
        Try
            vehicleInfoList.Clear()
            vehicleInfoListByTid.Clear()
            vehicleInfoListByVno.Clear()

            ' The grouped load runs getVehicleinfo as command text. SQL Server treats a batch that
            ' starts with a procedure name as an EXEC of that procedure.
            If isContainsGroup Then
                Using sqlCmd As IDbCommand = sqlCon.CreateCommand
                    sqlCmd.CommandText = "getVehicleinfo"
                    sqlCmd.Connection = sqlCon
                    Using r As IDataReader = sqlCmd.ExecuteReader
                        While r.Read
                            Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(r, True)
                            SyncVehicleInfoList(vi)
                        End While
                    End Using
                End Using
            Else

                Dim cmdTxt As String = "select * from vehicle"
                Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "InitVehicleList")
                    While r.Read
                        Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(r, False)
                        SyncVehicleInfoList(vi)
                    End While
                End Using
            End If
            ClassMyLog.WriteEntry(String.Format("init vehicleinfo ok,total{0}", vehicleInfoList.GetCount()))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn1")
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection and delegates. An exception here is swallowed without logging, and
    ''' the method returns Nothing.
    ''' </summary>
    Public Function GetVehicleListByCentersnGid(centerSn As Integer, db As String, gid As Integer, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False, Optional vehicleType As Integer = -1, Optional isInclude As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(db)
                sqlCon.Open()
                Return GetVehicleListByCentersnGid(centerSn, sqlCon, gid, isContainsGroup, isContainsOverDate, vehicleType, isInclude)
            End Using
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles of one group in one center, ordered by terminal ID. isContainsGroup adds
    ''' GroupInfo columns. Unless isContainsOverDate is set, disabled or expired vehicles are left
    ''' out through vehicleAddtional.
    ''' </summary>
    Public Function GetVehicleListByCentersnGid(centerSn As Integer, sqlCon As IDbConnection, gid As Integer, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False, Optional vehicleType As Integer = -1, Optional isInclude As Boolean = False) As List(Of ClassVehicleInfo)
        Try

            Dim orderCmd As String = " order by vehicle.terminalid asc "
            Dim cmdTxt As String = "SELECT    distinct   Vehicle.*  " & _
                " FROM   Vehicle INNER JOIN " & _
                " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN" & _
                " where _grouping.centersn= " & centerSn & " and _grouping.groupid=" & gid
            If isContainsGroup Then
                cmdTxt = "SELECT    distinct   GroupInfo.* , Vehicle.*  " &
               " FROM  _Grouping INNER JOIN " &
               " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN " &
               " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " &
               " WHERE     _Grouping.CenterSN = " & centerSn & " and _grouping.groupid=" & gid
            End If
            ' centerSn -1 replaces the query with one that filters on the group only and always
            ' includes GroupInfo columns, whatever isContainsGroup says.
            If centerSn = -1 Then
                cmdTxt = String.Format("SELECT    distinct   GroupInfo.* , Vehicle.*  
FROM  _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN  
Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN 
WHERE    _grouping.groupid={0}", gid)
            End If
            ' isInclude adds an equality filter using vehicleType as given, so isInclude True with
            ' the default vehicleType of -1 asks for type -1.
            If isInclude Then
                cmdTxt = String.Format("{0} and vehicle.vehicletype={1} ", cmdTxt, vehicleType)
            End If
            If Not isContainsOverDate Then
                cmdTxt &= vehicleAddtional
            End If
            cmdTxt &= orderCmd
            Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByCentersnGid")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByCentersnGid")

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 获取对应管理中心下的VehicleInfo的列表
    ''' </summary>
    ''' <param name="centerSn"></param>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    Public Function GetVehicleListByCentersn(centerSn As Integer, sqlCon As IDbConnection, isContainsGroup As Boolean, reviewStatus As EnumReviewStatus, Optional isContainsOverDate As Boolean = False,
                                             Optional vehicleType As Integer = -1, Optional isInclude As Boolean = False) As List(Of ClassVehicleInfo)
        ' Returns all vehicles grouped under centerSn, ordered by terminal ID, optionally with
        ' GroupInfo columns. Filters are appended as text after the where clause of the base
        ' query, so the order of these steps only affects spacing. Returns Nothing after logging
        ' on failure.
        Try
            Dim orderCmd As String = " order by vehicle.terminalid asc "
            Dim cmdTxt As String = String.Format("SELECT   distinct    Vehicle.*   FROM   Vehicle INNER JOIN 
_Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN where _grouping.centersn={0} ", centerSn)
            If isContainsGroup Then
                cmdTxt = String.Format("SELECT    distinct   GroupInfo.* , Vehicle.*  
FROM  _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN 
WHERE     (_Grouping.CenterSN = {0}) ", centerSn)

            End If

            ' vehicleType -1 turns the type filter off. Otherwise isInclude chooses between
            ' keeping only that type and excluding it. For example, 5 with isInclude False returns
            ' every type except 5.
            If vehicleType <> -1 Then
                If isInclude Then
                    cmdTxt = String.Format(" {0} and vehicletype={1} ", cmdTxt, vehicleType)

                Else
                    cmdTxt = String.Format(" {0} and vehicletype<>{1} ", cmdTxt, vehicleType)

                End If
            End If

            ' Unless isContainsOverDate is set, disabled vehicles and those past their service end
            ' are dropped through vehicleAddtional.
            If Not isContainsOverDate Then
                cmdTxt = String.Format(" {0} {1} ", cmdTxt, vehicleAddtional)
            End If
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim rvs = CInt(reviewStatus)
                cmdTxt = String.Format(" {0} and Vehicle.reviewStatus={1} ", cmdTxt, rvs)

            End If
            cmdTxt = cmdTxt & orderCmd
            Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByCentersn")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByCentersn")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and passes every option through; returns Nothing after logging on
    ''' failure.
    ''' </summary>
    Public Function GetVehicleListByCentersn(centerSn As Integer, dbStr As String, isContainsGroup As Boolean, reviewStatus As EnumReviewStatus, Optional isContainsOverDate As Boolean = False, Optional vehicleType As Integer = -1, Optional isInclude As Boolean = False) As List(Of ClassVehicleInfo)
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByCentersn(centerSn, sqlCon, isContainsGroup, reviewStatus, isContainsOverDate, vehicleType, isInclude)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByCentersn")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取对应管理中心用户下的VehicleInfo列表
    ''' </summary>
    ''' <param name="orgCode">组织结构代码</param>
    ''' <param name="dbStr"></param>
    ''' <param name="isContainsGroup"></param>
    ''' <param name="isContainsOverDate">是否过期</param>
    ''' <returns></returns>
    Public Function GetVehicleListByOrgCode(orgCode As String, dbStr As String, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        ' Opens its own connection; returns Nothing after logging on failure.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByOrgCode(orgCode, sqlCon, isContainsGroup, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取对应管理中心用户下的VehicleInfo列表
    ''' </summary>
    ''' <param name="orgCode">组织机构代码</param>
    ''' <param name="sqlCon">the sqlconnection</param>
    ''' <param name="isContainsGroup"></param>
    ''' <param name="isContainsOverDate">是否过期的标志位</param>
    ''' <returns></returns>
    Public Function GetVehicleListByOrgCode(orgCode As String, sqlCon As IDbConnection, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        ' Returns vehicles grouped under any center whose UserInfo.orgCode equals the trimmed
        ' orgCode, ordered by terminal ID. These queries have no DISTINCT, so a vehicle with
        ' several grouping rows under matching centers appears once per row.
        Try
            Dim orderCmd As String = " order by vehicle.terminalid asc "
            Dim cmdTxt As String = "SELECT   Vehicle.* 
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                UserInfo ON _Grouping.CenterSN = UserInfo.Centersn
 where  UserInfo.orgCode=@p0 "
            If isContainsGroup Then
                cmdTxt = "SELECT   Vehicle.*, GroupInfo.GroupName 
FROM      Vehicle INNER JOIN 
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                UserInfo ON _Grouping.CenterSN = UserInfo.Centersn INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID
WHERE   (UserInfo.orgCode = @p0) "
            End If
            If Not isContainsOverDate Then
                cmdTxt &= vehicleAddtional
            End If
            cmdTxt &= orderCmd
            Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByOrgCode", Trim(orgCode))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByOrgCode")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the IN list by joining the IDs with commas and passing the text to
    ''' ModuleSql.GetSQLStatementsSplitWithComma, which produces the list inserted into the
    ''' statement.
    ''' </summary>
    Public Function GetVehicleListByTidList(sqlCon As IDbConnection, tidList As List(Of String)) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = String.Format("SELECT  *   FROM   Vehicle where  terminalid in ({0})", ModuleSql.GetSQLStatementsSplitWithComma(String.Join(",", tidList)))
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByTidList")
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleListByTidList(dbStr As String, tidList As List(Of String)) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByTidList(sqlCon, tidList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManger_ GetVehicleListByTidList")

        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByTidLike(sqlCon As IDbConnection, tidLike As String) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "SELECT  *   FROM   Vehicle where  terminalid like '%' + @p0 + '%'"
        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByTidLike", tidLike)
    End Function

    Public Function GetVehicleListByTidLike(dbStr As String, tidLike As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByTidLike(sqlCon, tidLike)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByTidLike")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Combines an exact length with a substring match. For example, tidLen 12 with "3456" returns
    ''' only twelve-character terminal IDs containing 3456.
    ''' </summary>
    Public Function GetVehicleListByTidLike(sqlCon As IDbConnection, tidLen As Integer, tidLike As String) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "SELECT  *   FROM   Vehicle where len(terminalid)=" & tidLen & " and terminalid like '%' + @p0 + '%'"
        Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByTidLike", tidLike)
    End Function

    Public Function GetVehicleListByTidLike(dbStr As String, tidLen As Integer, tidLike As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByTidLike(sqlCon, tidLen, tidLike)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByTidLike")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles grouped under the center of the user with this exact UserName, ordered by
    ''' terminal ID, optionally with GroupInfo columns and without expired vehicles.
    ''' </summary>
    Public Function GetVehicleListByUsername(userName As String, sqlCon As IDbConnection, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Dim orderCmd As String = " order by vehicle.terminalid asc "
            Dim cmdTxt As String = "SELECT   distinct    Vehicle.*  " & _
                " FROM   _Grouping INNER JOIN" & _
                " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN" & _
                " UserInfo ON _Grouping.CenterSN = UserInfo.Centersn" & _
                " WHERE UserInfo.UserName = @p0"
            If isContainsGroup Then
                cmdTxt = "SELECT   distinct    GroupInfo.* , Vehicle.*  " & _
                " FROM  _Grouping INNER JOIN " & _
                " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & _
                " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN" & _
                " UserInfo ON _Grouping.CenterSN = UserInfo.Centersn " & _
                " WHERE     (UserInfo.UserName = @p0) "
            End If
            If Not isContainsOverDate Then
                cmdTxt &= vehicleAddtional


            End If
            cmdTxt &= orderCmd
            Return GetListWithParameters(sqlCon, cmdTxt, "classVehicleInfoManager_ GetVehicleListByUsername", userName)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByUsername")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection; returns Nothing after logging on failure.
    ''' </summary>
    Public Function GetVehicleListByUsername(userName As String, dbStr As String, isContainsGroup As Boolean, Optional isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByUsername(userName, sqlCon, isContainsGroup, isContainsOverDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManager_ GetVehicleListByUsername")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 单个Vehicleinfo的文本导向类的实体类
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="isContainsGroupName"></param>
    ''' <param name="isForTmp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetVehicleInfoFromReader(r As IDataReader, isContainsGroupName As Boolean, Optional isForTmp As Boolean = False) As ClassVehicleInfo

        ' Maps the current reader row with ModuleSql.GetClassFromDataReader. InitVehicleList calls
        ' it once per Read. jgNameList is not filled here.
        Return ModuleSql.GetClassFromDataReader(Of ClassVehicleInfo)(r, "GetVehicleInfoFromReader1")

    End Function

    ''' <summary>
    ''' Extends by one year the service end of every vehicle grouped under the center of the named
    ''' user, counting from each vehicle's own current end date. Returns the affected row count.
    ''' </summary>
    Public Function UpdateVehicleEndServerTime(sqlCon As IDbConnection, username As String) As Integer

        Dim cmdTxt As String = "update vehicle set vehicle.endservertime=dateadd( year,1,vehicle.endservertime) " & _
            " FROM         UserInfo INNER JOIN " & _
            "_Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
            " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
            " WHERE     (UserInfo.UserName =@p0) "
        Return ExecuteNonQueryWithParameters(sqlCon, cmdTxt, username)
    End Function

    ''' <summary>
    ''' Opens its own connection. Exceptions are swallowed without logging, and the method returns
    ''' -1.
    ''' </summary>
    Public Function UpdateVehicleEndServerTime(dbStr As String, username As String) As Integer
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateVehicleEndServerTime(sqlCon, username)
            End Using
        Catch ex As Exception

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the Vehicle row by vehiclesn on its own connection. On an exception the function
    ''' ends without reaching a Return, so VB yields 0, the same value as when no row matched. The
    ''' cache is not touched.
    ''' </summary>
    Public Function DeleteVehicleByVsn(vsn As Integer, dbStr As String) As Integer
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByFlag(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")

        End Try
    End Function

    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, vehiclesn As Integer) As Integer
        Try
            Dim tmpTxt As String = String.Format("UPDATE  vehicle SET {0} =@p0  where vehiclesn={1}", colName, vehiclesn)
            Return ExecuteNonQueryWithParameters(sqlCon, tmpTxt, Trim(colVal))

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassCardIdManager_ UpdateByColumn")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Opens its own connection and runs Insert. Returns its row count, or -1 after logging.
    ''' </summary>
    Public Function InsertVehicle(vi As ClassVehicleInfo, dbStr As String) As Integer
        Try

            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, vi)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleInfoManger_ InsertVehicle")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Interface implementation for text queries. It maps every row through GetListFromDataReader
    ''' and then resolves jgList names. A Nothing or empty result is returned as it is, without the
    ''' name lookup.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassVehicleInfo) Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetListFromReader
        Dim rList As List(Of ClassVehicleInfo) = GetListFromDataReader(Of ClassVehicleInfo)(sqlConn, cmdTxt, tag)
        If rList Is Nothing OrElse rList.Count = 0 Then
            Return rList
        End If
        FillJgNameList(sqlConn, rList)
        Return rList
    End Function

    ''' <summary>
    ''' For each vehicle, parses jgList as comma-separated integers, looks up the users of those
    ''' centers and stores their user names joined by commas in jgNameList. For example, "3,7"
    ''' becomes [3,7], and the UserName values found are joined. One Try covers the whole loop, so
    ''' an exception leaves the remaining vehicles without names.
    ''' </summary>
    Private Sub FillJgNameList(sqlConn As IDbConnection, rList As List(Of ClassVehicleInfo))
        Try
            Dim jgUserManager As New ClassUserInfoManager
            For Each vi In rList
                If vi.jgList.Length > 0 Then
                    Dim jgList As List(Of Integer) = ModuleString.ConvertStringSplitWithDouHao2ListOfInteger(vi.jgList, StringSplitOptions.RemoveEmptyEntries)
                    If jgList.Count > 0 Then
                        ' A list holding only -1 is skipped, leaving jgNameList as it was. -1
                        ' mixed with other values is still passed to the lookup.
                        If jgList.Count = 1 AndAlso jgList(0) = -1 Then
                        Else
                            Dim u = jgUserManager.GetListByCentersnList(sqlConn, jgList)
                            If u.Count > 0 Then
                                Dim jgNames = u.Select(Function(ui) ui.UserName).ToList()
                                vi.jgNameList = String.Join(",", jgNames)
                            End If


                        End If
                    End If


                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "classVehicleInfoManger_ GetListFromReader")
        End Try
    End Sub

    Private Shared Function CreateCommandWithParameters(sqlCon As IDbConnection, cmdTxt As String, values() As Object) As IDbCommand
        Dim cmd As IDbCommand = sqlCon.CreateCommand()
        cmd.CommandText = cmdTxt
        For i As Integer = 0 To values.Length - 1
            Dim p As IDbDataParameter = cmd.CreateParameter()
            p.ParameterName = "@p" & i
            ' A Nothing value is sent as String.Empty, so a missing field is stored as '' rather
            ' than NULL. This applies whatever the column type is.
            p.Value = If(values(i), CObj(String.Empty))
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Runs a parameterised statement and disposes the command. Returns the provider's affected-row
    ''' count.
    ''' </summary>
    Private Shared Function ExecuteNonQueryWithParameters(sqlCon As IDbConnection, cmdTxt As String, ParamArray values() As Object) As Integer
        Using cmd As IDbCommand = CreateCommandWithParameters(sqlCon, cmdTxt, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Reads every row into a new list, skipping rows the mapper returns as Nothing, and then fills
    ''' jgNameList. It always returns a list, empty when there are no rows. Exceptions propagate to
    ''' the caller.
    ''' </summary>
    Private Function GetListWithParameters(sqlConn As IDbConnection, cmdTxt As String, tag As String, ParamArray values() As Object) As List(Of ClassVehicleInfo)
        Dim rList As New List(Of ClassVehicleInfo)
        Using cmd As IDbCommand = CreateCommandWithParameters(sqlConn, cmdTxt, values)
            Using r As IDataReader = cmd.ExecuteReader()
                While r.Read
                    Dim vi As ClassVehicleInfo = GetClassFromDataReader(Of ClassVehicleInfo)(r, tag)
                    If vi IsNot Nothing Then
                        rList.Add(vi)
                    End If
                End While
            End Using
        End Using
        FillJgNameList(sqlConn, rList)
        Return rList
    End Function

    ''' <summary>
    ''' Runs the parameterised query and keeps only the first row, or returns Nothing when there are
    ''' none. Any further rows are still read and mapped before being dropped.
    ''' </summary>
    Private Function GetClassWithParameters(sqlConn As IDbConnection, cmdTxt As String, tag As String, ParamArray values() As Object) As ClassVehicleInfo
        Dim rList As List(Of ClassVehicleInfo) = GetListWithParameters(sqlConn, cmdTxt, tag, values)
        If rList.Count > 0 Then
            Return rList(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Single-row variant of GetListFromReader that resolves jgList names for the one result.
    ''' Unlike FillJgNameList, a lone -1 is not treated specially and is passed to
    ''' GetListByCentersnList. A failed name lookup is logged, and the vehicle is still returned.
    ''' </summary>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassVehicleInfo Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetClassFromReader
        Dim classvalue As ClassVehicleInfo = GetClassFromDataReader(Of ClassVehicleInfo)(sqlConn, cmdTxt, tag)
        If classvalue IsNot Nothing Then
            Try
                If classvalue.jgList.Length > 0 Then
                    Dim jgUserManager As New ClassUserInfoManager
                    Dim jgList As List(Of Integer) = ModuleString.ConvertStringSplitWithDouHao2ListOfInteger(classvalue.jgList, StringSplitOptions.RemoveEmptyEntries)
                    If jgList.Count > 0 Then
                        Dim u = jgUserManager.GetListByCentersnList(sqlConn, jgList)
                        If u.Count > 0 Then
                            Dim jgNames = u.Select(Function(ui) ui.UserName).ToList()
                            classvalue.jgNameList = String.Join(",", jgNames)
                        End If
                    End If


                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "classVehicleInfoManger_ GetClassFromReader")
            End Try
        End If
        Return classvalue
    End Function
    ''' <summary>
    ''' Maps the current row of an already open reader, without any jgList name lookup.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassVehicleInfo Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetClassFromReader
        Return GetClassFromDataReader(Of ClassVehicleInfo)(r, "classVehicleInfoManger_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' 插入vehicleinfo类
    ''' </summary>
    ''' <param name="sqlCon">数据连接</param>
    ''' <param name="vi">vehicleinfo的实体对象</param>
    ''' <returns>影响的行数</returns>
    ''' <remarks></remarks>
    Public Function Insert(sqlCon As IDbConnection, vi As ClassVehicleInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).Insert
        ' Inserts one vehicle with 54 positional parameters. The mapping follows argument order,
        ' not local names: VehicleType receives the local airDischarge, VehicleModel receives
        ' CarModel, OwnerPhone2 receives Email, yingYunStatus receives oilStatus, baoXian receives
        ' the local halfCostOil, which is 0, and the airDischarge column receives the object's own
        ' airDischarge. Returns affected rows, or -1 after logging.
        Try

            With vi
                ' Enum-typed fields are converted to their integer values here, before being
                ' passed as parameters.
                Dim airDischarge = CInt(.VehicleType)
                Dim oilStatus = CInt(.yingYunStatus)
                Dim halfCostOil As Integer = 0
                Dim fuelType = CInt(.fuelType)
                Dim tankShape = CInt(.tankShape)
                Dim plateColor = CInt(.plateColor)
                Dim Sex = CInt(.Sex)
                Dim reviewStatus = CInt(.reviewStatus)
                Dim cmdTxt As String = "INSERT INTO Vehicle
                (TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress, 
                OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, GongSi, RegisterTime, EndServerTime, ServerCharge, 
                QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState, buyDate, brand, vendor, CheJiaoHao, 
                FaDongJiHao, useYearLimit, transType, loadWeight, vehicleWeight, manedCount, maintenancePeriod, yingYunStatus, 
                baoXian, fuelType, tankSize, tankShape, airDischarge, carColor, plateColor, MemoInfo, OwnerId, Sex, yzbm, 
SecondUserPhone, SecondUserName, FirstUserPhone, FirstUserName, tag ,
reviewStatus,reviewSuggestion,reviewPerson,reviewDate,srcCentersn,jgList) VALUES   
(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,
@p8,@p9,@p10,@p11,@p12,@p13,@p14,
@p15,@p16,@p17,@p18,@p19,@p20,@p21,@p22,@p23,
@p24,@p25,@p26,@p27,@p28,@p29,@p30,@p31,
@p32,@p33,@p34,@p35,@p36,@p37,@p38,@p39,@p40,@p41,@p42,
@p43,@p44,@p45,@p46,@p47,@p48,
@p49,@p50,@p51,@p52,@p53)"
                ' RegisterTime is always the time of the insert, not the object's RegisterTime.
                ' Date and boolean fields are passed as Convert.ToString text in the current
                ' culture, so the database has to parse that format.
                Return ExecuteNonQueryWithParameters(sqlCon, cmdTxt, Trim(.TerminalID), Trim(.ProductModel), Trim(.SimNo), Trim(.VehicleNO), airDischarge, _
                                                        Trim(.CarModel), Trim(.Owner), Trim(.OwnerAddress), _
                                                        Trim(.OwnerMobileTelephone), Trim(.OwnerPhone1), Trim(.Email), Trim(.GongSi), Convert.ToString(Now), Convert.ToString(.endSerVerTime), .SerVerCharge, _
                                                        Trim(.QueryPwd), .emptyCostOil, .halfCostOil, .fullCostOil, Convert.ToString(.VehicleEnableState), Convert.ToString(.buyDate), Trim(.brand), Trim(.vendor), Trim(.CheJiaoHao), Trim(.FaDongJiHao), _
                                                        .useYearLimit, Trim(.transType), .loadWeight, .vehicleWeight, .manedCount, .maintenancePeriod, oilStatus, halfCostOil, fuelType, .tankSize, tankShape, _
                                                        .airDischarge, Trim(.CarColor), plateColor, Trim(.MemoInfo), Trim(.OwnerId), Sex, Trim(.Yzbm), Trim(.SecondUserPhone), Trim(.SecondUserName), _
                                                        Trim(.FirstUserPhone), Trim(.FirstUserName), Trim(.tag), _
                                                        reviewStatus, Convert.ToString(.reviewSuggestion), Convert.ToString(.reviewPerson), Convert.ToString(.reviewDate), .srcCentersn, Trim(.jgList))
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新整个Vehicleinfo类
    ''' </summary>
    ''' <param name="sqlCon">数据库连接</param>
    ''' <param name="vi">vehicleinfo的实体对象</param>
    ''' <returns>影响行数</returns>
    ''' <remarks></remarks>
    Public Function Update(sqlCon As IDbConnection, vi As ClassVehicleInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).Update
        ' Overwrites every column of the row whose VehicleSN equals vi.vehiclesn (@p54), with the
        ' same positional mapping as Insert. Unlike Insert, it writes the object's own
        ' RegisterTime. There is no Try, so database errors reach the caller, and the cache is not
        ' refreshed.
        Dim tmpTxt As String = String.Empty
        With vi
            Dim airDischarge = CInt(.VehicleType)
            Dim oilStatus = CInt(.yingYunStatus)
            Dim halfCostOil As Integer = 0
            Dim fuelType = CInt(.fuelType)
            Dim tankShape = CInt(.tankShape)
            Dim plateColor = CInt(.plateColor)
            Dim Sex = CInt(.Sex)
            Dim reviewStatus = CInt(.reviewStatus)
            tmpTxt = "UPDATE  Vehicle
SET         TerminalID =@p0, ProductModel =@p1, SimNO =@p2, VehicleNO =@p3,
VehicleType =@p4, VehicleModel =@p5,Owner =@p6, OwnerAddress =@p7, 
OwnerMobileTelephone =@p8, OwnerPhone1 =@p9,
OwnerPhone2 =@p10, GongSi =@p11, RegisterTime =@p12, EndServerTime =@p13,
ServerCharge =@p14,QueryPWD =@p15, EmptyCostOil =@p16, HalfCostOil =@p17, 
FullCostOil =@p18, VehicleEnableState =@p19,buyDate =@p20, brand =@p21,
vendor =@p22, CheJiaoHao =@p23, FaDongJiHao =@p24,
useYearLimit =@p25, transType =@p26, loadWeight =@p27, vehicleWeight =@p28,
manedCount =@p29, 
                maintenancePeriod =@p30, yingYunStatus =@p31, baoXian =@p32, fuelType =@p33, tankSize =@p34,
tankShape =@p35, airDischarge =@p36, carColor =@p37, plateColor =@p38, MemoInfo =@p39,
OwnerId =@p40, Sex =@p41, yzbm =@p42, FirstUserName =@p43, FirstUserPhone =@p44,
SecondUserName =@p45, SecondUserPhone =@p46,tag=@p47,
reviewStatus=@p48,reviewSuggestion=@p49,reviewPerson=@p50,reviewDate=@p51,
srcCentersn=@p52,jgList=@p53 where VehicleSN=@p54"
            ' FirstUser and SecondUser columns are listed in a different order from Insert. Each
            ' value still lands in its own column, because the argument order follows this SQL
            ' text.
            Return ExecuteNonQueryWithParameters(sqlCon, tmpTxt, Trim(.TerminalID), Trim(.ProductModel), Trim(.SimNo), Trim(.VehicleNO), airDischarge, _
                                                    Trim(.CarModel), Trim(.Owner), Trim(.OwnerAddress), _
                                                    Trim(.OwnerMobileTelephone), Trim(.OwnerPhone1), Trim(.Email), Trim(.GongSi), Convert.ToString(.RegisterTime), Convert.ToString(.endSerVerTime), .SerVerCharge, _
                                                    Trim(.QueryPwd), .emptyCostOil, .halfCostOil, .fullCostOil, Convert.ToString(.VehicleEnableState), Convert.ToString(.buyDate), Trim(.brand), Trim(.vendor), Trim(.CheJiaoHao), Trim(.FaDongJiHao), _
                                                    .useYearLimit, Trim(.transType), .loadWeight, .vehicleWeight, .manedCount, .maintenancePeriod, oilStatus, halfCostOil, fuelType, .tankSize, tankShape, _
                                                    .airDischarge, Convert.ToString(.CarColor), plateColor, Trim(.MemoInfo), Trim(.OwnerId), Sex, Trim(.Yzbm), Trim(.FirstUserName), Trim(.FirstUserPhone), Trim(.SecondUserName), _
                                                    Trim(.SecondUserPhone), Trim(.tag), reviewStatus, Convert.ToString(.reviewSuggestion), Convert.ToString(.reviewPerson), Convert.ToString(.reviewDate), .srcCentersn, Trim(.jgList), .vehiclesn)
        End With

    End Function

    ''' <summary>
    ''' 通过flag_vsn来删除Vehicle的
    ''' </summary>
    ''' <param name="sqlCon">数据库连接</param>
    ''' <param name="vsn">车辆的vsn</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteByFlag(sqlCon As IDbConnection, vsn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).DeleteByFlag
        ' Deletes only the Vehicle row for the given vsn. Grouping rows and the cache are left as
        ' they are. Returns what ModuleSql.SqlExecuteNonQuery reports.
        Dim cmdTxt As String = "DELETE FROM Vehicle WHERE     VehicleSN =  " & vsn
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

    End Function

    ''' <summary>
    ''' 通过vnolist获取对应的列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="vnoList">vnolist的查询txt</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByVnoList(sqlCon As IDbConnection, vnoList As String) As List(Of ClassVehicleInfo)
        ' vnoList is text already formatted for an IN list and is inserted into the statement as
        ' given. An empty string returns an empty list without querying.
        If vnoList.Length = 0 Then
            Return New List(Of ClassVehicleInfo)
        End If
        Dim cmdTxt As String = String.Format("select * FROM Vehicle WHERE  vehicleNo in ({0})", vnoList)
        Return GetListFromReader(sqlCon, cmdTxt, "GetListByVnoList")
    End Function

    ''' <summary>
    ''' Explicit interface implementation that forwards to GetListByVnoList, so
    ''' InterfaceSqlCommonNew callers get plate-list lookup.
    ''' </summary>
    Private Function GetListByFlag1(sqlCon As IDbConnection, vnoList As String) As List(Of ClassVehicleInfo) Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetListByFlag
        Return GetListByVnoList(sqlCon, vnoList)
    End Function

    ''' <summary>
    ''' An empty list returns an empty list without a query. Otherwise the integers are joined by
    ''' commas, so [3,8] gives "in (3,8)".
    ''' </summary>
    Public Function GetListByVsnList(sqlConn As IDbConnection, vsnList As List(Of Integer)) As List(Of ClassVehicleInfo)
        If vsnList.Count = 0 Then
            Return New List(Of ClassVehicleInfo)
        End If
        Dim cmdTxt As String = String.Format("select * from vehicle where vehiclesn in ({0})", String.Join(Of Integer)(",", vsnList))
        Return GetListFromReader(sqlConn, cmdTxt, "GetListByVsnList")
    End Function

    ''' <summary>
    ''' Plate list lookup where ModuleSql.GetSQLStatementsSplitWithComma formats the plates. With
    ''' isContainsGroup, it is restricted to groups of centersn and adds every GroupInfo column, and
    ''' without DISTINCT a vehicle in two groups appears twice.
    ''' </summary>
    Public Function GetListByVnoList(sqlConn As IDbConnection, vnoList As List(Of String), isContainsGroup As Boolean, centersn As Integer) As List(Of ClassVehicleInfo)
        If vnoList.Count = 0 Then
            Return New List(Of ClassVehicleInfo)
        End If
        Dim cmdTxt As String = String.Format("select  distinct  * from vehicle where vehicleno in ({0})", ModuleSql.GetSQLStatementsSplitWithComma(vnoList))
        If isContainsGroup Then
            cmdTxt = String.Format("SELECT   Vehicle.*, GroupInfo.* 
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID
where GroupInfo.CenterSN={0} and  Vehicle.vehicleno in ({1})", centersn, ModuleSql.GetSQLStatementsSplitWithComma(vnoList))
        End If
        Return GetListFromReader(sqlConn, cmdTxt, "GetListByVnoList")
    End Function

    ''' <summary>
    ''' Returns vehicles with no planetdata row. Under SQL NOT IN rules, a NULL vehiclesn in
    ''' planetdata makes the query return no rows.
    ''' </summary>
    Public Function GetListNotInPlanet(sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "select * from vehicle where vehiclesn not in(select distinct vehiclesn  from planetdata)"
        Return GetListFromReader(sqlCon, cmdTxt, "GetListNotInPlanet")
    End Function

    ''' <summary>
    ''' Reads one vehicle by vehiclesn, with jgNameList resolved; returns Nothing when there is no
    ''' row.
    ''' </summary>
    Public Function GetClassByVehiclesn(sqlCon As IDbConnection, vehiclesn As Integer) As ClassVehicleInfo
        Dim cmdTxt As String = String.Format("select * from vehicle where vehiclesn={0}", vehiclesn)
        Return GetClassFromReader(sqlCon, cmdTxt, "GetClassByVehiclesn")
    End Function

    ''' <summary>
    ''' Explicit interface implementation that forwards single-row lookup by vehiclesn.
    ''' </summary>
    Private Function GetClassByFlag1(sqlCon As IDbConnection, vehiclesn As Integer) As ClassVehicleInfo Implements InterfaceSqlCommonNew(Of ClassVehicleInfo).GetClassByFlag
        Return GetClassByVehiclesn(sqlCon, vehiclesn)
    End Function

    ''' <summary>
    ''' Builds a report row for each vehicle found by the search: the vehicle itself plus its first
    ''' road transport card, insurance record and vehicle licence. The search runs first. Vehicles
    ''' are then swapped for richer copies carrying company, company and transport-number filters
    ''' are applied in memory, and finally the related documents are attached by vehiclesn. Returns
    ''' Nothing after logging on failure.
    ''' </summary>
    Public Function GetListExtBy(sqlConn As IDbConnection, centersn As Integer, terminalId As String, vehicleNo As String, vehicleType As Integer, simNo As String, company As String,
                                 Owner As String, CheJiaoHao As String, FaDongJiHao As String, transNo As String, reviewStatus As EnumReviewStatus, reviewBeginDate As DateTime, reviewEndDate As DateTime,
                                 regStartDate As DateTime, regEndDate As DateTime, endStartDate As DateTime, endEndDate As DateTime, srcCentersn As Integer, userNameLike As String) As List(Of ClassVehicleReportMulti)
        Try
            Dim roadTransCardManager As New ClassDriverRoadTransCardManager
            Dim vehicleLicenseManager As New ClassDriverVehicleLicenseManager
            Dim baoXianManager As New ClassVehicleBaoXianManager
            ' Every text filter passes through ModuleSql.FormatQueryPara and is then placed inside
            ' a LIKE literal. An empty result disables that filter.
            terminalId = ModuleSql.FormatQueryPara(terminalId)
            vehicleNo = ModuleSql.FormatQueryPara(vehicleNo)
            simNo = ModuleSql.FormatQueryPara(simNo)
            company = ModuleSql.FormatQueryPara(company)
            Owner = ModuleSql.FormatQueryPara(Owner)
            CheJiaoHao = ModuleSql.FormatQueryPara(CheJiaoHao)
            FaDongJiHao = ModuleSql.FormatQueryPara(FaDongJiHao)
            transNo = ModuleSql.FormatQueryPara(transNo)
            userNameLike = ModuleSql.FormatQueryPara(userNameLike)
            Dim sqlStrList As New List(Of String)
            Dim tmpTxt As String = "select distinct  vehicle.* from vehicle"
            ' The base set is chosen first. A center other than -1 gives that center's grouped
            ' vehicles with group columns. Otherwise a non-empty userNameLike gives vehicles
            ' grouped under centers whose user name contains it. With neither, every vehicle is
            ' included.
            If centersn <> -1 Then
                tmpTxt = String.Format("SELECT  distinct   Vehicle.*, _Grouping.GroupID, GroupInfo.GroupName
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID 
			where	_Grouping.CenterSN={0} ", centersn)
            ElseIf userNameLike.Length > 0 Then
                tmpTxt = String.Format("SELECT DISTINCT 
                Vehicle.*
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                UserInfo ON _Grouping.CenterSN = UserInfo.Centersn
where UserInfo.UserName like '%{0}%' ", userNameLike)
            End If
            If terminalId.Length > 0 Then
                sqlStrList.Add(String.Format(" vehicle.terminalId like '%{0}%' ", terminalId))
            End If
            If vehicleNo.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.vehicleNo like '%{0}%'", vehicleNo))
            End If
            If vehicleType <> -1 Then
                sqlStrList.Add(String.Format("vehicle.vehicleType='{0}'", vehicleType))
            End If
            If simNo.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.SimNO like '%{0}%'", simNo))
            End If
            If Owner.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.Owner like'%{0}%'", Owner))
            End If
            If CheJiaoHao.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.CheJiaoHao like'%{0}%'", CheJiaoHao))
            End If
            If FaDongJiHao.Length > 0 Then
                sqlStrList.Add(String.Format("vehicle.FaDongJiHao like'%{0}%'", FaDongJiHao))
            End If
            ' Each range applies only when its end is later than its start, with inclusive bounds
            ' formatted in the current culture.
            If regEndDate > regStartDate Then
                sqlStrList.Add(String.Format("vehicle.RegisterTime>='{0}' and vehicle.RegisterTime<='{1}'", regStartDate, regEndDate))
            End If
            If endEndDate > endStartDate Then
                sqlStrList.Add(String.Format("vehicle.EndServerTime>='{0}' and vehicle.EndServerTime<='{1}'", endStartDate, endEndDate))
            End If
            If reviewEndDate > reviewBeginDate Then
                sqlStrList.Add(String.Format("vehicle.reviewDate>='{0}' and vehicle.reviewDate<='{1}'", reviewBeginDate, reviewEndDate))
            End If
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim rvs = CInt(reviewStatus)
                sqlStrList.Add(String.Format(" vehicle.reviewStatus={0} ", rvs))
            End If
            Dim str As String = ""
            If sqlStrList.Count > 0 Then
                str = String.Join(" and ", sqlStrList)
            End If
            Dim cmdTxt As String = tmpTxt
            Dim vList As New List(Of ClassVehicleInfo)
            If str.Length > 0 Then
                ' Lower-casing before the check makes it find the lowercase where of either join
                ' query, so the extra conditions are added with "and" instead of a second where.
                If cmdTxt.ToLower().Contains("where") Then
                    cmdTxt = String.Format("{0} and {1}", tmpTxt, str)
                Else
                    cmdTxt = String.Format("{0} where {1}", tmpTxt, str)
                End If
            End If
            vList = GetListFromReader(sqlConn, cmdTxt, "classVehicleInfoManager_ GetListExtBy")
            Dim i As Integer = 0
            ' Both branches run the same join: vehicles grouped under srcCentersn, with the
            ' company of the user whose center is each vehicle's srcCentersn. Each vehicle found
            ' above is replaced by the matching copy from that list, found by a linear search on
            ' vehiclesn. Vehicles without a match keep the object from the first query, which has
            ' no company column selected.
            If centersn = -1 Then
                tmpTxt = String.Format("SELECT   distinct  Vehicle.*, _Grouping.GroupID, 
                GroupInfo.GroupName, UserInfo.company
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
			where	_Grouping.CenterSN={0} ", srcCentersn)
                Dim companyVList As List(Of ClassVehicleInfo) = GetListFromReader(sqlConn, tmpTxt, "classVehicleInfoManager_ GetListExtBy")
                For i = 0 To vList.Count - 1
                    Dim v As ClassVehicleInfo = vList(i)
                    Dim vWithCompany As ClassVehicleInfo = GetVehicleByVsn(companyVList, v.vehiclesn)
                    If vWithCompany IsNot Nothing Then
                        vList(i) = vWithCompany
                    End If
                Next
            Else
                tmpTxt = String.Format("SELECT  distinct   Vehicle.*, _Grouping.GroupID, 
                GroupInfo.GroupName, UserInfo.company
FROM      Vehicle INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN
                GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
WHERE   (_Grouping.CenterSN = {0})", srcCentersn)
                Dim companyVList As List(Of ClassVehicleInfo) = GetListFromReader(sqlConn, tmpTxt, "classVehicleInfoManager_ GetListExtBy")
                For i = 0 To vList.Count - 1
                    Dim v As ClassVehicleInfo = vList(i)
                    Dim vWithCompany As ClassVehicleInfo = GetVehicleByVsn(companyVList, v.vehiclesn)
                    If vWithCompany IsNot Nothing Then
                        vList(i) = vWithCompany
                    End If
                Next
            End If
            ' The company filter runs in memory after the swap. A vehicle stays only when its
            ' company text contains the filter.
            If company.Length > 0 Then
                vList = (From vehicle In vList Select vehicle Where vehicle.company.Contains(company)).ToList()
            End If
            Dim reportList As New List(Of ClassVehicleReportMulti)
            ' Related documents are fetched for centersn, which may be -1, and matched to vehicles
            ' by vehiclesn below. Each report gets the first match in its list.
            Dim roadTransCardList As List(Of ClassDriverRoadTransCard) = roadTransCardManager.GetListByCentersnWithVehicleLink(sqlConn, centersn)
            Dim baoXianList As List(Of ClassVehicleBaoXian) = baoXianManager.GetListByCentersnWithVehicleLink(sqlConn, centersn)
            Dim licenseList As List(Of ClassDriverVehicleLicense) = vehicleLicenseManager.GetListByCentersnWithVehicleLink(sqlConn, centersn)
            ' transNo filters only the road transport card list. Vehicles stay in the report, and
            ' those whose card no longer matches get roadTransCard Nothing.
            If transNo.Length > 0 Then
                roadTransCardList = (From dt In roadTransCardList Select dt Where dt.transNo.Contains(transNo)).ToList()
            End If
            For Each v In vList
                Dim report As New ClassVehicleReportMulti
                report.vehicle = v
                report.roadTransCard = GetDriverRoadTransCard(roadTransCardList, v.vehiclesn)
                report.baoXian = GetVehicleBaoXian(baoXianList, v.vehiclesn)
                report.vehicleLicense = GetVehicleLicense(licenseList, v.vehiclesn)
                reportList.Add(report)
            Next
            Return reportList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVehicleinfoManager_ GetListExtBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first vehicle with this vehiclesn, or Nothing.
    ''' </summary>
    Private Function GetVehicleByVsn(vlList As List(Of ClassVehicleInfo), vsn As Integer) As ClassVehicleInfo
        For Each v In vlList
            If v.vehiclesn = vsn Then
                Return v
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first licence with this vehiclesn, or Nothing.
    ''' </summary>
    Private Function GetVehicleLicense(drtList As List(Of ClassDriverVehicleLicense), vsn As Integer) As ClassDriverVehicleLicense
        For Each d In drtList
            If d.vehiclesn = vsn Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first insurance record with this vehiclesn, or Nothing.
    ''' </summary>
    Private Function GetVehicleBaoXian(drtList As List(Of ClassVehicleBaoXian), vsn As Integer) As ClassVehicleBaoXian
        For Each d In drtList
            If d.vehiclesn = vsn Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first road transport card with this vehiclesn, or Nothing.
    ''' </summary>
    Private Function GetDriverRoadTransCard(drtList As List(Of ClassDriverRoadTransCard), vsn As Integer) As ClassDriverRoadTransCard
        For Each d In drtList
            If d.vehiclesn = vsn Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns vehicles still inside their service life, meaning buyDate plus useyearlimit years is
    ''' later than now. For example, a limit of 8 years on a vehicle bought 5 years ago passes. The
    ''' UserInfo join on srcCentersn adds company and drops vehicles whose srcCentersn has no user.
    ''' A center other than -1 keeps only vehicles whose srcCentersn is that center.
    ''' </summary>
    Public Function GetEndServiceList(sqlCon As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassVehicleInfo)
        Dim cmdTxt As String = "SELECT   distinct  vehicle.*,UserInfo.company 
FROM      vehicle INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
where DATEADD(year,vehicle.useyearlimit, vehicle.buyDate)>getdate()"
        If centerSn <> -1 Then
            cmdTxt = String.Format("SELECT   distinct  vehicle.*,UserInfo.company 
FROM      vehicle INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
where DATEADD(year,vehicle.useyearlimit, vehicle.buyDate)>getdate() and UserInfo.Centersn={0}", centerSn)
        End If
        Return GetListFromReader(sqlCon, cmdTxt, "classVehicleinfoManager_ GetEndServiceList")
    End Function

    ''' <summary>
    ''' Groups expiring road transport cards, insurance records, licences and vehicles by company
    ''' name. The distinct company names of the four lists are merged into one list. Each company
    ''' then gets an entry holding every item of the four lists with exactly that company. Any
    ''' exception is logged, and an empty list is returned instead of Nothing.
    ''' </summary>
    Public Function GetVehicleRelateEndService(sqlConn As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassVehicleRelateEndService)
        Dim roadTransCardManager As New ClassDriverRoadTransCardManager
        Dim baoXianManager As New ClassVehicleBaoXianManager
        Dim vehicleLicenseManager As New ClassDriverVehicleLicenseManager
        Try
            Dim roadTransCardList As List(Of ClassDriverRoadTransCard) = roadTransCardManager.GetEndServiceList(sqlConn, centerSn, endDays)
            Dim baoXianList As List(Of ClassVehicleBaoXian) = baoXianManager.GetEndServiceList(sqlConn, centerSn, endDays)
            Dim licenseList As List(Of ClassDriverVehicleLicense) = vehicleLicenseManager.GetEndServiceList(sqlConn, centerSn, endDays)
            Dim vList As List(Of ClassVehicleInfo) = GetEndServiceList(sqlConn, centerSn, endDays)
            Dim companyList As List(Of String) = (From card In roadTransCardList Select card.company Distinct).ToList()
            companyList.AddRange((From license In baoXianList Select license.company Distinct).ToList())
            companyList.AddRange((From qcCard In licenseList Select qcCard.company Distinct).ToList())
            companyList.AddRange((From qcCard In vList Select qcCard.company Distinct).ToList())
            ' A company named in more than one list gets a single entry, because the merged list
            ' is made distinct again here.
            companyList = (From c In companyList Select c Distinct).ToList()
            Dim rList As New List(Of ClassVehicleRelateEndService)
            For Each company In companyList
                Dim endService As New ClassVehicleRelateEndService
                With endService
                    .company = company
                    ' An empty company name is shown as 未知. The filters below compare with the
                    ' loop variable, not the label, so items with an empty company still land in
                    ' this entry.
                    If .company.Length = 0 Then
                        .company = "未知"
                    End If
                    .roadTransCardList = (From card In roadTransCardList Select card Where card.company = company Distinct).ToList()
                    .baoXianList = (From card In baoXianList Select card Where card.company = company Distinct).ToList()
                    .vehicleLicenseList = (From license In licenseList Select license Where license.company = company Distinct).ToList()
                    .vehicleList = (From qc In vList Select qc Where qc.company = company Distinct).ToList()
                End With
                rList.Add(endService)
            Next
            Return rList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetVehicleRelateEndService")
        End Try
        Return New List(Of ClassVehicleRelateEndService)
    End Function
End Class
