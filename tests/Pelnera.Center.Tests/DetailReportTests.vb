''' <summary>
''' 统计报表 → 详细信息报表 and → 终端里程统计 as a user runs them, logged in against the service center
''' stand-in: the report's period set over the stand-in's stored positions (2024-06-01 08:00 to 08:10),
''' 下载数据, then 京A00001 and 京A00002 ticked in the chooser and 下载.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class DetailReportTests
    Implements IClassFixture(Of PelneraRun)
    ''' <summary>
    ''' Drives two report windows of the running program as a user would, each opened from its menu
    ''' and then filled through Download, which brings the report to front, sets the period, clicks
    ''' its download button and ticks two plates in the vehicle chooser that opens. Rows turns a
    ''' report grid into formatted strings, which the tests poll until they match the expected
    ''' positions or distances. Both tests share one PelneraRun fixture, so they act on the same
    ''' program and login, in name order.
    ''' </summary>
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    ''' <summary>
    ''' Order matters: the report must be in front before its button is clicked, and the chooser
    ''' form exists only after that click, so WaitForm blocks until it opens.
    ''' </summary>
    Private Sub Download(report As WeifenLuo.WinFormsUI.Docking.DockContent, period As WindowsControlLibrary.UserControlDateTimePicker, downLoad As Button)
        run.OnUi(Sub() report.Activate())
        ' CanSelect stays false while the docked report is hidden behind another page, so clicking
        ' earlier could do nothing.
        Assert.True(run.WaitUntil(Function() report.Visible AndAlso downLoad.CanSelect), report.Name & " is not in front")
        run.OnUi(Sub()
                     period.StartTime = #2024-06-01 08:00:00#
                     period.EndTime = #2024-06-01 08:10:00#
                     downLoad.PerformClick()
                 End Sub)
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        run.OnUi(Sub()
                     ' Every node is set, group nodes included, so ticks left from an earlier run
                     ' are cleared and only nodes naming either plate stay ticked.
                     For Each n In AllNodes(chooser.TreeViewVehicleList.Nodes)
                         n.Checked = n.Text.Contains("京A00001") OrElse n.Text.Contains("京A00002")
                     Next
                     chooser.ButtonDownLoad.PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' Depth first, each parent before its children, so the result covers the whole tree at any
    ''' depth.
    ''' </summary>
    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    ''' <summary>
    ''' Cells fill the format's placeholders by column order; for example "{0} {1:HH:mm} {2}" uses
    ''' the first three cells, and any further cells are ignored.
    ''' </summary>
    Private Shared Function Rows(grid As DataGridView, format As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Format(format, r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value).ToArray())).ToList()
    End Function

    <Fact>
    Public Sub A1_TheDetailReportListsEachChosenVehiclesPositionsOfThePeriod()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.详细信息报表ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormMultiDetailsReport.DockPanel IsNot Nothing), "FormMultiDetailsReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormMultiDetailsReport)
        Download(report, report.UserControlDateTimePickerReport, report.ButtonDownLoad)
        ' Plate, time, longitude: each vehicle's eleven stored positions of the period, in their order.
        Dim shown = Function() Rows(report.DataGridViewDetails, "{0} {1:HH:mm} {2}")
        ' 22 is two vehicles times eleven positions, one each minute from 08:00 to 08:10
        ' inclusive.
        Assert.True(run.WaitUntil(Function() shown().Count = 22), String.Join("|", run.OnUi(shown)))
        For Each plate In {"京A00001", "京A00002"}
            Assert.Equal(Enumerable.Range(0, 11).Select(Function(m) "08:" & m.ToString("00")),
                         run.OnUi(shown).Where(Function(r) r.StartsWith(plate)).Select(Function(r) r.Split(" "c)(1)))
        Next
        Assert.Contains("京A00002 08:05 116.325176", run.OnUi(shown))
    End Sub

    <Fact>
    Public Sub A2_TheMileageReportGivesEachChosenVehiclesDistanceOfThePeriod()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItem5)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormVehicleDistanceReport.DockPanel IsNot Nothing), "FormVehicleDistanceReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormVehicleDistanceReport)
        Download(report, report.UserControlDateTimePickerReport, report.ButtonDownLoad)
        ' The great-circle distances between the eleven stored positions of each, summed.
        Dim shown = Function() Rows(report.DataGridViewDistance, "{0} {1}-{2} {3}").OrderBy(Function(r) r, StringComparer.Ordinal).ToList()
        Assert.True(run.WaitUntil(Function() shown().SequenceEqual({"京A00001 2024-06-01 08:00:00-2024-06-01 08:10:00 4.412", "京A00002 2024-06-01 08:00:00-2024-06-01 08:10:00 4.409"})),
                    String.Join("|", run.OnUi(shown)))
        ' The chooser is closed as its 关闭 does.
        run.OnUi(Sub() Pelnera.My.Forms.FrmPosition.ButtonCancel.PerformClick())
    End Sub
End Class
