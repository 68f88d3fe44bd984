Imports WindowsControlLibrary
''' <summary>
''' The jobs of Pelnera against the service center stand-in, run from the program's start as a user
''' runs them: one program, logged in by the first test, used by the next ones in their order.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class CenterJobTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Function LogonStatus() As String
        Return run.OnUi(Function() Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text)
    End Function

    <Fact>
    Public Sub A1_AWrongPasswordIsRefusedAndTheRightOneOpensTheMainWindow()
        run.LogIn("admin", "wrong")
        Assert.True(run.WaitUntil(Function() LogonStatusOnUi().Contains("请检查用户名或密码")), LogonStatus())
        Assert.False(run.OnUi(Function() run.Main.isHasLogin))

        run.LogIn("admin", "admin123")
        Assert.True(run.WaitUntil(Function() run.Main.loginOk, 60), "not logged in: " & LogonStatus())
        Assert.True(run.OnUi(Function() run.Main.Visible AndAlso Pelnera.My.Forms.FrmGisClientNew.Visible))
        Assert.Equal("admin", run.OnUi(Function() run.Main.UserInfo.UserName))
    End Sub

    Private Shared Function LogonStatusOnUi() As String
        Return Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text
    End Function

    ''' <summary>Vehicle numbers in a grid's first column, row by row.</summary>
    Private Shared Function GridColumn(grid As DataGridView, column As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(column).FormattedValue)).ToList()
    End Function

    <Fact>
    Public Sub B1_TheVehiclesFillTheTreeAndGridAndPositionsAndAlertsArriveInThem()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        ' admin's center (CenterSN 1) holds three vehicles in two groups.
        Assert.True(run.WaitUntil(Function() run.Main.vehiclelist.Count = 3), "vehicles: " & run.OnUi(Function() run.Main.vehiclelist.Count))
        Dim numbers = run.OnUi(Function() run.Main.vehiclelist.Values.Cast(Of ClassVehicleInfo).Select(Function(v) v.VehicleNO).OrderBy(Function(n) n).ToList())
        Assert.Equal({"京A00001", "京A00002", "京A00003"}, numbers)
        Dim treeText = run.OnUi(Function() String.Join("|", AllNodes(Pelnera.My.Forms.FormVehicleTree.TreeViewVehicle.Nodes).Select(Function(n) n.Text)))
        Assert.Contains("第一车队", treeText)
        Assert.Contains("第二车队", treeText)
        Assert.Contains("京A00003", treeText)

        ' The stand-in replays each vehicle's stored positions, one a second: every vehicle gets its row in the monitor grid.
        Assert.True(run.WaitUntil(Function() numbers.All(Function(n) GridColumn(gis.DataGridViewDisp, "colVehicleName").Contains(n))),
                    "grid: " & run.OnUi(Function() String.Join("|", GridColumn(gis.DataGridViewDisp, "colVehicleName")) & " log: " & String.Join("|", gis.DataGridViewSystemLog.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue)))) & " " & run.Main.loginOk))
        Dim firstLng = run.OnUi(Function() GridColumn(gis.DataGridViewDisp, "colLongtitude"))
        Assert.True(run.WaitUntil(Function() Not GridColumn(gis.DataGridViewDisp, "colLongtitude").SequenceEqual(firstLng)), "no vehicle moved")
        ' 京A00001's fourth stored position raises an overspeed alert.
        Assert.True(run.WaitUntil(Function() gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Any(Function(r) CStr(r.Cells(0).Value) = "京A00001" AndAlso CStr(r.Cells(1).Value).Contains("超速")), 30),
                    "alerts: " & run.OnUi(Function() String.Join("|", gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(1).Value))))
        Assert.True(run.OnUi(Function() gis.DataGridViewDisp.Visible AndAlso gis.DataGridViewDisp.Height > 40 AndAlso
                                       gis.DataGridViewDisp.RectangleToScreen(gis.DataGridViewDisp.ClientRectangle).IntersectsWith(gis.RectangleToScreen(gis.ClientRectangle))),
                    "the monitor grid is out of sight")
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub Z9_Layout()
        run.EnsureLoggedIn()
        Dim dump As New Text.StringBuilder
        run.OnUi(Sub() DumpControl(run.Main, 0, dump))
        File.WriteAllText("/tmp/h10-layout.txt", dump.ToString())
    End Sub

    Private Shared Sub DumpControl(c As Control, depth As Integer, dump As Text.StringBuilder)
        If depth > 9 Then Return
        dump.AppendLine(New String(" "c, depth * 2) & c.GetType().Name & " " & c.Name & " " & c.Bounds.ToString() & " vis=" & c.Visible & " dock=" & c.Dock.ToString())
        For Each child As Control In c.Controls
            DumpControl(child, depth + 1, dump)
        Next
    End Sub
End Class
