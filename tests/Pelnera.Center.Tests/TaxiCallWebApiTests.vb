Imports System.Reflection
Imports WebServices

''' <summary>
''' The taxi-call window's jobs on the program's own Web API (appDomain + /ws/wxopen/...), answered by the
''' WebServices stand-in started in this process on a copy of its data: the black list and denied vehicle
''' windows, the call records and their acceptance report, a call's voice file, and the near vehicles.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class TaxiCallWebApiTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun
    Private Shared webApi As StandInServer

    Public Sub New(run As PelneraRun)
        Me.run = run
        ' The tips of the address box come from the stand-in started for the whole test process; the Web API's own
        ' stand-in, started after it, keeps its lists in the copy of the shipped data where the center records its calls.
        PointAt(GetType(NetLibrary.GaoDe.ClassGaoDeTipsApi), "appGaoDeApiAddr")
        If webApi Is Nothing Then
            webApi = New StandInServer(StandInServer.FreePort(), PelneraRun.Center.WebDataDir)
            webApi.Start()
        End If
        ' The user's appDomain (read by the program as it starts) points at the stand-in.
        Pelnera.publicModule.serverUrl = webApi.BaseAddress
    End Sub

    Private Function Taxi() As Pelnera.FormTaxiCall
        Return run.OnUi(Function() Pelnera.My.Forms.FormTaxiCall)
    End Function

    Private Function Column(grid As DataGridView, ParamArray names As String()) As List(Of String)
        Return run.OnUi(Function() grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                            Select(Function(r) String.Join(" ", names.Select(Function(n) CStr(r.Cells(n).FormattedValue)))).ToList())
    End Function

    <Fact>
    Public Sub A1_OpeningTheWindowLoadsTheCentersBlackList()
        run.EnsureLoggedIn()
        ' A window opened by an earlier class asked another address: it opens anew, as on a start with this appDomain.
        run.OnUi(Sub() If Pelnera.My.Forms.FormTaxiCall.IsHandleCreated Then Pelnera.My.Forms.FormTaxiCall.Close())
        run.ClickMenu(Function(m) m.出租叫车管理ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormTaxiCall.IsContainsBlackPhone("13000000001") IsNot Nothing),
                    "black list: " & run.OnUi(Function() String.Join("|", Pelnera.My.Forms.FormTaxiCall.blackPhoneList.Select(Function(b) b.tel))))
    End Sub

    <Fact>
    Public Sub B1_APhoneIsBlackListedAndDeleted()
        Dim t = Taxi()
        t.BeginInvoke(Sub() t.YnButtonCallPhoneBlack.PerformClick())
        Dim black = run.WaitForm(Of Pelnera.FormCallPhoneBlack)()
        Try
            run.OnUi(Sub() black.YnButtonCreate.PerformClick())
            run.OnUi(Sub()
                         black.TextBoxPhone.Text = "13911112222"
                         black.TextBoxReason.Text = "乘客投诉"
                         black.YnButtonCreate.PerformClick()
                     End Sub)
            Assert.Equal({"13000000001 恶意叫车", "13911112222 乘客投诉"}, Column(black.YDataGridViewlist, "禁用电话", "禁用原因"))
            Assert.NotNull(run.OnUi(Function() t.IsContainsBlackPhone("13911112222")))
            ' A row clicked fills the phone box, which 删除 sends.
            run.OnUi(Sub()
                         black.TextBoxPhone.Text = "13911112222"
                         black.YnButtonDelete.PerformClick()
                     End Sub)
            Assert.Equal({"13000000001 恶意叫车"}, Column(black.YDataGridViewlist, "禁用电话", "禁用原因"))
        Finally
            run.OnUi(Sub() black.Close())
        End Try
    End Sub

    <Fact>
    Public Sub B2_AVehicleIsDeniedChangedAndDeleted()
        Dim t = Taxi()
        t.BeginInvoke(Sub() t.YnButtonCarBlack.PerformClick())
        Dim denied = run.WaitForm(Of Pelnera.FormVehicleDenied)()
        Try
            run.OnUi(Sub() denied.YnButtonAdd.PerformClick())
            run.OnUi(Sub()
                         denied.ComboBoxVehicleNo.SelectedIndex = denied.ComboBoxVehicleNo.FindStringExact("京A00002")
                         denied.TextBoxDenyReason.Text = "拒载乘客"
                         denied.YnButtonAdd.PerformClick()
                     End Sub)
            Assert.Equal({"京A00002 拒载乘客"}, Column(denied.YDataGridViewList, "禁用车辆", "禁用原因"))
            Assert.NotNull(run.OnUi(Function() t.IsContainsDeniedVehicle("京A00002")))
            run.OnUi(Sub() denied.YnButtonModify.PerformClick())
            run.OnUi(Sub()
                         denied.TextBoxDenyReason.Text = "多次拒载"
                         denied.YnButtonModify.PerformClick()
                     End Sub)
            Assert.Equal({"京A00002 多次拒载"}, Column(denied.YDataGridViewList, "禁用车辆", "禁用原因"))
            run.OnUi(Sub() denied.YnButtonDelete.PerformClick())
            Assert.Empty(Column(denied.YDataGridViewList, "禁用车辆"))
        Finally
            run.OnUi(Sub() denied.Close())
        End Try
    End Sub

    ''' <summary>叫车记录 of the period (2024-06-01 and 02 unless given), by the calling phone or by the accepting vehicle.</summary>
    Private Function QueryCalls(type As String, pick As Action(Of Pelnera.FormTaxiCall), Optional day As Date = #2024-06-01#, Optional days As Integer = 2) As List(Of String)
        Dim t = Taxi()
        run.OnUi(Sub()
                     t.YTabControlLogDetails.SelectedTab = t.TabPageCallLog
                     t.UserControlDateTimePickerCallLog.StartTime = day
                     t.UserControlDateTimePickerCallLog.EndTime = day.AddDays(days).AddSeconds(-1)
                     t.ComboBoxQueryLogType.SelectedItem = type
                     pick(t)
                     t.ButtonQuery.PerformClick()
                 End Sub)
        Return Column(t.YDataGridViewLog, "出租信息编号", "接单车牌号", "语音文件目录")
    End Function

    <Fact>
    Public Sub C1_TheCallRecordsOfThePeriodAreListedByPhoneAndByVehicle()
        Assert.Equal({"080512 京A00001 ", "091530 京A00002 "}, QueryCalls("叫车电话", Sub(t) t.TextBoxQueryLogContent.Text = "13912345678"))
        ' 查询 lies within the width of the docked window, where a user reaches it.
        Dim x = Taxi()
        Assert.InRange(run.OnUi(Function() x.RectangleToClient(x.ButtonQuery.RectangleToScreen(x.ButtonQuery.ClientRectangle)).Right), 0, run.OnUi(Function() x.ClientSize.Width))
        Assert.Equal({"080512 京A00001 ", "143020 京A00001 "},
                     QueryCalls("接单车牌号", Sub(t) t.ComboBoxVnoList.SelectedItem = t.ComboBoxVnoList.Items.Cast(Of WindowsControlLibrary.ClassVehicleInfo).First(Function(v) v.VehicleNO = "京A00001")))
    End Sub

    <Fact>
    Public Sub C2_TheAcceptanceReportCountsEachVehiclesCallsPerDay()
        Dim t = Taxi()
        run.OnUi(Sub()
                     t.YTabControlLogDetails.SelectedTab = t.TabPageAckReport
                     t.UserControlDateTimePickerAckReport.StartTime = New Date(2024, 6, 1)
                     t.UserControlDateTimePickerAckReport.EndTime = New Date(2024, 6, 2, 23, 59, 59)
                     t.YnButtonAckReport.PerformClick()
                 End Sub)
        Assert.Equal({"京A00001 1 2024/6/1 0:00:00", "京A00002 1 2024/6/1 0:00:00", "京A00003 1 2024/6/1 0:00:00", "京A00001 1 2024/6/2 0:00:00"},
                     Column(t.YDataGridViewAckReport, "接单车牌号", "接单数量", "报表日期"))
    End Sub

    <Fact>
    Public Sub C3_ACallsRecordingGoesUpAndComesBackFromItsRow()
        Dim t = Taxi()
        ' The voice box's hang-up hands the call's recording to BatchUploadVoiceFile on a worker thread.
        Dim name = "20240601080512-13912345678.wav"
        Dim wav = Path.Combine(Path.GetTempPath(), name)
        Dim bytes = Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray()
        File.WriteAllBytes(wav, bytes)
        ThreadPool.QueueUserWorkItem(AddressOf t.BatchUploadVoiceFile, New String() {"13912345678", "080512", wav})
        Assert.True(run.WaitUntil(Function() t.RichTextBoxLogs.Text.Contains("电话13912345678叫车编号080512的记录更新成功")), run.OnUi(Function() t.RichTextBoxLogs.Text))
        Assert.Equal({"080512 京A00001 " & name, "091530 京A00002 "}, QueryCalls("叫车电话", Sub(x) x.TextBoxQueryLogContent.Text = "13912345678"))

        ' A double-click on the row fetches the recording into recordFile\<phone>\ for 播放录音.
        Dim local = Path.Combine(Application.StartupPath, "recordFile", "13912345678", name)
        File.Delete(local)
        Try
            run.OnUi(Sub() GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                         Invoke(t.YDataGridViewLog, {New DataGridViewCellEventArgs(0, 0)}))
            Assert.True(File.Exists(local), local)
            Assert.Equal(bytes, File.ReadAllBytes(local))
        Finally
            File.Delete(local)
        End Try
    End Sub

    <Fact>
    Public Sub D1_OpenedOnANarrowMainWindowItListsAndTicksTheVehiclesNearTheChosenAddress()
        Dim size = run.OnUi(Function() run.Main.Size)
        run.OnUi(Sub()
                     Pelnera.My.Forms.FormTaxiCall.Close()
                     run.Main.WindowState = FormWindowState.Normal
                     run.Main.Size = New Drawing.Size(700, 500)
                 End Sub)
        Try
            run.ClickMenu(Function(m) m.出租叫车管理ToolStripMenuItem)
            Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormTaxiCall.YnButtonSearch.CanSelect), "the taxi-call window is not out")
            Dim t = Taxi()
            Pelnera.My.Settings.appSearchRadiusMax = "20000"
            run.OnUi(Sub()
                         t.ComboBoxAddr.Text = "天安门"
                         t.YnButtonSearch.PerformClick()
                     End Sub)
            Dim near = Function() t.CheckedListBoxSendList.CheckedItems.Cast(Of String).ToList()
            Assert.True(run.WaitUntil(Function() near().SequenceEqual({"京A00001", "京A00002", "京A00003"})), String.Join("|", run.OnUi(near)))
        Finally
            run.OnUi(Sub() run.Main.Size = size)
        End Try
    End Sub

    <Fact>
    Public Sub D2_ACallSentToTheNearVehiclesIsLoggedAndListedByItsPhone()
        Dim t = Taxi()
        run.OnUi(Sub() t.TextBoxPhoneNum.Text = "13911112222")
        t.BeginInvoke(Sub() t.YnButtonSendCall.PerformClick())
        Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
        ctrl.BeginInvoke(Sub() ctrl.ButtonParaQuery.PerformClick())
        Dim sent = Function() Text.RegularExpressions.Regex.Match(t.RichTextBoxLogs.Text, "电话13911112222叫车编号(\d+)的信息已发送").Groups(1).Value
        Assert.True(run.WaitUntil(Function() sent() <> ""), run.OnUi(Function() t.RichTextBoxLogs.Text))
        ' The center records the call as each vehicle's cmdtmsg reaches it; the Web API lists it by the phone.
        Dim listed = {run.OnUi(sent) & "  "}
        Assert.True(run.WaitUntil(Function() QueryCalls("叫车电话", Sub(x) x.TextBoxQueryLogContent.Text = "13911112222", Today, 1).SequenceEqual(listed) AndAlso
                                      Column(t.YDataGridViewLog, "乘车地点", "已发送车辆").SequenceEqual({"北京市东城区天安门 京A00001*京A00002*京A00003"})),
                    String.Join("|", Column(t.YDataGridViewLog, "出租信息编号", "乘车地点", "已发送车辆")))
    End Sub
End Class
