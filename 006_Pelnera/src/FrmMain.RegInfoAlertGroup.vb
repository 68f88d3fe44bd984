' Handles three kinds of reply messages that arrive as split string arrays: vehicle registration
' results, alarm downloads and group management results. Each handler reads the message kind from
' element 1 and a stage or result from element 2. It then updates shared collections on the form:
' vehicleRegInfolist, alertMsgList, ptAlertList, zoneAlertList and GroupManager. Multi-row
' downloads follow a begin, list, end order: "begin" clears the collection, each "list" row adds
' one entry, and "end" hands the collected rows to a display form. The group download's "end" also
' runs the one-time startup sequence after login.
Imports System.Threading
IMports WindowsControlLibrary
Imports WindowsControlLibrary.CommandLibrary
Imports WeifenLuo.WinFormsUI.Docking
Imports Newtonsoft.Json
Partial Public Class FrmMain
    Inherits DockContent
#Region ""

#End Region
#Region "13新增"

    ''' <summary>
    ''' Dispatches registration replies by kind (myStr(1)) and result or stage (myStr(2)). Vehicle
    ''' fields are parsed by ClassVehicleInfo.FromStr starting at element 4. vehicleRegInfolist is
    ''' keyed by Vsn, so each branch checks that key before adding, replacing or removing.
    ''' </summary>
    Public Sub CmdRegVehicleInfo(ByVal myStr() As String)

        ' No length check is made here, so a message with fewer than three elements throws
        ' IndexOutOfRange and ends up in the Catch below.
        Try
            Dim typeName As String = myStr(1)
            Dim subCmd As String = myStr(2)
            Select Case typeName
                Case "verifyno" 'field
                    Select Case subCmd
                        Case "exist"
                            ' The duplicate-plate message and closing of the registration form
                            ' happen only while that form is in its new-entry state (button text
                            ' "确定") or in edit mode; otherwise "exist" is ignored.
                            If FormRegVehicleInfo.btnRegNew.Text = "确定" Or FormRegVehicleInfo.IsMdyClick = True Then
                                MsgBox("车牌号已存在", MsgBoxStyle.Critical, GetDisplayTitle)
                                FormRegVehicleInfo.Close()
                            End If
                        ' A "no" reply needs no action, so registration simply continues.
                        Case "no"

                    End Select
                Case "list" 'field
                    Select Case subCmd
                        Case "begin"
                            ' "begin" starts a fresh download, so rows left from an earlier list
                            ' never mix with the new one.
                            vehicleRegInfolist.Clear()
                        Case "list"
                            Dim vinfo As New ClassVehicleInfo
                            If vinfo.FromStr(myStr, 4) Then
                                ' Rows with a Vsn already present are dropped, so the first row
                                ' for a key wins; a row that fails to parse is skipped silently.
                                If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                                    vehicleRegInfolist.Add(vinfo.Vsn, vinfo)
                                End If
                            End If
                        ' The grid is filled only once the whole list has arrived.
                        Case "end"
                            FormRegVehicleInfo.FrmRegVehicleList()
                    End Select
                Case "add" 'field
                    Dim vinfo As New ClassVehicleInfo
                    ' Parsing runs before the result is checked, so the "fail" branch can still
                    ' put the plate number in its message.
                    Dim isOk As Boolean = vinfo.FromStr(myStr, 4)
                    Select Case subCmd
                        Case "ok"
                            ' On "ok", a row that fails to parse shows no message at all. A Vsn
                            ' that is already registered is reported as a failed add, and the grid
                            ' is left unchanged.
                            If isOk Then
                                If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                                    vehicleRegInfolist.Add(vinfo.Vsn, vinfo)
                                    FormRegVehicleInfo.DataGridViewListAdd(vinfo)
                                    MsgBox("车辆添加成功" & vinfo.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                Else
                                    MsgBox("车辆添加失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆添加失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                ' "redownload" ignores myStr(2) and adds the row quietly, with no message box,
                ' when its Vsn is new.
                Case "redownload" 'field
                    Dim vinfo As New ClassVehicleInfo
                    Dim isOk As Boolean = vinfo.FromStr(myStr, 4)
                    If isOk Then
                        If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                            vehicleRegInfolist.Add(vinfo.Vsn, vinfo)
                            FormRegVehicleInfo.DataGridViewListAdd(vinfo)
                        End If
                    End If
                Case "addexist" 'field
                    Dim vinfo As New ClassVehicleInfo
                    Dim isOk As Boolean = vinfo.FromStr(myStr, 4)
                    ' The early exit also covers "fail", so a failed addexist reply whose row
                    ' cannot be parsed shows no message.
                    If isOk = False Then
                        Exit Sub
                    End If
                    Select Case subCmd
                        Case "ok"
                            If vinfo IsNot Nothing Then
                                If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                                    vehicleRegInfolist.Add(vinfo.Vsn, vinfo)
                                    FormRegVehicleInfo.DataGridViewListAdd(vinfo)
                                    MsgBox("车辆添加成功" & vinfo.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆添加失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                Case "update" 'field
                    Dim vinfo As New ClassVehicleInfo
                    If vinfo.FromStr(myStr, 4) = False Then
                        Exit Sub
                    End If
                    Select Case subCmd
                        Case "ok"
                            If vinfo IsNot Nothing Then
                                ' An update is accepted only for a Vsn already known locally; an
                                ' unknown key is reported as a failure even though the reply said
                                ' "ok".
                                If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                                    MsgBox("车辆更新失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                Else
                                    ' The parsed object replaces the stored one under the same
                                    ' key, and DataGridViewListAdd is then given the new object to
                                    ' show.
                                    vehicleRegInfolist(vinfo.Vsn) = vinfo
                                    FormRegVehicleInfo.DataGridViewListAdd(vinfo)
                                    MsgBox("车辆更新成功" & vinfo.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆更新失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                Case "delete" 'field
                    Dim vinfo As New ClassVehicleInfo
                    If vinfo.FromStr(myStr, 4) = False Then
                        Exit Sub
                    End If
                    Select Case subCmd
                        Case "ok"
                            If vinfo IsNot Nothing Then
                                If vehicleRegInfolist.ContainsKey(vinfo.Vsn) = False Then
                                    MsgBox("车辆删除失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                Else
                                    ' The dictionary entry and the grid row are both removed by
                                    ' Vsn, so the two stay in step.
                                    vehicleRegInfolist.Remove(vinfo.Vsn)
                                    FormRegVehicleInfo.RemoveRowFromDataGridView(vinfo.Vsn)
                                    MsgBox("车辆删除成功" & vinfo.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆删除失败" & vinfo.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
            End Select
        Catch ex As Exception
            ' Any exception in the handler, including a short array or a parse error, is logged as
            ' Critical and the message is dropped.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdRegVehicleInfo")
        End Try

    End Sub

    ''' <summary>
    ''' 报警信息，处理所有的报警类型
    ''' </summary>
    ''' <param name="myStr"></param>
    ''' <remarks></remarks>
    Sub CmdAlert(ByVal myStr() As String)
        ' Element 3 is read for every alarm kind, so messages with fewer than four elements are
        ' ignored before anything is touched.
        If myStr.Length < 4 Then
            Exit Sub
        End If
        Try
            Dim commandType As String = myStr(1)
            Dim subCmd As String = myStr(2)
            ' For "list" rows in the normal and nbatch branches, element 3 holds a Vsn that is
            ' converted to a plate number below. In begin and end logs and status texts, it is
            ' written exactly as sent.
            Dim vehicleVNO As String = myStr(3)
            Select Case commandType
                Case "normal" 'field
                    Select Case subCmd
                        Case "begin"
                            FrmGisClientNew.CmdLogWrite("开始下载数据:" & vehicleVNO)

                            alertMsgList.Clear()
                        Case "list"
                            Dim alertMsg As New ClassAlertMsg
                            ' The Vsn is looked up in vehiclelist. Because VB compares a string
                            ' with Nothing as if it were "", both an empty and a missing result
                            ' skip the row, so alarms for vehicles the user does not have are
                            ' dropped.
                            vehicleVNO = GetVNoByVsn(vehicleVNO, vehiclelist)
                            If vehicleVNO = Nothing Then
                                Exit Sub
                            End If

                            ' The row is parsed with the user's BatchAlert setting and the
                            ' resolved plate number, starting at element 3.
                            If alertMsg.FromStr(myStr, UserInfo.BatchAlert, vehicleVNO, 3) Then
                                If alertMsg IsNot Nothing Then
                                    alertMsgList.Add(alertMsg)
                                End If
                            End If
                        Case "end"
                            If alertMsgList.Count <> 0 Then
                                ' The worker gets the rows of this batch: the next vehicle's
                                ' "begin" clears alertMsgList before it runs.
                                ThreadPool.QueueUserWorkItem(AddressOf FrmGisClientNew.AddAlertMsgListDoInvoke, New List(Of ClassAlertMsg)(alertMsgList))
                            End If
                            ' This log line is written whether or not any rows were queued.
                            FrmGisClientNew.CmdLogWrite("完成下载数据:" & vehicleVNO)
                    End Select
                ' Unlike "normal", each parsed row here is shown straight away as a one-item list
                ' on the calling thread, and nothing is kept between rows.
                Case "nbatch" 'field
                    Select Case subCmd
                        Case "begin"
                            FrmGisClientNew.CmdLogWrite("开始处理:" & vehicleVNO)
                        Case "list"
                            Dim allAlertList As New List(Of ClassAlertMsg)
                            vehicleVNO = GetVNoByVsn(vehicleVNO, vehiclelist)
                            If vehicleVNO = Nothing Then
                                Exit Sub
                            End If
                            Dim alertmsg As New ClassAlertMsg
                            Dim isOk As Boolean = alertmsg.FromStr(myStr, UserInfo.BatchAlert, vehicleVNO, 3)

                            If isOk Then
                                If alertmsg IsNot Nothing Then
                                    allAlertList.Add(alertmsg)
                                    FrmGisClientNew.AddAlertMsgListDoInvokeOnly(allAlertList)
                                End If
                                ' The log line is written only for rows that parsed.
                                FrmGisClientNew.CmdLogWrite("处理回传:" & vehicleVNO)
                            End If
                        Case "end"
                            FrmGisClientNew.CmdLogWrite("处理结束:" & vehicleVNO)
                    End Select
                ' "pt" and "ln" share ptAlertList and the same report method. Because both
                ' branches clear it on "begin", interleaving their downloads would mix rows.
                Case "pt" 'field
                    Select Case subCmd
                        Case "begin"
                            FrmGisClientNew.CmdLogWrite("开始下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "开始下载数据:" & vehicleVNO
                            ' Cleared on "begin" so the report receives only this download's rows.
                            ptAlertList.Clear()
                        Case "list"
                            Dim vAlert As New BasicAlert
                            vAlert = GetBasicAlertFromSendStr(myStr)
                            If vAlert Is Nothing Then
                                Exit Sub
                            End If
                            ' Rows that GetBasicAlertFromSendStr cannot build are skipped, and the
                            ' status label keeps showing progress for each accepted row.
                            ptAlertList.Add(vAlert)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "正在下载数据:" & vehicleVNO
                        Case "end"
                            FrmGisClientNew.CmdLogWrite("完成下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "完成下载数据:" & vehicleVNO
                            ' The shared list itself is passed to the report, not a copy as in the
                            ' "normal" branch.
                            FormAlertReport.AddPtAlertLog(ptAlertList)
                    End Select
                Case "ln" 'field
                    Select Case subCmd
                        Case "begin"
                            FrmGisClientNew.CmdLogWrite("开始下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "开始下载数据:" & vehicleVNO
                            ptAlertList.Clear()
                        Case "list"
                            Dim vAlert As New BasicAlert
                            vAlert = GetBasicAlertFromSendStr(myStr)
                            If vAlert Is Nothing Then
                                Exit Sub
                            End If
                            ptAlertList.Add(vAlert)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "正在下载数据:" & vehicleVNO
                        Case "end"
                            FrmGisClientNew.CmdLogWrite("完成下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "完成下载数据:" & vehicleVNO
                            FormAlertReport.AddPtAlertLog(ptAlertList)
                    End Select
                Case "zone" 'field
                    Select Case subCmd
                        Case "begin"
                            FrmGisClientNew.CmdLogWrite("开始下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "开始下载数据:" & vehicleVNO
                            ' Zone alarms use their own list and parser but follow the same begin,
                            ' list, end pattern as "pt".
                            zoneAlertList.Clear()
                        Case "list"
                            Dim vAlert As New ZoneAlert
                            vAlert = GetZoneAlertFromSendStr(myStr)
                            If vAlert Is Nothing Then
                                Exit Sub
                            End If
                            zoneAlertList.Add(vAlert)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "正在下载数据:" & vehicleVNO
                        Case "end"
                            FrmGisClientNew.CmdLogWrite("完成下载数据:" & vehicleVNO)
                            FormAlertReport.ToolStripStatusLabelAlert.Text = "完成下载数据:" & vehicleVNO
                            FormAlertReport.AddPtAlertLogZone(zoneAlertList)
                    End Select
            End Select
        Catch ex As Exception
            ' Failures are logged as Critical, and the remaining rows of the batch are still
            ' processed as they arrive.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdAlert")
        End Try
    End Sub

#End Region
#Region "分组管理命令"

    ''' <summary>
    ''' Handles group messages. myStr(1) is the kind: "view" is a download streamed with begin, list
    ''' and end, while add, update and delete carry an ok or fail result in myStr(2).
    ''' </summary>
    Public Sub CmdGroup(ByVal myStr() As String)
        Try
            Dim subCmd As String = myStr(1)
            Select Case subCmd
                Case "view" 'field
                    Dim subCmd2 As String = myStr(2)
                    Select Case subCmd2
                        Case "begin"
                            ' The group store is emptied before a download so it holds only groups
                            ' from this session.
                            GroupManager.Clear()
                            ShowDownloadStatus("下载分组信息....")
                        Case "list"
                            Try
                                ' Each row has its own Try, so one bad group row is written to the
                                ' system log without stopping the rest of the download.
                                GroupManager.Add(myStr, EnumIsClient.Client)
                            Catch ex As Exception
                                FrmGisClientNew.SystemLogWrite(ex.Message)
                            End Try
                        Case "end"
                            '进行剩余VEHICLE的自动分组
                            Try
                                ShowDownloadStatus("分组信息下载完毕....")
                                Dim vehicleGroup As New ClassGroup
                                With vehicleGroup
                                    ' An extra entry is added after the downloaded groups: groupID
                                    ' -1 named "所有分组" (all groups), with belongto -2 and the
                                    ' user's CenterSN.
                                    .groupID = -1
                                    .GroupName = "所有分组"
                                    .Centersn = UserInfo.CenterSN
                                    .GroupAddress = 1
                                    .belongto = -2
                                    .GroupManager = 1
                                    .GroupPhone = 1
                                End With

                                GroupManager.Add(vehicleGroup)
                                ' The vehicles come before the groups: a tree made already (after a
                                ' re-login) is loaded again with the groups.
                                If FormVehicleTree.IsHandleCreated Then FormVehicleTree.LoadTree()
                                ' With the check-all setting off, every group is selected
                                ' automatically.
                                If My.Settings.appShowCheckAll = False Then
                                    FrmGisClientNew.SelectAllGroup()
                                End If
                                ' loginOk is False only before the first complete group download
                                ' after login, so the window setup below runs once. If it throws
                                ' before loginOk is set, the next "end" runs it again.
                                If loginOk = False Then
                                    '登陆就弹出vehicletree 按MY系列的要分离  放前面  
                                    Try
                                        ' Each docked window is shown only if its handle does not
                                        ' exist yet, so a repeated run does not open a second
                                        ' copy.
                                        If My.Settings.appVehicleTree Then
                                            With FormVehicleTree
                                                If .IsHandleCreated = False Then
                                                    .ShowHint = DockState.DockRight
                                                    .Show(DockPanelMain)
                                                End If
                                            End With
                                        End If
                                        With FrmSearchList
                                            If .IsHandleCreated = False Then
                                                .ShowHint = DockState.DockLeft
                                                .Show(DockPanelMain)
                                            End If
                                        End With
                                        If My.Settings.appMonitorTool Then
                                            FrmGisClientNew.ToolStripGisMonitor.Visible = True
                                        End If
                                        '载入真正的frongisnew 
                                        If FrmPhoto.IsHandleCreated = False Then
                                            ' The main GIS view opens as the document only
                                            ' together with the photo panel, and only when that
                                            ' panel was not yet created.
                                            FrmPhoto.ShowHint = DockState.DockBottom
                                            FrmPhoto.Show(DockPanelMain)
                                            FrmGisClientNew.Show(DockPanelMain, DockState.Document)
                                        End If
                                        With FrmGisClientNew
                                            GetComboxDisplayName(.LabelVehicle)
                                            ' The group filter lists the groups of the user's vehicles, none chosen: the vehicle list stays whole.
                                            .ComboBoxGroup.Items.Clear()
                                            .ComboBoxGroup.Items.AddRange(GetGroupNameListFromVehiclelist(ConvertHashtableToList(vehiclelist), True).ToArray())
                                            ComboxVehicleRefresh(ConvertHashtableToList(vehiclelist), .ComboBoxVehicleList, .LabelVehicle.Tag)
                                            FrmGisClientNew.ResetOnlineVehicleCount()
                                            .ScrollDisplay()
                                            '下载广告一定要放前面 
                                            CmdGetAdv()
                                            '批量设置放前面
                                        End With
                                        With FrmGisClientNew
                                            ' Restores the user's saved batch settings for offline
                                            ' GPS, alarms and maintenance distance in the main
                                            ' view.
                                            .BatchGpsLiXianDisplay(UserInfo.BatchGpsLiXian)
                                            .BatchAlertDisplay(UserInfo.BatchAlert)
                                            .BatchGpsBaoYang(UserInfo.SetDistanceTip)
                                        End With
                                        ' Set only after every earlier step has succeeded, which
                                        ' marks startup as done.
                                        loginOk = True
                                        StopDownloadStatus()
                                        ' After startup, two requests go to the comm link: the
                                        ' center state and the zone alarm list.
                                        SendMsgToComm(EnumCommCmd.GetCenterState, EnumSubCmdType.Empty, "")
                                        SendMsgToComm(EnumCommCmd.CmdZoneAlertList, EnumSubCmdType.Empty, "")
                                        Dim frm As New FormEndServiceList
                                        ' The end-of-service list opens, owned by this form, only
                                        ' when BatchEndServeDate returns a value above zero.
                                        Dim days As Integer = frm.BatchEndServeDate(vehiclelist)
                                        If days > 0 Then
                                            frm.Show(Me)
                                        End If

                                        ' DateDiff counts whole days from now to EndDate. For
                                        ' example, an end date two days ahead gives 2, which is
                                        ' below 3, so the warning shows; a past end date gives a
                                        ' negative number and also warns.
                                        If DateDiff(DateInterval.Day, Now, UserInfo.EndDate) < 3 Then
                                            MsgBox("帐号即将到期，请联系服务商...")
                                        End If
                                    Catch ex As Exception
                                        ' Startup failures are tagged "GetRight" in the system log
                                        ' to tell them apart from the outer handler's messages.
                                        FrmGisClientNew.SystemLogWrite(ex.Message & "GetRight")
                                    End Try
                                End If

                            Catch ex As Exception
                                FrmGisClientNew.SystemLogWrite(ex.Message)
                            End Try
                    End Select
                Case "add" 'field
                    Dim isOk As String = myStr(2)
                    ' The group is parsed before the result is checked, so the "fail" message can
                    ' still show its name.
                    Dim groupinfo As ClassGroup = GroupManager.GetGroupFromStr(myStr, EnumIsClient.Client)
                    Select Case isOk
                        Case "ok"
                            ' After a successful add, the group tree is rebuilt from the full
                            ' GroupList and the editor is bound to the new group.
                            GroupManager.Add(groupinfo)
                            With FrmGroupManager
                                GroupTreeNew(.TreeViewGroupList, My.Forms.FrmGroupManager, GroupManager.GroupList)
                                .ClassGroupBindingSource.DataSource = groupinfo
                            End With
                            MsgBox("组添加成功！" & groupinfo.GroupName, MsgBoxStyle.Information)
                        Case "fail"
                            MsgBox("组添加失败！" & groupinfo.GroupName, MsgBoxStyle.Information)
                    End Select
                Case "update" 'field
                    Dim isOk As String = myStr(2)
                    Dim groupinfo As ClassGroup = GroupManager.GetGroupFromStr(myStr, EnumIsClient.Client)
                    Select Case isOk
                        Case "ok"
                            ' Updates also go through GroupManager.Add, followed by the same tree
                            ' rebuild and editor binding as an add.
                            GroupManager.Add(groupinfo)
                            With FrmGroupManager
                                GroupTreeNew(.TreeViewGroupList, My.Forms.FrmGroupManager, GroupManager.GroupList)
                                .ClassGroupBindingSource.DataSource = groupinfo
                            End With
                            MsgBox("组更新成功！" & groupinfo.GroupName, MsgBoxStyle.Information)
                        Case "fail"
                            MsgBox("组更新失败！" & groupinfo.GroupName, MsgBoxStyle.Information)
                    End Select
                Case "delete" 'field
                    Dim isOk As String = myStr(2)
                    Dim groupinfo As ClassGroup = GroupManager.GetGroupFromStr(myStr, EnumIsClient.Client)
                    Select Case isOk
                        Case "ok"
                            ' After removal, the tree is rebuilt from what remains in GroupList.
                            GroupManager.Remove(groupinfo)
                            GroupTreeNew(FrmGroupManager.TreeViewGroupList, My.Forms.FrmGroupManager, GroupManager.GroupList)
                            MsgBox("组删除成功！" & groupinfo.GroupName, MsgBoxStyle.Information)
                        Case "fail"
                            MsgBox("组删除失败！" & groupinfo.GroupName, MsgBoxStyle.Critical)
                    End Select
            End Select
        Catch ex As Exception
            ' A missing element or a parse error anywhere in the group handler is logged as
            ' Critical and the message is dropped.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGroup")
        End Try
    End Sub

#End Region


End Class
