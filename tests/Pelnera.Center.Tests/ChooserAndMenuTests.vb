Imports System.Reflection

''' <summary>
''' The report downloads' vehicle chooser, the command pages' value boxes and 工具 → 在线升级, run from the
''' program's windows against the service center stand-in (after CenterJobTests, on the same program).
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class ChooserAndMenuTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub A1_TickingAllGroupsInTheChooserDownloadsEveryVehicle()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemDistanceReport)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormReport.DockPanel IsNot Nothing), "FormReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormReport)
        run.OnUi(Sub() report.Activate())
        Assert.True(run.WaitUntil(Function() report.ButtonDownLoad.CanSelect), "the report page is not in front")
        ' Today's report: the stand-in replays each vehicle's positions today.
        run.OnUi(Sub() report.ButtonDownLoad.PerformClick())
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        run.OnUi(Sub()
                     For Each n In AllNodes(chooser.TreeViewVehicleList.Nodes)
                         n.Checked = False
                     Next
                     ' A click on the box of 所有分组: the tree checks the node, then tells of the user's check.
                     Dim all = chooser.TreeViewVehicleList.Nodes(0)
                     all.Checked = True
                     GetType(TreeView).GetMethod("OnAfterCheck", BindingFlags.Instance Or BindingFlags.NonPublic).
                         Invoke(chooser.TreeViewVehicleList, {New TreeViewEventArgs(all, TreeViewAction.ByMouse)})
                     chooser.ButtonDownLoad.PerformClick()
                 End Sub)
        Dim plates = Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("ColumnVnoTotal").Value)).OrderBy(Function(p) p, StringComparer.Ordinal).ToList()
        Try
            Assert.True(run.WaitUntil(Function() plates().SequenceEqual({"京A00001", "京A00002", "京A00003"})), String.Join("|", run.OnUi(plates)))
        Finally
            run.OnUi(Sub()
                         chooser.ButtonCancel.PerformClick()
                         report.Close()
                     End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub A2_TheDistanceAndListenPagesShowTheBoxesTheirOptionsSend()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.参数查询ToolStripMenuItem)
        Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
        Try
            Assert.True(run.OnUi(Function()
                                     ctrl.RadioButtonDistance.PerformClick()
                                     ctrl.RadioButtonDisSet.PerformClick()
                                     Return ctrl.TextBoxDisSet.Visible
                                 End Function), "设置里程 shows no distance box")
            Assert.True(run.OnUi(Function()
                                     ctrl.RadioButtonListen.PerformClick()
                                     ctrl.RadioButtonSetNo.PerformClick()
                                     Return ctrl.MaskedTextBoxListenNo.Visible
                                 End Function), "设置监听号码 shows no number box")
        Finally
            ctrl.BeginInvoke(Sub() ctrl.Close())
            run.WaitUntil(Function() Not ctrl.Visible, 10)
        End Try
    End Sub

    ''' <summary>
    ''' 在线升级 starts the AutoUpdate.exe beside the program, also when the program was started from another folder
    ''' (as the README starts it). Pointed at a closed port, AutoUpdate writes its local date into its autoUpdate.ini
    ''' (it has none), fails to reach the server and closes.
    ''' </summary>
    <Fact>
    Public Sub A3_OnlineUpdateStartsAutoUpdateBesideTheProgram()
        run.EnsureLoggedIn()
        Dim here = AppDomain.CurrentDomain.BaseDirectory
        Dim ini = Path.Combine(here, "autoUpdate.ini")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim closedPort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        File.WriteAllText(ini, String.Format("[autoUpdate]{0}ftpBase=ftp://127.0.0.1:{1}/{0}", vbLf, closedPort))
        run.OnUi(Sub()
                     Dim saved = Environment.CurrentDirectory
                     Environment.CurrentDirectory = Path.GetTempPath()
                     Try
                         run.Main.ToolStripMenuItemOnlineUpdate.PerformClick()
                     Finally
                         Environment.CurrentDirectory = saved
                     End Try
                 End Sub)
        Dim dated = False
        For i = 1 To 300
            dated = Text.RegularExpressions.Regex.IsMatch(File.ReadAllText(ini), "^autoUpdate\s*=", Text.RegularExpressions.RegexOptions.Multiline)
            If dated Then Exit For
            Thread.Sleep(100)
        Next
        Assert.True(dated, File.ReadAllText(ini))
    End Sub
End Class
