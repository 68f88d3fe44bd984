Imports WindowsControlLibrary
''' <summary>
''' 统计报表's 扩展统计, 精确统计 and 综合统计 as a user runs them against the service center stand-in:
''' each opens from its menu item, and its 下载数据 for two vehicles over the day of the stand-in's
''' positions fills its grid (and the chart the two last draw, the chart stand-in under Mono).
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class ReportChartTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Shows the chooser's vehicles checked when their plate is one of those given, and presses its 下载.</summary>
    Private Sub Download(chooser As Pelnera.FrmPosition, ParamArray plates() As String)
        run.OnUi(Sub()
                     Dim nodes As New Stack(Of TreeNode)(chooser.TreeViewVehicleList.Nodes.Cast(Of TreeNode))
                     Do While nodes.Count > 0
                         Dim n As TreeNode = nodes.Pop()
                         n.Checked = plates.Contains(n.Text)
                         For Each c As TreeNode In n.Nodes
                             nodes.Push(c)
                         Next
                     Loop
                     chooser.ButtonDownLoad.PerformClick()
                 End Sub)
    End Sub

    <Fact>
    Public Sub A_TheExtendReportListsEachChosenVehiclesDays()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.扩展统计ToolStripMenuItem1)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormExtendReport.DockPanel IsNot Nothing), "FormExtendReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormExtendReport)
        ' admin holds the right of the extend report (bit 21 of the user's rights).
        Assert.True(run.OnUi(Function() report.ButtonDownLoad.Enabled))
        run.OnUi(Sub()
                     report.UserControlDateTimePickerExtendReport.StartTime = #2024-06-01 00:00:00#
                     report.UserControlDateTimePickerExtendReport.EndTime = #2024-06-01 23:59:00#
                     report.ButtonDownLoad.PerformClick()
                 End Sub)
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        ' With no vehicle chosen 下载 is refused: nothing goes out (a download is written to the command log).
        Dim sent = Function() run.CommandLog().Where(Function(l) l.Contains("报表数据下载:")).Count()
        Dim before As Integer = sent()
        Download(chooser)
        Assert.Equal(before, sent())
        Download(chooser, "京A00001", "京A00002")
        Dim rows = Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ColumnVnoTotal").Value) & "/" & CDate(r.Cells("ColumnStartTime").Value).ToString("yyyy-MM-dd HH:mm")).OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
        Assert.True(run.WaitUntil(Function() rows().SequenceEqual({"京A00001/2024-06-01 08:00", "京A00002/2024-06-01 08:00"})), String.Join("|", run.OnUi(rows)))
        ' Each drove about ten kilometres that day.
        Assert.All(run.OnUi(Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDbl(r.Cells("ColumnDailyDistance").Value)).ToList()), Sub(km) Assert.InRange(km, 5.0, 20.0))
        run.OnUi(Sub() report.Close())
    End Sub

    <Fact>
    Public Sub B_TheOilReportChartsTheRowsOfTheVehicleDownloaded()
        run.EnsureLoggedIn()
        ' The report's thresholds, a share of the tank, as 系统配置 saves them.
        Dim ini As New Pelnera.ClassIniManager("pelnera")
        ini.WriteIni(Pelnera.ClassIniManager.EnumINI.oilAddValue, "10")
        ini.WriteIni(Pelnera.ClassIniManager.EnumINI.oilSubValue, "10")
        run.ClickMenu(Function(m) m.扩展统计ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormOilReport.DockPanel IsNot Nothing), "FormOilReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormOilReport)
        Assert.True(run.OnUi(Function() report.ButtonDownloadOil.Enabled))
        run.OnUi(Sub()
                     report.UserControlDateTimePickerOilReport.StartTime = #2024-06-01 00:00:00#
                     report.UserControlDateTimePickerOilReport.EndTime = #2024-06-01 23:59:00#
                     report.ButtonDownloadOil.PerformClick()
                 End Sub)
        Download(run.WaitForm(Of Pelnera.FrmPosition)(), "京A00001", "京A00002")
        ' The report is of one vehicle: the last one downloaded, 京A00002, with its 24 positions of that day.
        Dim plates = Function() report.oilDgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("vehicleNo").Value)).Distinct().ToList()
        Assert.True(run.WaitUntil(Function() report.LabelDisplayDetails.Text.Contains("京A00002") AndAlso report.oilDgv.Rows.Count = 24 AndAlso plates().SequenceEqual({"京A00002"})),
                    run.OnUi(Function() report.LabelDisplayDetails.Text & " " & report.oilDgv.Rows.Count))
        Dim speeds = run.OnUi(Function() report.oilDgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDbl(r.Cells("speed").Value)).ToList())
        Dim chart = run.OnUi(Function() AllControls(report).OfType(Of DataVisualization.Charting.Chart).Single())
        Dim series = Function(name As String) chart.Series.Single(Function(s) s.Name = name).Points.Select(Function(p) p.YValues(0)).ToList()
        Assert.Equal(speeds, run.OnUi(Function() series("SeriesSpeed")))
        Assert.Equal(24, run.OnUi(Function() series("SeriesDistance").Count))
        run.OnUi(Sub() report.Close())
    End Sub

    <Fact>
    Public Sub C_TheMultiReportChartsEachChosenVehiclesOverspeeds()
        run.EnsureLoggedIn()
        Dim ini As New Pelnera.ClassIniManager("pelnera")
        ini.WriteIni(Pelnera.ClassIniManager.EnumINI.overSpeedValue, "80")
        ini.WriteIni(Pelnera.ClassIniManager.EnumINI.lowSpeedValue, "10")
        run.ClickMenu(Function(m) m.ToolStripMenuItemMultiReport)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormMutiReport.DockPanel IsNot Nothing), "FormMutiReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormMutiReport)
        run.OnUi(Sub()
                     report.UserControlDateTimePickerExtendReport.StartTime = #2024-06-01 00:00:00#
                     report.UserControlDateTimePickerExtendReport.EndTime = #2024-06-01 23:59:00#
                     report.ButtonDownLoad.PerformClick()
                 End Sub)
        Download(run.WaitForm(Of Pelnera.FrmPosition)(), "京A00001", "京A00002")
        Assert.True(run.WaitUntil(Function() report.LabelProgress.Text = "京A00002统计完毕"), run.OnUi(Function() report.LabelProgress.Text))
        run.OnUi(Sub() report.ButtonOverspd.PerformClick())
        ' Above 80 km/h (pelnera.ini): 京A00001 at 08:03 and 08:15, 京A00002 at 08:15; the last row holds the totals.
        Dim rows = Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("车牌号").FormattedValue) & "/" & CStr(r.Cells("开始速度").FormattedValue)).ToList()
        Assert.Equal({"京A00001/95", "京A00001/95", "京A00002/95", "/"}, run.OnUi(rows))
        Dim chart = run.OnUi(Function() AllControls(report).OfType(Of DataVisualization.Charting.Chart).Single())
        Dim points = run.OnUi(Function() chart.Series.Select(Function(s) s.Name & ":" & String.Join(" ", s.Points.Select(Function(p) p.YValues(0)))).ToList())
        Assert.Equal({"京A00001start:95 95", "京A00001end:95 95", "京A00002start:95", "京A00002end:95"}, points)
        ' The window asks the rows' places on the address link until each is answered: it closes once they are in.
        Dim places = Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).Take(3).All(Function(r) CStr(r.Cells("开始位置").FormattedValue).Length > 0 AndAlso CStr(r.Cells("结束位置").FormattedValue).Length > 0)
        Assert.True(run.WaitUntil(places), "places not in")
        run.OnUi(Sub() report.Close())
    End Sub

    ''' <summary>Closes the report as its close button does, and tells whether it went.</summary>
    Private Shared Function Closes(report As Form) As Boolean
        report.Close()
        Return report.IsDisposed OrElse Not report.Visible
    End Function

    <Fact>
    Public Sub D_TheExtendReportClosesOnceAVehicleWithNoDaysIsAnswered()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.扩展统计ToolStripMenuItem1)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormExtendReport.DockPanel IsNot Nothing), "FormExtendReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormExtendReport)
        run.OnUi(Sub()
                     report.UserControlDateTimePickerExtendReport.StartTime = #2024-06-02 00:00:00#
                     report.UserControlDateTimePickerExtendReport.EndTime = #2024-06-02 23:59:00#
                     report.ButtonDownLoad.PerformClick()
                 End Sub)
        ' The stand-in holds no position of that day: the vehicle's answer holds no day.
        Download(run.WaitForm(Of Pelnera.FrmPosition)(), "京A00001")
        Assert.True(run.WaitUntil(Function() Closes(report)), "the report does not close")
    End Sub

    <Fact>
    Public Sub E_TheDistanceAndMultiReportsCloseBeforeAnyDownloadWithVehiclesChecked()
        run.EnsureLoggedIn()
        ' A vehicle is checked in the chooser, from a download of another report.
        Dim chooser = run.OnUi(Function() Pelnera.My.Forms.FrmPosition)
        If run.OnUi(Function() chooser.GetCheckedCount) = 0 Then
            run.ClickMenu(Function(m) m.扩展统计ToolStripMenuItem1)
            Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormExtendReport.DockPanel IsNot Nothing), "FormExtendReport did not open")
            run.OnUi(Sub() Pelnera.My.Forms.FormExtendReport.ButtonDownLoad.PerformClick())
            Download(run.WaitForm(Of Pelnera.FrmPosition)(), "京A00001")
        End If
        Assert.True(run.OnUi(Function() chooser.GetCheckedCount) > 0)
        run.ClickMenu(Function(m) m.ToolStripMenuItemDistanceReport)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormReport.DockPanel IsNot Nothing), "FormReport did not open")
        Dim distance = run.OnUi(Function() Pelnera.My.Forms.FormReport)
        Assert.True(run.OnUi(Function() Closes(distance)), "the distance report does not close")
        run.ClickMenu(Function(m) m.ToolStripMenuItemMultiReport)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormMutiReport.DockPanel IsNot Nothing), "FormMutiReport did not open")
        Dim multi = run.OnUi(Function() Pelnera.My.Forms.FormMutiReport)
        Assert.True(run.OnUi(Function() Closes(multi)), "the multi report does not close")
    End Sub
End Class
