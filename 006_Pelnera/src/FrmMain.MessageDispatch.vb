' Parses one comma-separated text message from the server and dispatches it on its first field,
' lower-cased, to the matching branch. Each branch reads fields by fixed position and then
' returns; it either updates shared state on the form (user, vehicle and group lists, report
' buffers, track and offline dictionaries) or forwards the fields to another form or handler
' routine. Multi-part replies follow a begin, list, end sequence: begin resets a buffer, list adds
' one record, and end hands the buffer to a form, so the parts must arrive in that order.
' Unrecognised commands are forwarded to the map form only while loginOk is True, and any
' exception raised while parsing is swallowed by the outer handler.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction
Imports WindowsControlLibrary.ModuleConst
Imports System.Net.Sockets
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Globalization

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    '分析收到的数据
    Public Sub DoRecStr(ByVal myRecStr As String)
        ' Any exception from a missing field or a failed conversion is caught by the empty outer
        ' handler. A malformed message is therefore dropped silently, and whatever state the
        ' branch changed before the failure stays changed.
        Try
            ' Fields are split on every comma with no escaping, so a value that itself contains a
            ' comma shifts all later positions; the advinfo branch shows one encoding that avoids
            ' this.
            Dim mySplit() As String = myRecStr.Split(New Char() {","c})
            ' An empty command, as from an empty message or one starting with a comma, is ignored.
            ' Split on a non-null string always yields at least one element, so index 0 exists
            ' here.
            If mySplit(0).Length = 0 Then
                Exit Sub
            End If
            ' The command is compared in lower case, so CRCOK and crcok reach the same branch;
            ' numeric commands such as 166 or 125 are unaffected by the lowering.
            Select Case mySplit(0).ToLower(CultureInfo.CurrentCulture)
                ' The heartbeat needs no action: the empty branch leaves the Select and the Try,
                ' and the method ends.
                Case "cmdhrt"
                ' CInt throws on a non-numeric file index, which the outer handler swallows, and
                ' the entry then stays in crcList.
                Case "crcok"
                    ''下载文件结束 ,从缓存中删除
                    crcList.Remove(CInt(mySplit(1)), TcpClientMain.Client)
                    '				{1}:FileIndex
                    Exit Sub
                ' A checksum failure asks crcList to resend the file whose index is field 1, over
                ' the same socket the main TCP client uses.
                Case "crcfail"
                    crcList.Resend(CInt(mySplit(1)), TcpClientMain.Client)
                    Exit Sub
                ' Checksum data is passed whole to BatchRecCrc, which reads its own field
                ' positions.
                Case "crc"
                    BatchRecCrc(mySplit)
                    Exit Sub
                ' userlogin and relogin share one handler. Field 1 is the result, and on ok the
                ' user record starts at field 3.
                Case "userlogin", "relogin"
                    Select Case mySplit(1).ToLower(CultureInfo.CurrentCulture)
                        Case "ok"
                            Try
                                ' The session is reset before the user record is parsed: the three
                                ' map-data download flags go False and the user, group and vehicle
                                ' lists are emptied. A later failure of FromStr therefore still
                                ' leaves those lists empty.
                                isHasLogin = True
                                isPointDownloadOk = False
                                isRoadDownloadOk = False
                                isZoneDownloadOk = False
                                WriteStatus("登陆成功！正在加载", Color.Blue)
                                If Not Visible Then Visible = True
                                FormUserManager.ClearList()
                                GroupManager.Clear()
                                vehiclelist.Clear()
                                ' ClassUserInfo.FromStr reads from index 3 onward. When it returns
                                ' False, the status line reports failure with whatever user name
                                ' it managed to set, and UserInfo keeps its previous value.
                                Dim frmDispTmp As New ClassUserInfo
                                If Not (frmDispTmp.FromStr(mySplit, 3)) Then
                                    WriteStatus("登陆失败！" & frmDispTmp.UserName, Color.Blue)
                                    Exit Sub
                                End If
                                '在自动登陆时，ACK中不包括密码，将所有中密码一项设为登陆密码
                                frmDispTmp.UserPwd = Trim(UserLogonDialog.TextBoxPassword.Text)
                                UserInfo = frmDispTmp
                                ' loginOk goes False so that, until it is set True again, the Case
                                ' Else branch at the end drops unrecognised messages instead of
                                ' forwarding them to the map form.
                                loginOk = False
                                ShowDownloadStatus("")
                                ' The map form is docked as a document only when its window handle
                                ' has not been created yet, so a later login reuses the open form.
                                ' Its vehicles, vehicle combo box and dispatch grid are then
                                ' cleared.
                                With FrmGisClientNew
                                    If Not .IsHandleCreated Then
                                        .ShowHint = DockState.Document
                                        .Show(DockPanelMain)
                                    End If
                                    WriteStatus("登陆成功！" & frmDispTmp.UserName, Color.Blue)
                                    .ClearAllVehicles()
                                    .ComboBoxVehicleList.Items.Clear()
                                    .DataGridViewDisp.Rows.Clear()
                                End With
                                ShowDownloadStatus("正在下载车辆数据....")
                                Exit Sub
                            Catch ex As Exception
                                ' Errors in this branch go to the map form's system log with the
                                ' suffix OK appended to the exception message.
                                FrmGisClientNew.SystemLogWrite(ex.Message & "OK")
                                Exit Sub
                            End Try
                        Case "fail"
                            ' The remaining count is taken before the counter is incremented, and
                            ' the form closes only once the counter exceeds 3. For example, a
                            ' counter of 3 shows 0 tries left, becomes 4 and closes the form.
                            WriteStatus(String.Format("登陆失败！请检查用户名或密码！还有{0}次", 3 - loginTime), Color.Red)
                            loginTime += 1
                            If loginTime > 3 Then
                                Close()
                            End If
                        ' A user who is already logged in only gets a message box; the login state
                        ' is left unchanged.
                        Case "alreadylogin"
                            MsgBox("用户已登陆！", MsgBoxStyle.OkOnly, Functions.GetDisplayTitle())
                        Case Else
                            Exit Select
                    End Select
                    Exit Sub
                ' rlogin handles ok like login, but keeps the download flags, the user, group and
                ' vehicle lists, and the download status text as they are. Only isHasLogin,
                ' UserInfo, loginOk and the map form's contents are reset.
                Case "rlogin"
                    Select Case mySplit(1).ToLower(CultureInfo.CurrentCulture)
                        Case "ok"
                            Try
                                isHasLogin = True
                                Dim frmDispTmp As New ClassUserInfo
                                If Not (frmDispTmp.FromStr(mySplit, 3)) Then
                                    WriteStatus("登陆失败！" & frmDispTmp.UserName, Color.Blue)
                                    Exit Sub
                                End If
                                '在自动登陆时，ACK中不包括密码，将所有中密码一项设为登陆密码
                                frmDispTmp.UserPwd = Trim(UserLogonDialog.TextBoxPassword.Text)
                                UserInfo = frmDispTmp
                                loginOk = False
                                With FrmGisClientNew
                                    If Not .IsHandleCreated Then
                                        .ShowHint = DockState.Document
                                        .Show(DockPanelMain)
                                    End If
                                    WriteStatus("登陆成功！" & frmDispTmp.UserName, Color.Blue)
                                    .ClearAllVehicles()
                                    .ComboBoxVehicleList.Items.Clear()
                                    .DataGridViewDisp.Rows.Clear()
                                End With
                                Exit Sub
                            Catch ex As Exception
                                FrmGisClientNew.SystemLogWrite(ex.Message & "OK")
                                Exit Sub
                            End Try
                        Case "fail"
                            WriteStatus(String.Format("登陆失败！请检查用户名或密码！还有{0}次", 3 - loginTime), Color.Red)
                            loginTime += 1
                            If loginTime > 3 Then
                                Close()
                            End If
                        Case "alreadylogin"
                            MsgBox("用户已登陆！", MsgBoxStyle.OkOnly, Functions.GetDisplayTitle())
                        Case Else
                            Exit Select
                    End Select
                    Exit Sub
                Case "cmdgetip2ll"
                    ' Enum member names cannot start with a digit, so the sub-command number is
                    ' prefixed with an underscore before parsing; for example 1 becomes _1. An
                    ' unknown value makes Enum.Parse throw, which the outer handler swallows.
                    Dim subCmdType As EnumSubCmdType = [Enum].Parse(GetType(EnumSubCmdType), "_" & mySplit(1))
                    ' Field 2 must match an EnumACKResult member name exactly, because this Parse
                    ' overload does not ignore case.
                    Dim ackResult As EnumACKResult = [Enum].Parse(GetType(EnumACKResult), mySplit(2))
                    Select Case subCmdType
                        Case EnumSubCmdType._1
                            Select Case ackResult
                                Case EnumACKResult.acksuccess
                                    ' Field 3 is the longitude and field 4 the latitude, both
                                    ' converted by CDbl using the current culture.
                                    Dim lon As Double = CDbl(mySplit(3))
                                    Dim lat As Double = CDbl(mySplit(4))
                                    With My.Settings
                                        ' The map is centred only while no view has been saved.
                                        ' Setting appIsSaveView True makes later replies leave the
                                        ' current view alone, and the coordinates are stored as
                                        ' the saved centre.
                                        If Not .appIsSaveView Then
                                            Functions.MapCenter(lon, lat, FrmGisClientNew.GMapMain, True)
                                            .appCurrentLon = lon
                                            .appCurrentLa = lat
                                            .appIsSaveView = True
                                        End If
                                    End With
                                Case EnumACKResult.ackfail
                            End Select
                            Exit Sub
                    End Select
                ' The commands from here hand the split fields to their own routines, which read
                ' positions themselves; cmdllj, cmdzar, cmdpt, cmdln and cmdzone also receive the
                ' raw text.
                Case "vehiclelist"
                    CmdVehicleList(mySplit)
                    Exit Sub
                Case "cmdvehicle"
                    CmdVehicle(mySplit)
                    Exit Sub
                Case "cmdvreginfo"
                    CmdRegVehicleInfo(mySplit)
                    Exit Sub
                Case "cmdgroup"
                    CmdGroup(mySplit)
                    Exit Sub
                Case "cmddriver"
                    CmdDriver(mySplit)
                    Exit Sub
                Case "cmdllj"
                    CmdLiuLiangJi(mySplit, myRecStr)
                    Exit Sub
                Case "cmdreport"
                    CmdReport(mySplit)
                    Exit Sub
                Case "cmdmutidetailreport"
                    CmdMultiDetailReport(mySplit)
                    Exit Sub
                Case "cmdvehdisrep"
                    CmdVehicleDistanceReport(mySplit)
                    Exit Sub
                Case "cmdzar"
                    CmdZar(mySplit, myRecStr)
                    Exit Sub
                Case "cmdphorpt"
                    CmdPhoRpt(mySplit)
                    Exit Sub
                ' postquery needs at least three fields. The ID and text are stored on the dialog
                ' before it is shown modally, and a dialog that is already visible only has its
                ' values replaced.
                Case "postquery"
                    Try
                        If mySplit.Length >= 3 Then
                            With DialogRecMsg
                                .UiInfoID = CInt(mySplit(1))
                                .UiInfo = mySplit(2)
                                If Not .Visible Then
                                    DialogRecMsg.ShowDialog(Me)
                                End If
                            End With
                        End If
                        '					{1}:UiInfoID
                        '					{2}:UiInfo
                        Exit Sub
                    Catch ex As Exception
                        ' Failures are written to the application log at Critical level, tagged
                        ' with the command name; the other guarded branches follow the same
                        ' pattern.
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "postquery")
                        Exit Sub
                    End Try
                Case "cmduvlist"
                    'mySplit:
                    '    {1}:data_type    begin,user,vehicle,end
                    Select Case mySplit(1)
                        ' The user-vehicle download runs as begin, then user and vehicle records
                        ' in any mix, then end.
                        Case "begin"
                            ' begin starts the user manager's timer and empties UvManager. It then
                            ' seeds UvManager with the logged-in user and the current vehicle
                            ' table converted to a list, so the current user is the first entry
                            ' added.
                            FormUserManager.DisplayProcess("开始下载数据")
                            FormUserManager.StartTimer()
                            UvManager.Clear()
                            cmduvlistEnd = False
                            Dim uv As New ClassUserVehicle
                            uv.UserInfo = UserInfo
                            uv.VehicleInfoList = WindowsControlLibrary.ModuleGroupTree.ConvertHashtableToList(vehiclelist)
                            UvManager.Add(uv)
                        Case "end"
                            ' cmduvlistEnd makes the end step run once per download: a repeated
                            ' end is ignored until the next begin resets the flag.
                            If Not cmduvlistEnd Then
                                cmduvlistEnd = True
                                FormUserManager.DisplayProcess("下载数据完毕")
                                FormUserManager.UpdateUserManager()
                                FormUserManager.StopTimer()
                            End If

                        Case "user"
                            ' Each user record starts at field 3 and becomes a new UvManager entry
                            ' with no vehicles; its vehicles arrive in later records.
                            Dim newUserInfo As New ClassUserInfo

                            If Not newUserInfo.FromStr(mySplit, 3) Then
                                Console.WriteLine("user false")
                                Exit Sub
                            End If
                            Dim uv As New ClassUserVehicle
                            uv.UserInfo = newUserInfo
                            UvManager.Add(uv)

                        Case "vehicle"
                            ' Field 2 is the owning user's ID, and the vehicle record starts at
                            ' field 4; AddVehicleInUV attaches the vehicle to that user's entry.
                            Dim myuserid As Integer = CInt(mySplit(2))

                            Dim myvehicleinfo As New ClassVehicleInfo
                            If Not myvehicleinfo.FromStr(mySplit, 4) Then
                                Console.WriteLine("vehicle is false")
                                Exit Sub
                            End If

                            If myvehicleinfo Is Nothing Then
                                Console.WriteLine("nothing")
                                Exit Sub
                            End If
                            UvManager.AddVehicleInUV(myuserid, myvehicleinfo)

                            ' Every vehicle record also adds its group to GroupManager, built from
                            ' the vehicle's group name, ID and owner. Whether repeated groups are
                            ' merged is therefore up to GroupManager.Add.
                            Dim g As New ClassGroup
                            With g
                                .belongto = myvehicleinfo.BelongsTo
                                .GroupName = myvehicleinfo.groupName
                                .groupID = myvehicleinfo.GroupID
                            End With
                            GroupManager.Add(g)
                    End Select
                    Exit Sub

                Case "166"
                    ' The whole split message and the vehicle table go to the sort table form,
                    ' which reads its own positions.
                    FormSortTable.BatchSortTableInfo(mySplit, vehiclelist)
                    Exit Sub
                Case "cmdsorttable"
                    Dim cmdSortTableFlag As String = mySplit(1)
                    ' Only the end marker has an effect, re-sorting the sort table grid; begin and
                    ' list carry nothing handled here.
                    Select Case cmdSortTableFlag
                        Case "begin"
                            Exit Sub
                        Case "list"
                            Exit Sub
                        Case "end"
                            FormSortTable.SortDGVL()
                    End Select
                    Exit Sub
                Case "cmdgetright"
                    ' Fields 1 to 6 are six permission flags on the current user. CBool accepts
                    ' True or False and numeric text, with zero meaning False. A bad value throws
                    ' part-way through, leaving the earlier flags already changed.
                    With UserInfo
                        .AllowCut = CBool(mySplit(1))
                        .DelVehicle = CBool(mySplit(2))
                        .AddVehicle = CBool(mySplit(3))
                        .SetInterval = CBool(mySplit(4))
                        .ModifyIP = CBool(mySplit(5))
                        .ModifyId = CBool(mySplit(6))
                    End With
                    Exit Sub
                Case "cmduser"
                    CmdUser(mySplit)
                    Exit Sub
                Case "cmdoilom"
                    ' Fields 1 and 2 are read for every flag, so even a short reply needs both;
                    ' save also needs the vehicle serial in field 3.
                    Dim myFlag As String = mySplit(1)
                    Dim myResult As String = mySplit(2)
                    Dim myVno As String
                    Dim myVsn As Integer
                    Select Case myFlag
                        Case "save"
                            myVsn = CInt(mySplit(3))
                            ' The serial number is mapped to a vehicle number. An unknown serial
                            ' returns Nothing, and the reply is then dropped without a message.
                            myVno = WindowsControlLibrary.ModuleOther.GetVNoByVsn(myVsn, vehiclelist)
                            If myVno Is Nothing Then
                                Exit Sub
                            End If
                            Select Case myResult
                                Case "ok"
                                    MsgBox(myVno & "保存成功！", MsgBoxStyle.Information)
                                Case "fail"
                                    MsgBox(myVno & "保存失败！", MsgBoxStyle.Critical)
                            End Select
                        Case "list"
                            Select Case myResult
                                Case "ok"
                                    With FormOilOm
                                        Dim mysettings() As String
                                        .DataGridViewOilOm.Rows.Clear()
                                        ' Field 4 holds the settings as entries split by slash,
                                        ' each a pair split by asterisk. For example, a*1/b*2/
                                        ' gives the rows (a, 1) and (b, 2), and the empty piece
                                        ' after the trailing slash is skipped.
                                        mysettings = (mySplit(4)).Split(New Char() {"/"c})
                                        Dim myinsetting As String
                                        Dim myunitsetting() As String
                                        For Each myinsetting In mysettings
                                            If myinsetting.Length = 0 Then
                                                Continue For
                                            End If
                                            myunitsetting = myinsetting.Split(New Char() {"*"c})
                                            ' An entry without an asterisk has no second element,
                                            ' so indexing it throws; the outer handler then ends
                                            ' the loop with the rows added so far.
                                            .DataGridViewOilOm.Rows.Add(myunitsetting(0), myunitsetting(1))
                                        Next
                                    End With
                                Case "fail"
                                    ' A failed list reply only empties the grid, so no stale
                                    ' settings stay on screen.
                                    FormOilOm.DataGridViewOilOm.Rows.Clear()
                                Case Else
                                    Exit Select
                            End Select

                        Case Else
                            Exit Select
                    End Select
                    Exit Sub
                Case "cmdcomoilset"
                    Try
                        Dim myresult As String
                        Dim myflag As String
                        myflag = mySplit(1)
                        myresult = mySplit(2)
                        Select Case myflag

                            Case "save"
                                Dim myvno As String
                                Dim myvsn As Integer = CInt(mySplit(3))
                                myvno = WindowsControlLibrary.ModuleOther.GetVNoByVsn(myvsn, vehiclelist)
                                If myvno Is Nothing Then
                                    Exit Sub
                                End If
                                Select Case myresult
                                    Case "ok"
                                        MsgBox(myvno & "保存成功！", MsgBoxStyle.Information)
                                    Case "fail"
                                        MsgBox(myvno & "保存失败！", MsgBoxStyle.Critical)
                                End Select
                            Case "list"
                                Select Case myresult
                                    Case "ok"
                                        ' The six values are read in order from field 4: oil term,
                                        ' enabled, oil type, no-oil limit, full-oil limit and COM
                                        ' port. Each string is converted implicitly to its
                                        ' variable's type. DisplayComOil takes them in a different
                                        ' order, with enabled first.
                                        If mySplit.Length >= 9 Then
                                            With FormComOilSet
                                                Dim myOilTerm As Byte
                                                Dim myEnabled As Byte
                                                Dim myOilType As Integer
                                                Dim myNoOilLimit As Single
                                                Dim myFullOilLimit As Single
                                                Dim myComPort As Integer
                                                Dim myIndex As Integer = 4
                                                myOilTerm = mySplit(myIndex)
                                                myIndex += 1
                                                myEnabled = mySplit(myIndex)
                                                myIndex += 1
                                                myOilType = mySplit(myIndex)
                                                myIndex += 1
                                                myNoOilLimit = mySplit(myIndex)
                                                myIndex += 1
                                                myFullOilLimit = mySplit(myIndex)
                                                myIndex += 1
                                                myComPort = mySplit(myIndex)
                                                .DisplayComOil(myEnabled, myOilTerm, myNoOilLimit, myOilType, myFullOilLimit, myComPort)
                                            End With
                                        End If
                                    Case "fail"
                                        MsgBox("查看配置失败！", MsgBoxStyle.Critical, Functions.GetDisplayTitle())
                                End Select
                        End Select
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdcomoilset")
                    End Try
                    Exit Sub
                Case "cmddt"
                    CmdDistanceTIps(mySplit)
                    Exit Sub
                Case "cmdviewcenterinfo"
                    FrmCenterInfo.ViewCenterInfo(mySplit)
                    Exit Sub

                Case "cmdvtreport"
                    Try
                        ' The vehicle's emptyCostOil rate, converted to Int32, is the consumption
                        ' rate used by both formulas below.
                        Dim tmpOilTotal As Integer = Convert.ToInt32(WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(mySplit(1), vehiclelist).emptyCostOil)

                        If (Not FormReport.IsHandleCreated) Then
                            Exit Sub
                        End If
                        Dim tVno = mySplit(1)

                        Dim myVehicleInfo As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(tVno, vehiclelist)
                        If (myVehicleInfo Is Nothing) Then
                            Exit Sub
                        End If

                        ' After the vehicle number in field 1 come distance, time, oil, the limit
                        ' used by the mileage formula, and the oil change, in fields 2 to 6.
                        Dim myOilLimit As Single = mySplit(5)
                        Dim totalDistance As Single = mySplit(2)
                        Dim totalTime As Single = mySplit(3)
                        Dim totalOil As Single = mySplit(4)
                        Dim oilchange As Single = mySplit(6)

                        Dim totalcostOilinbymile As Single = 0
                        ' With appNormalOilReportByTime set, the expected oil is time times rate;
                        ' otherwise it is field 5 times rate over 100. For example, 250 with a
                        ' rate of 8 gives 20, shown as 20.000.
                        If My.Settings.appNormalOilReportByTime Then
                            totalcostOilinbymile = totalTime * tmpOilTotal
                        Else
                            totalcostOilinbymile = myOilLimit * tmpOilTotal / 100
                        End If
                        With FormReport
                            ' A vehicle already in the total grid is not added again, so a
                            ' duplicate reply does not create a second row.
                            If Not ModulePublicFunction.IsDataGridViewContainsRow(.DataGridViewTotal, tVno, "ColumnVnoTotal") Then
                                .DataGridViewTotal.Rows.Add(myVehicleInfo.groupName, tVno, totalDistance, totalTime, totalOil, myOilLimit, tmpOilTotal, totalcostOilinbymile.ToString("f3"), oilchange)
                            End If
                            .LabelProgress.Text = tVno & "统计完毕"
                            ' The download counts as finished when the grid holds one row per
                            ' vehicle checked in the position form; only then is the download
                            ' button enabled again.
                            If .DataGridViewTotal.RowCount = FrmPosition.GetCheckedCount Then
                                .LabelProgress.Text = "所有数据下载完成"
                                .ButtonDownLoad.Enabled = True
                            End If
                        End With

                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdvtreport")
                    End Try
                    Exit Sub
                Case "cmddayreport"
                    Try
                        ' Rows are ignored unless the extended report form has a window.
                        If (Not FormExtendReport.IsHandleCreated) Then
                            Exit Sub
                        End If
                        Dim myVno As String = mySplit(1)

                        ' Fields 2 to 10 are the sub-time, total distance, start and end times,
                        ' day distance, day count, day maximum speed, the total number of rows,
                        ' and this row's index.
                        Dim mySubTime As Single = CSng(mySplit(2))
                        Dim totalDistance As Single = CSng(mySplit(3))
                        Dim myStartTime As DateTime = CDate(mySplit(4))
                        Dim myEndTime As DateTime = CDate(mySplit(5))
                        Dim dayDistance As Single = CSng(mySplit(6))
                        Dim dayAccout As Integer = CInt(mySplit(7))

                        Dim dayMaxSpeed As Integer = CInt(mySplit(8))
                        Dim tmpOilTotal As Integer = Convert.ToInt32(WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(mySplit(1), vehiclelist).emptyCostOil)

                        ' Oil is estimated from distance at the vehicle's rate per 100; for
                        ' example, 350 with a rate of 10 gives 35.
                        Dim totalOil As Single = totalDistance * tmpOilTotal / 100

                        Dim myTotal As Integer = CInt(mySplit(9))
                        Dim myIndex As Integer = CInt(mySplit(10))

                        'ClassDayReportBasic
                        Dim DRBasic As New ClassDayReportBasic
                        With DRBasic
                            .dayAcccount = dayAccout
                            .dayDistance = dayDistance
                            .dayMaxSpeed = dayMaxSpeed
                            .endTime = myEndTime
                            .startTime = myStartTime
                            .SubTime = mySubTime
                            .totalDistance = totalDistance
                            .totalOil = totalOil
                            .Index = myIndex
                        End With

                        '将单行类型插入到队列中
                        Dim vnoIndex As Integer = IsContainsDailyReport(myVno)
                        ' IsContainsDailyReport returns -1 when the vehicle has no entry yet, and
                        ' a new entry holding this row is then created. Otherwise the row is
                        ' appended only if IsContainsDailyReportBasic does not find it, so resent
                        ' rows are dropped.
                        If vnoIndex = -1 Then
                            Dim drvehicle As New ClassDayreport
                            drvehicle.Vno = myVno
                            drvehicle.DRBasicList.Add(DRBasic)
                            dayLyReportList.Add(drvehicle)
                        Else
                            Dim VnoDSIndex As Integer = IsContainsDailyReportBasic(dayLyReportList.Item(vnoIndex).DRBasicList, DRBasic)
                            If VnoDSIndex = -1 Then
                                dayLyReportList.Item(vnoIndex).DRBasicList.Add(DRBasic)
                            End If
                        End If
                        ' The progress text and BatchDailyReportOk run after every row, using the
                        ' row total from field 9, and not only when cmddayreportok arrives.
                        FormMutiReport.LabelProgress.Text = String.Format("正在统计{0}，共{1}，当前为{2}", myVno, myTotal, myIndex)
                        BatchDailyReportOk(myVno, myTotal)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "CMDDAYREPORT")
                    End Try
                    Exit Sub
                Case "cmddayreportok"
                    ' The explicit completion reply carries the vehicle in field 1 and the total
                    ' in field 2.
                    Dim myVno As String = mySplit(1)
                    Dim myTotal As Integer = CInt(mySplit(2))
                    BatchDailyReportOk(myVno, myTotal)
                    Exit Sub
                Case "vehicletrack"
                    ' Track points need at least eight fields and are kept only while trAckFlagIn
                    ' is track; in other modes they are discarded.
                    If mySplit.Length < 8 Then
                        Return
                    End If
                    Select Case trAckFlagIn
                        Case "track"
                            Dim mymsg As New ClassSendMsg
                            ' The point is parsed from field 1, and its receive time is copied
                            ' into SystemTime.
                            If Not mymsg.FromStr(mySplit, 1) Then
                                Return
                            End If
                            mymsg.SystemTime = mymsg.MyRecDate

                            ' TrAckInfo is keyed by receive time, so when two points share a time
                            ' only the first is kept.
                            If Not TrAckInfo.ContainsKey(mymsg.MyRecDate) Then
                                TrAckInfo.Add(mymsg.MyRecDate, mymsg)
                            End If
                            ' The progress label is updated every 100 stored points. If the track
                            ' window does not exist the method returns, but the point has already
                            ' been stored.
                            If TrAckInfo.Count Mod 100 = 0 Then
                                With FrmTrack
                                    If Not .IsHandleCreated Then
                                        Exit Sub
                                    End If
                                    .ToolStripLabelProcess.Text = "正在接收数据" & TrAckInfo.Count
                                End With
                            End If
                    End Select
                    Exit Sub
                Case "vehicletrackok"
                    ' trackInfoOk lets completion run once; a repeated completion reply is ignored
                    ' until the flag is cleared again.
                    If trackInfoOk Then
                        Exit Sub
                    End If
                    trackInfoOk = True
                    Select Case trAckFlagIn
                        Case "track"
                            If Not FrmTrack.IsHandleCreated Then
                                Exit Sub
                            End If
                            ' An empty download still calls HasDownLoadOK before the no-data
                            ' message is shown.
                            If TrAckInfo.Count = 0 Then
                                FrmTrack.HasDownLoadOK()
                                MsgBox(My.Resources.strNoDataFound, MsgBoxStyle.Information, My.Resources.strAppTitle)
                                Exit Sub
                            End If
                            ' The dictionary is copied into a list of pairs, sorted with
                            ' CompareClassPosition and reduced to its values, so the track form
                            ' receives the points in that comparer's order rather than dictionary
                            ' order.
                            Dim sortedlist As List(Of KeyValuePair(Of System.DateTime, ClassSendMsg)) = New List(Of KeyValuePair(Of System.DateTime, ClassSendMsg))(TrAckInfo)
                            sortedlist.Sort(AddressOf CompareClassPosition)

                            Dim newsortedlist As New List(Of ClassSendMsg)

                            For Each entry As KeyValuePair(Of System.DateTime, ClassSendMsg) In sortedlist
                                newsortedlist.Add(entry.Value)
                            Next
                            FrmTrack.TrackAdd(newsortedlist)
                            FrmTrack.ToolStripLabelProcess.Text = "轨迹数据下载完毕"
                            Exit Sub
                        Case "cmdreport"
                            If Not FormReport.IsHandleCreated Then
                                Exit Sub
                            End If
                            If TrAckInfo.Count = 0 Then
                                FormReport.LabelProgress.Text = "没有数据"
                                Exit Sub
                            End If
                            Dim sortedlist As List(Of KeyValuePair(Of System.DateTime, ClassSendMsg)) = New List(Of KeyValuePair(Of System.DateTime, ClassSendMsg))(TrAckInfo)
                            sortedlist.Sort(AddressOf CompareClassPosition)
                    End Select
                    Exit Sub
                Case "cmdoflc"
                    '  {1}:  begin,list,end
                    '  {3}:  total_number
                    Dim offlineFlag As String = mySplit(1)
                    ' Field 3, the expected total, is parsed for every flag, so begin and end
                    ' replies also need it.
                    Dim offlineTotal As Integer = CInt(mySplit(3))
                    Select Case offlineFlag
                        Case "begin"
                            offlineCarList.Clear()
                        Case "list"
                            Dim offlineMsg As New ClassSendMsg
                            If offlineMsg.FromStr(mySplit, 4) Then
                                ' List records are parsed from field 4 and keyed by MyRemotePort;
                                ' when a key repeats, the first record is kept.
                                If Not offlineCarList.ContainsKey(offlineMsg.MyRemotePort) Then
                                    offlineCarList.Add(offlineMsg.MyRemotePort, offlineMsg)
                                End If
                            End If
                        Case "end"
                            ' The batch reaches the map form only when its count matches the
                            ' total. Otherwise it stays in offlineCarList until the next begin
                            ' clears it.
                            If offlineCarList.Count = offlineTotal Then
                                FrmGisClientNew.AddOfflineCar(offlineCarList)
                                offlineCarList.Clear()
                            End If
                    End Select
                    Exit Sub
                Case "cmdqueryaddr"
                    '  {1}:  begin,list,end
                    Dim addrFlag As String = mySplit(1)
                    ' Field 3 is read for every flag, but only begin uses it: it is deserialized
                    ' into a list of tips, which is passed to the map form when the result is not
                    ' Nothing.
                    Dim addrData As String = mySplit(3)
                    Select Case addrFlag
                        Case "begin"
                            Dim jsonHelper As New ClassJSONHelper
                            Dim tipList As New List(Of NetLibrary.GaoDe.ClassGaoDeTip)
                            tipList = jsonHelper.JsonDeserializerUzipNoUrl(Of List(Of NetLibrary.GaoDe.ClassGaoDeTip))(addrData, tipList)
                            If tipList IsNot Nothing Then
                                FrmGisClientNew.DoAddAddrManagerInvoke(tipList)
                            End If
                        Case "list"
                        Case "end"
                    End Select
                    Exit Sub
                Case "cmdalert"
                    CmdAlert(mySplit)
                    Exit Sub
                Case "cmdipt"
                    Try
                        ' Field 2 is the terminal ID. If no vehicle matches, reading VehicleNO
                        ' throws, and the local handler logs the exception instead of showing the
                        ' message.
                        Dim terminalId As String = mySplit(2)
                        Dim vehicleInfo As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByTId(terminalId, vehiclelist)
                        Dim msgTip As String = String.Format("{0}信息点保存成功", vehicleInfo.VehicleNO)
                        WriteLog(msgTip)
                        MsgBox(msgTip)
                        Exit Sub
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdipt")
                        Exit Sub
                    End Try
                Case "cmdoffdl"
                    Try
                        ' Field 2 is logged as given for begin, end and error, but list reads it
                        ' as a vehicle serial number and maps it to the vehicle number.
                        Dim myflag As String = mySplit(1)
                        Dim rVno As String = mySplit(2)
                        Select Case myflag
                            Case "begin"
                                FrmGisClientNew.SystemLogWrite(String.Format("开始下载{0}离线信息", rVno))
                                offLineList.Clear()
                            Case "list"
                                FrmGisClientNew.SystemLogWrite(String.Format("正在下载{0}离线信息", rVno))
                                Dim myOff As New ClassOffline

                                ' Records whose serial matches no vehicle are skipped. The others
                                ' are built by GetClassOfflineFromStr using the user's
                                ' BatchGpsLiXian setting, and the vehicle number is set
                                ' afterwards.
                                rVno = GetVNoByVsn(CInt(mySplit(2)), vehiclelist)
                                If rVno IsNot Nothing Then
                                    myOff = ModuleBatchAlert.GetClassOfflineFromStr(mySplit, UserInfo.BatchGpsLiXian, rVno)
                                    myOff.Vno = rVno
                                    offLineList.Add(myOff)
                                End If
                            Case "end"
                                FrmGisClientNew.SystemLogWrite(String.Format("完成下载{0}离线信息", rVno))
                                ' end passes the collected list and the same BatchGpsLiXian
                                ' setting to the map form's offline log. The list is not cleared
                                ' here, only by the next begin.
                                FrmGisClientNew.GpsOfflineLogWrite(offLineList, UserInfo.BatchGpsLiXian)
                            Case "error"
                                FrmGisClientNew.SystemLogWrite(String.Format("下载{0}离线信息失败", rVno))
                            Case Else
                                Exit Select
                        End Select

                    Catch ex As Exception
                        FrmGisClientNew.SystemLogWrite(ex.Message)
                        Exit Sub
                    End Try
                    Exit Sub
                Case "cmdtangci"
                    CmdTangCi(mySplit)
                    Exit Sub
                Case "cmdpasshere"
                    ' A pass-here row is added only while the form is visible; replies that arrive
                    ' while it is hidden are lost.
                    With FrmPassHere
                        If .Visible Then
                            .DataGridViewPassHere.Rows.Add(mySplit(1))
                        End If
                    End With
                    Exit Sub
                Case "cmdpass"
                    Dim flag As String = mySplit(1)
                    With FrmPassHere
                        Select Case flag
                            Case "begin"
                                .ToolStripStatusLabelPassHere.Text = "开始查询..."
                            ' List records are shown only while the form is visible. Fields 2 to 5
                            ' give the vehicle number, GPS time, longitude and latitude, and the
                            ' remainder from field 6 is parsed as a message for speed and heading.
                            Case "list"
                                If .Visible Then
                                    Dim myVno As String = mySplit(2)
                                    Dim myGPSTime As DateTime = CDate(mySplit(3))
                                    Dim myLng As Single = CSng(mySplit(4))
                                    Dim myLat As Single = CSng(mySplit(5))
                                    ' The coordinates are passed through CorrectLngLat for the
                                    ' Google map before they are shown to five decimals.
                                    NetLibrary.Mapx.ModuleMapx.CorrectLngLat(NetLibrary.Mapx.EnumIsGoogleMap.GoogleMap, myLng, myLat)

                                    Using myMsg As New ClassSendMsg
                                        If Not myMsg.FromStr(mySplit, 6) Then
                                            Exit Sub
                                        End If
                                        Dim mytmpVehicleInfo As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVno(myVno, vehiclelist)
                                        If mytmpVehicleInfo IsNot Nothing Then
                                            ' The fourth column is left empty, and the heading is
                                            ' turned into direction text by GetFangXiang; vehicles
                                            ' not in the table are skipped.
                                            .DataGridViewPassHere.Rows.Add(mytmpVehicleInfo.groupName, myVno, myMsg.MyRecSpeed, "", myGPSTime, NetLibrary.ModuleConvert.GetFangXiang(myMsg.MyRecAngel), myLng.ToString("f5"), myLat.ToString("f5"), mytmpVehicleInfo.TId)
                                        End If
                                    End Using
                                End If

                            ' end and error both enable the two buttons again, but only end calls
                            ' GetAddr.
                            Case "end"
                                .ToolStripStatusLabelPassHere.Text = "查询结束..."
                                .ButtonPassHereOk.Enabled = True
                                .ButtonSelect.Enabled = True
                                FrmPassHere.GetAddr()
                            Case "error"
                                .ToolStripStatusLabelPassHere.Text = "查询出错..."
                                .ButtonPassHereOk.Enabled = True
                                .ButtonSelect.Enabled = True
                            Case Else
                                Exit Select
                        End Select
                    End With
                    Exit Sub
                Case "cmdoilreportbegin"
                    ' begin empties the buffer and reopens reception by clearing oilRecOver.
                    extendInfo.Clear()
                    oilRecOver = False
                    Exit Sub
                Case "cmdoilreport"
                    Try
                        ' Once oilRecOver is set, further rows are ignored until the next begin.
                        If oilRecOver Then
                            Exit Sub
                        End If
                        If mySplit.Length <= 7 Then
                            Exit Sub
                        End If
                        ' Field 7 is the expected row total and is re-read from every row; the
                        ' record's own fields surround it, running from field 1 to field 12.
                        oilTotal = CInt(mySplit(7))
                        Dim myExtendInfoData As New ClassSendMsg
                        With myExtendInfoData
                            .Vno = mySplit(1)
                            .Oil = CSng(mySplit(2))
                            .Distance = CDbl(mySplit(3))
                            .temp = CSng(mySplit(4))
                            .SystemTime = CDate(mySplit(5))
                            .altitude = CUShort(mySplit(6))
                            .MyRecLongtitude = CSng(mySplit(8))
                            .MyRecLatitude = CSng(mySplit(9))
                            .MyRecSpeed = CByte(mySplit(10))
                            .MyRecAngel = CShort(mySplit(11))
                            .IsPowerOn = CByte(mySplit(12))
                        End With
                        ' Duplicates found by IsContainsExtendInfo are not stored, so the count
                        ' grows only for new rows.
                        If Not IsContainsExtendInfo(myExtendInfoData, True) Then
                            extendInfo.Add(myExtendInfoData)
                        End If

                        ' Below the total, the bar moves whenever Count - 1 is a multiple of 1000,
                        ' that is at counts 1, 1001, 2001 and so on. With a total of 5000 and a
                        ' count of 1001 it shows 20, and reaching the total sets it to 100.
                        If extendInfo.Count - 1 < oilTotal - 1 Then
                            If (extendInfo.Count - 1) Mod 1000 = 0 Then
                                FormOilReport.ProgressBarDownload.Value = (extendInfo.Count - 1) / oilTotal * 100

                            End If
                        ElseIf extendInfo.Count = oilTotal Then
                            FormOilReport.ProgressBarDownload.Value = extendInfo.Count / oilTotal * 100
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "oil")
                    End Try

                    Exit Sub
                Case "cmdoilreportok"
                    ' The completion reply lets BatchOilReport process whatever has been collected
                    ' in extendInfo.
                    BatchOilReport()
                    Exit Sub
                Case "cmdoprlog"
                    ' Field 1 is the time and field 2 the log text.
                    FrmGisClientNew.CmdLogWriteDoInvokeOnly(mySplit(2), CDate(mySplit(1)))
                    Exit Sub
                Case "cmdoprlognew"
                    Try
                        Dim flag As String = mySplit(1)
                        Dim logName As String = mySplit(2)
                        Select Case flag
                            Case "begin"
                                FrmGisClientNew.CmdLogWriteDoInvokeOnly(logName & "操作日志开始下载", Now)
                            Case "list"
                                ' List records carry the time in field 2 and the text in field 3,
                                ' while begin and end are stamped with the current time.
                                FrmGisClientNew.CmdLogWriteDoInvokeOnly(mySplit(3), CDate(mySplit(2)))
                            Case "end"
                                FrmGisClientNew.CmdLogWriteDoInvokeOnly(logName & "操作日志下载完成", Now)
                            Case Else
                                Exit Select
                        End Select
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdoprlognew")
                    End Try
                    Exit Sub
                Case "cmdmsgs"
                    Try
                        Dim flag As String = mySplit(1)
                        Dim logName As String = mySplit(2)
                        Select Case flag
                            Case "begin"
                                FrmGisClientNew.CmdLogWriteDoInvokeOnly(logName & "消息开始下载", Now)
                            Case "list"
                                ' The array holds every field from index 2 on: an upper bound of
                                ' Length - 3 gives Length - 2 elements. With six fields, indexes 2
                                ' to 5 become four elements.
                                Dim str(mySplit.Length - 3) As String
                                Array.Copy(mySplit, 2, str, 0, mySplit.Length - 2)
                                FrmGisClientNew.CmdRecMsg(str)
                            Case "end"
                                FrmGisClientNew.CmdLogWriteDoInvokeOnly(logName & "消息下载完成", Now)
                            Case Else
                                Exit Select
                        End Select
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdoprlognew")
                    End Try
                    Exit Sub
                Case "cmdchangepwd"
                    Select Case mySplit(1).ToLower(CultureInfo.CurrentCulture)
                        Case "ok"
                            MsgBox("密码修改成功", MsgBoxStyle.Information, Functions.GetDisplayTitle())
                        Case "fail"
                            MsgBox("密码修改失败", MsgBoxStyle.Critical, Functions.GetDisplayTitle())
                        Case Else
                            Exit Select
                    End Select
                    Exit Sub
                Case "cmdchangename"
                    Select Case mySplit(1).ToLower(CultureInfo.CurrentCulture)
                        Case "ok"
                            MsgBox("用户名修改成功", MsgBoxStyle.Information, Functions.GetDisplayTitle())
                        Case "fail"
                            MsgBox("用户名修改失败", MsgBoxStyle.Critical, Functions.GetDisplayTitle())
                        Case Else
                            Exit Select
                    End Select
                    Exit Sub

                Case "cmdpt"
                    CmdPt(mySplit, myRecStr)
                    Exit Sub
                Case "cmdln"
                    CmdLn(mySplit, myRecStr)
                    Exit Sub
                Case "cmdzone"
                    CmdZone(mySplit, myRecStr)
                    Exit Sub
                Case "cmdcorrecttime"
                    Dim dealFlag As String = mySplit(1)
                    Dim myResult As String = mySplit(2)
                    ' Only list records are handled.
                    Select Case dealFlag

                        Case "list"

                            ' The work-day record starts at field 3. Its day index is set on the
                            ' worksheet before FromBytesString decodes the data, and the control
                            ' is updated only if decoding succeeds.
                            Dim cwd As New ClassWorkDaySet
                            Dim myRet As Boolean = cwd.FromStr(mySplit, 3)
                            If Not myRet Then
                                Exit Sub
                            End If
                            Dim ws As New WindowsControlLibrary.TerminalWorkSheet.ClassTerminalWorkSheet
                            ws.WorkDayIndex = cwd.workDay
                            myRet = ws.FromBytesString(cwd.data)
                            If myRet Then
                                FrmVehicleCtrl.UserControlWorkSheet.SetWorkDayData(ws)
                            End If

                    End Select
                    Exit Sub
                Case "cmdtransdata"
                    Dim flag As String = mySplit(1)
                    Dim result As String = mySplit(2)
                    Select Case flag
                        Case "begin"
                            ' begin empties TransDataManager, list adds one record from field 3,
                            ' and end hands the whole list to the form; field 2 is shown as the
                            ' status suffix in each step.
                            TransDataManager.Clear()
                            FormTransData.DisplayStatus("开始下载" & result)
                        Case "list"
                            Dim td As New ClassTransData
                            td.FromStr(mySplit(3))
                            If td IsNot Nothing Then
                                TransDataManager.Add(td)
                            End If
                            FormTransData.DisplayStatus("正在下载" & result)
                        Case "end"
                            FormTransData.AddData(TransDataManager.GetList())
                            FormTransData.DisplayStatus("下载完成" & result)
                    End Select
                    Exit Sub
                Case "cmdvmas"
                    Dim flag As String = mySplit(1)
                    Dim msgTV As String = mySplit(2)
                    ' Field 3 is the object type as a number; it is cast to EnumMapxObjectType and
                    ' turned into display text by plzManager.
                    Dim myShowType As WindowsControlLibrary.Mapx.EnumMapxObjectType = CType(CInt(mySplit(3)), WindowsControlLibrary.Mapx.EnumMapxObjectType)
                    Dim myShowTypeStr As String = plzManager.GetShowTypeStr(myShowType)
                    Dim msgTip As String = String.Empty
                    Select Case flag
                        ' Only a successful save updates plzManager, for the vehicle whose serial
                        ' is field 4; an unknown serial only skips that update.
                        Case "ok"
                            msgTip = String.Format("{0}设置保存成功,{1}", myShowTypeStr, msgTV)
                            Dim vhinfo As ClassVehicleInfo = GetVehicleInfoByVsn(CInt(mySplit(4)), vehiclelist)
                            If vhinfo IsNot Nothing Then
                                plzManager.UPdate(vhinfo.TId, myShowType, msgTV)
                            End If
                        Case "fail"
                            msgTip = String.Format("{0}设置保存失败,{1}", myShowTypeStr, msgTV)
                        Case "deleteok"
                            msgTip = String.Format("{0}设置移除成功,{1}", myShowTypeStr, msgTV)
                        Case "deletefail"
                            msgTip = String.Format("{0}设置移除失败,{1}", myShowTypeStr, msgTV)
                    End Select
                    ' Every outcome is logged with WritePLZLog, and an unrecognised flag logs an
                    ' empty tip.
                    WritePLZLog(msgTip, myShowType)
                    Exit Sub
                Case "cmdvmassql"
                    CmdVmassql(mySplit)
                    Exit Sub
                Case "cmdlookphoto"
                    Try
                        ' A photo reply needs four fields: the label in field 1, the time in field
                        ' 2 (parsed with provider), and the image in field 3 as hexadecimal byte
                        ' values joined by hyphens.
                        If mySplit.Length < 4 Then
                            Exit Sub
                        End If
                        Dim myContainers() As String = mySplit(3).Split(New Char() {"-"c})
                        ' The byte array is sized by the number of tokens, and each token is read
                        ' with base 16.
                        Dim myPhotoContents(myContainers.Length - 1) As Byte
                        For iTmp As Integer = 1 To myContainers.Length - 1
                            myPhotoContents(iTmp - 1) = Convert.ToByte(myContainers(iTmp - 1), 16)
                        Next
                        ' The photo form is docked as a document the first time, when it has no
                        ' window handle yet.
                        With FrmPhoto
                            If Not .IsHandleCreated Then
                                .ShowHint = DockState.Document
                                .Show(DockPanelMain)
                            End If
                        End With

                        FrmPhoto.ShowPhoto(myPhotoContents, mySplit(1), Convert.ToDateTime(mySplit(2), provider), 0)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "cmdlookphoto")
                    End Try
                    Exit Sub
                Case "cmdlookphotook"
                    FrmPhoto.LabelProcess.Text = "下载完毕！"
                    Exit Sub
                Case "125"
                    ' The image is in field 2 and the terminal ID in field 3. Replies from unknown
                    ' terminals are dropped, and the photo is stamped with the current time.
                    If mySplit.Length < 4 Then
                        Exit Sub
                    End If
                    Dim myVehicleInfo As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByTId(mySplit(3), vehiclelist)
                    If myVehicleInfo Is Nothing Then
                        Exit Sub
                    End If
                    Dim myContainers() As String = mySplit(2).Split(New Char() {"-"c})
                    Dim myPhotoContents(myContainers.Length - 1) As Byte
                    For iTmp As Integer = 1 To myContainers.Length - 1
                        myPhotoContents(iTmp - 1) = Convert.ToByte(myContainers(iTmp), 16)
                    Next
                    FrmPhoto.ShowPhoto(myPhotoContents, myVehicleInfo.VehicleNO, Now, 0)
                    Exit Sub

                ' These replies only log that a command reached the terminal in field 1. The
                ' vehicle number can be Nothing here, which & joins as empty text, so the log
                ' entry is still written.
                Case "cmdphoneset"
                    FrmGisClientNew.CmdLogWrite("车辆" & WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist) & "设置打入打出命令已发送")
                    Exit Sub
                Case "cmdoilalert"
                    FrmGisClientNew.CmdLogWrite("车辆" & WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist) & "设置耗油命令已发送")
                    Exit Sub
                Case "cmdchalert"
                    FrmGisClientNew.CmdLogWrite("车辆" & WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist) & "设置门限报警命令已发送")
                    Exit Sub
                Case "144"
                    Using msg As New ClassSendMsg
                        ' The message is parsed from the full field list, and MyRecInterval
                        ' carries the COM control type. Its ToString gives the member name, or the
                        ' number for an undefined value.
                        If Not msg.FromStr(mySplit) Then
                            Exit Sub
                        End If
                        Dim comType As EnumComControlType = CByte(msg.MyRecInterval)
                        FrmGisClientNew.CmdLogWrite(String.Format("车辆{0}设置串口{1}命令已发送", WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist), comType.ToString()))
                    End Using
                    Exit Sub
                Case "142"
                    Using msg As New ClassSendMsg
                        If Not msg.FromStr(mySplit) Then
                            Exit Sub
                        End If
                        ' The vehicle comes from the message's terminal ID, and the driver from
                        ' the card number held in MyRemoteHostIP. If either is missing the branch
                        ' ends; otherwise a work-log row is added with the current time and
                        ' MyRecBytesTotal as the state.
                        Dim tVehicle As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByTId(msg.MyTerminalID, vehiclelist)
                        If tVehicle Is Nothing Then
                            Exit Sub
                        End If
                        Dim tdriver As ClassDriver = DriverManager.GetDriverByDriverCard(msg.MyRemoteHostIP)
                        If tdriver Is Nothing Then
                            Exit Sub
                        End If
                        '添加到列表中
                        FrmGisClientNew.AddDataGridviewDWL(tdriver.DriverName, tVehicle.VehicleNO, Now, CByte(msg.MyRecBytesTotal))
                    End Using
                    Exit Sub
                Case "cmddrlog"
                    Dim flag As String = mySplit(1)
                    ' Field 2 is parsed as an EnumACKResult for every flag, so begin and end
                    ' replies also need a valid value there.
                    Dim myResult As EnumACKResult = [Enum].Parse(GetType(EnumACKResult), mySplit(2))
                    Select Case flag
                        Case "begin"

                        Case "list"
                            Select Case myResult
                                Case EnumACKResult.acksuccess
                                    Dim myDWorK As New ClassDriverWorkLog
                                    ' Successful records are parsed from field 4. A failed parse
                                    ' leaves only the inner Select, so the message is still
                                    ' written to the application log below.
                                    If Not myDWorK.FromString(mySplit, 4) Then
                                        Exit Select
                                    End If
                                    FrmGisClientNew.AddDataGridviewDWL(myDWorK.DriverName, myDWorK.VehicleNo, myDWorK.createDate, myDWorK.workState)
                                Case EnumACKResult.ackfail
                                    WriteLog("下载失败")
                            End Select
                        Case "end"
                    End Select
                    '收到司机上下班记录
                    My.Application.Log.WriteEntry(myRecStr)
                    Exit Sub
                Case "advinfo"
                    Dim mystr As String = mySplit(1)
                    ' A comma would split the field, so the text arrives with three slashes for
                    ' each comma and asterisks for semicolons; both are restored before the text
                    ' is saved to settings.
                    mystr = mystr.Replace("///", ",")
                    mystr = mystr.Replace("*", ";")
                    My.Settings.appAdvStr = mystr
                    Exit Sub
                Case "cmddistance"
                    ' From here on, each reply maps the terminal in field 1 to a vehicle number
                    ' and, when one is found, logs a fixed text to the map form's command log;
                    ' unknown terminals are dropped.
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置/查询里程命令已发送")
                    Exit Sub
                Case "149"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置一键导航命令已发送")
                    Exit Sub
                Case "148"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置拐点命令已发送")
                    Exit Sub
                Case "cmdledalertok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "LED报警命令已发送")
                    Exit Sub
                Case "cmdmodeselect"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置传输模式命令已发送")
                    Exit Sub
                Case "cmdmsg"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "透明传输命令已发送")
                    Exit Sub
                Case "cmdaccalert"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "打开/关闭熄火报警命令已发送")
                    Exit Sub
                Case "cmdsleep"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "睡眠命令已发送")
                    Exit Sub
                Case "cmdlisten"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "监听命令已发送")
                    Exit Sub
                Case "cmdpositionsendok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "点名命令已发送")
                    Exit Sub
                Case "cmdpositionterminaloffline"
                    ' This branch has no Nothing check, so an unknown terminal is logged with an
                    ' empty vehicle number.
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "不在线")
                    Exit Sub
                Case "cmdqueryok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "查询命令已发送")
                    Exit Sub
                Case "cmdintervalok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置时间间隔命令已发送")
                    Exit Sub
                Case "cmdoverspeedok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置超速命令已发送")
                    Exit Sub
                Case "cmdsendmsgok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "下发短消息命令已发送")
                    Exit Sub
                Case "cmdcutok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "下发断电或通电命令已发送")
                    Exit Sub
                Case "cmdmodifymsgok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "修改短消息命令已发送")
                    Exit Sub
                Case "cmdmodifyidok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "修改车台ID命令已发送")
                    Exit Sub
                Case "cmdmodifyipok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "修改车台IP命令已发送")
                    Exit Sub
                Case "cmdcancelalertok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "取消报警命令已发送")
                    Exit Sub
                Case "cmdstopalertok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "停车超时报警命令已发送")
                    Exit Sub
                Case "cmdledopencloseok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "LED开关命令已发送")
                    Exit Sub
                Case "cmdledmsgboxdeleteok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "LED信箱删除命令已发送")
                    Exit Sub
                Case "cmdpositionsendanswer"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "点名信息已收到")
                    Exit Sub
                Case "cmdreset"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "复位成功发送")
                    Exit Sub
                Case "cmdzonedown"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "电子围栏成功发送")
                    Exit Sub
                Case "cmdgatewaynotsupport"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    ' The gateway's own text in field 2 follows the vehicle number directly, with
                    ' no separator.
                    FrmGisClientNew.CmdLogWrite(myVno & mySplit(2))
                    Exit Sub
                Case "cmdtakephoto"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "拍照成功发送")
                    Exit Sub
                Case "cmdatpset"
                    ' As with the phone and oil settings, there is no Nothing check, so an unknown
                    ' terminal still produces a log line.
                    FrmGisClientNew.CmdLogWrite("车辆" & WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist) & "设置自动拍照成功发送")
                    Exit Sub
                Case "cmdatpopen"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "打开自动拍照成功发送")
                    Exit Sub
                Case "cmdreadphoto"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "读照成功发送")
                    Exit Sub
                Case "cmdphotolight"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "调整亮度成功发送")
                    Exit Sub
                Case "cmdphotocontrast"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "调整对比度成功发送")

                    Exit Sub
                Case "cmdphotocolor"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "调整色度成功发送")
                    Exit Sub
                Case "cmdphototest"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "图像测试成功发送")
                    Exit Sub
                Case "cmdcompress"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "设置压缩格式成功发送")
                    Exit Sub
                Case "cmdledtimeok"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "LED时间校正命令发送成功")
                    Exit Sub
                Case "cmdjzarea"
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(mySplit(1), vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "位移报警命令发送成功")
                    Exit Sub
                Case "150"
                    ' Unlike the neighbouring replies, the terminal ID comes from the parsed
                    ' message rather than directly from field 1.
                    Dim msg As New ClassSendMsg
                    If Not msg.FromStr(mySplit) Then
                        Exit Sub
                    End If
                    Dim myVno As String = WindowsControlLibrary.ModuleOther.GetVNoByTid(msg.MyTerminalID, vehiclelist)
                    If myVno Is Nothing Then
                        Exit Sub
                    End If
                    FrmGisClientNew.CmdLogWrite("车辆" & myVno & "线路导航命令发送成功")
                    Exit Sub
                ' sync is accepted with no action, which also keeps it from reaching the
                ' forwarding branch below.
                Case "sync"

                Case Else

                    ' Any other command goes to the map form's DoRecStrByThread, but only while
                    ' loginOk is True; before that it is dropped.
                    If Not loginOk Then
                        Exit Sub
                    End If
                    FrmGisClientNew.DoRecStrByThread(mySplit)
                    Exit Sub

            End Select
        Catch ex As Exception
        End Try

    End Sub

End Class
