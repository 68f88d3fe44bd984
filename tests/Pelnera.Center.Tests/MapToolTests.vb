Imports System.Reflection
Imports GMap.NET
Imports WindowsControlLibrary
''' <summary>
''' The monitor map's tools, run as a user runs them: a tool button or menu item, then clicks on the
''' map (as the map control gets them from the mouse), and what the program shows for them.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class MapToolTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun
    Private ReadOnly gis As Pelnera.FrmGisClientNew

    Public Sub New(run As PelneraRun)
        Me.run = run
        run.EnsureLoggedIn()
        gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        ' The vehicles of admin's center are in view (Beijing).
        run.OnUi(Sub()
                     gis.GMapMain.Zoom = 11
                     gis.GMapMain.Position = New PointLatLng(39.95, 116.38)
                 End Sub)
    End Sub

    ''' <summary>The mouse's left button at a place of the map: down, up and the click (the second click of a double click).</summary>
    Private Sub ClickMap(p As PointLatLng, Optional clicks As Integer = 1)
        run.OnUi(Sub()
                     Dim l = gis.GMapMain.FromLatLngToLocal(p)
                     Dim e As New MouseEventArgs(MouseButtons.Left, clicks, CInt(l.X), CInt(l.Y), 0)
                     Mouse(gis.GMapMain, "OnMouseDown", e)
                     Mouse(gis.GMapMain, "OnMouseUp", e)
                     Mouse(gis.GMapMain, If(clicks = 2, "OnMouseDoubleClick", "OnMouseClick"), e)
                 End Sub)
    End Sub

    Private Shared Sub Mouse(c As Control, name As String, e As MouseEventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Presses a button of the program without waiting for the dialog it may open.</summary>
    Private Sub Press(button As Func(Of ToolStripItem))
        run.Main.BeginInvoke(Sub() button().PerformClick())
    End Sub

    ''' <summary>Types the text into the program's input box (Interaction.InputBox) and presses its OK.</summary>
    Private Sub AnswerInputBox(text As String)
        Dim box = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType() Is GetType(Form) AndAlso Controls(f).OfType(Of TextBox)().Any())
        Assert.True(run.WaitUntil(Function() box() IsNot Nothing), "no input box: " & run.OnUi(Function() String.Join("|", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().FullName & "/" & f.GetType().Assembly.GetName().Name & "/" & f.Visible))))
        run.OnUi(Sub()
                     Dim f = box()
                     Controls(f).OfType(Of TextBox)().First().Text = text
                     If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else Controls(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                 End Sub)
    End Sub

    Private Shared Function Controls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    ''' <summary>A name for the line or zone in the colour and width dialog, then its OK.</summary>
    Private Sub AnswerLineDialog(name As String)
        Dim d = run.WaitForm(Of Pelnera.DialogSelectColorWidth)()
        run.OnUi(Sub()
                     d.TextBoxLineName.Text = name
                     d.OK_Button.PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' Waits until the map takes the tool's clicks: the tool is set once its dialog's ShowDialog has
    ''' returned, and a click handled while the dialog is still closing would find no tool.
    ''' </summary>
    Private Sub WaitForTool(tool As EnumCursorType)
        Assert.True(run.WaitUntil(Function() ModulePublicFunction.GetCursorTypeFromStr(gis.GMapMain.Cursor.Tag) = tool), "no " & tool.ToString() & " tool")
    End Sub

    ''' <summary>增加线 or 增加区域: its name, a click on each corner and a double click on the last.</summary>
    Private Sub DrawLine(button As Func(Of ToolStripItem), tool As EnumCursorType, name As String, ParamArray corners() As PointLatLng)
        Press(button)
        AnswerLineDialog(name)
        WaitForTool(tool)
        For Each p In corners
            ClickMap(p)
        Next
        ClickMap(corners.Last(), 2)
    End Sub

    Private Function Listed(manager As Func(Of Pelnera.FormPLZManager)) As List(Of String)
        Return run.OnUi(Function() manager().ListViewPointList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList())
    End Function

    <Fact>
    Public Sub A1_APointALineAndAZoneDrawnOnTheMapAreListedKeptAfterANewLoginAndOneIsDeleted()
        Dim stamp As String = Now.ToString("HHmmssfff")
        Dim point = "测试点" & stamp, line = "测试线" & stamp, zone = "测试区" & stamp
        Press(Function() gis.ToolStripButtonAddPoint)
        AnswerInputBox(point)
        WaitForTool(EnumCursorType.AddPoint)
        ClickMap(New PointLatLng(39.93, 116.36))
        DrawLine(Function() gis.ToolStripButtonAddLine, EnumCursorType.AddLine, line, New PointLatLng(39.92, 116.3), New PointLatLng(39.96, 116.35), New PointLatLng(39.94, 116.4))
        DrawLine(Function() gis.ToolStripButtonAddZone, EnumCursorType.AddZone, zone, New PointLatLng(39.99, 116.42), New PointLatLng(39.99, 116.46), New PointLatLng(39.97, 116.46))
        run.ClickMenu(Function(m) m.点管理ToolStripMenuItem)
        run.ClickMenu(Function(m) m.线管理ToolStripMenuItem)
        run.ClickMenu(Function(m) m.区域管理ToolStripMenuItem)
        Dim managers = {Function() run.Main.PntManager, Function() run.Main.LnManager, Function() run.Main.ZoneManager}
        Dim names = {point, line, zone}
        For i As Integer = 0 To 2
            Dim k As Integer = i
            Assert.True(run.WaitUntil(Function() Listed(managers(k)).Contains(names(k))), names(k) & ": " & String.Join("|", Listed(managers(k))))
        Next
        ' The saved line and zone are drawn on the map with the corners clicked (a double click ends them on the last).
        Assert.True(run.WaitUntil(Function() gis.myTempPointLyr.Routes.Any(Function(r) r.Name = line AndAlso r.Points.Count = 3)))
        Assert.True(run.WaitUntil(Function() gis.myTempPointLyr.Polygons.Any(Function(z) z.Name = zone AndAlso z.Points.Count = 3)))

        ' A new login downloads them from the center again (the program's own copies gone).
        run.OnUi(Sub()
                     For Each m In managers
                         m().ListViewPointList.Items.Clear()
                     Next
                 End Sub)
        For Each kind In {"mypnttemplyr", "mylntemplyr", "myzonetemplyr"}
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, kind & ".xml"))
        Next
        Dim status = Function() gis.ToolStripStatusLabelLinkStatus.Text
        run.Center.Stop()
        Assert.True(run.WaitUntil(Function() status() = Pelnera.My.Resources.strDisconnectServer, 150), "no disconnect seen: " & run.OnUi(status))
        run.Center.Start()
        Assert.True(run.WaitUntil(Function() run.Main.loginOk AndAlso status().StartsWith("登陆成功"), 150), "not logged in again: " & run.OnUi(status))
        For i As Integer = 0 To 2
            Dim k As Integer = i
            Assert.True(run.WaitUntil(Function() Listed(managers(k)).Contains(names(k))), "after the new login " & names(k) & ": " & String.Join("|", Listed(managers(k))))
        Next

        ' 删除 of the checked point: gone from the list and from the center's points.
        run.ClickMenu(Function(m) m.点管理ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() run.Main.PntManager.Visible))
        run.OnUi(Sub()
                     For Each item As ListViewItem In run.Main.PntManager.ListViewPointList.Items
                         item.Checked = item.Text = point
                     Next
                     run.Main.PntManager.ButtonDel.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() Not Listed(managers(0)).Contains(point)), String.Join("|", Listed(managers(0))))
        Assert.DoesNotContain(point, File.ReadAllText(Path.Combine(run.Center.DataDir, "mapobjects.txt")))
        Assert.Contains(line, File.ReadAllText(Path.Combine(run.Center.DataDir, "mapobjects.txt")))
        run.OnUi(Sub()
                     For Each m In managers
                         m().Hide()
                     Next
                     ' The documents' pane shows the tab before the hidden ones: the monitor window is put in front again.
                     gis.Activate()
                 End Sub)
    End Sub

    ''' <summary>The rectangle from the click on one corner to the click on the other.</summary>
    Private Sub DrawRectangle(corner1 As PointLatLng, corner2 As PointLatLng)
        ClickMap(corner1)
        run.OnUi(Sub()
                     Dim l = gis.GMapMain.FromLatLngToLocal(corner2)
                     Mouse(gis.GMapMain, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(l.X), CInt(l.Y), 0))
                 End Sub)
        ClickMap(corner2)
    End Sub

    Private Function PassHereColumn(name As String) As List(Of String)
        Return run.OnUi(Function() Pelnera.My.Forms.FrmPassHere.DataGridViewPassHere.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                            Select(Function(r) CStr(r.Cells(name).Value)).ToList())
    End Function

    <Fact>
    Public Sub A2_ASearchRectangleOverTwoVehiclesListsThoseTwo()
        ' positions.txt: 京A00001 keeps within 116.3775-116.4175 E, 39.8937-39.9237 N, 京A00002 within
        ' 116.30-116.34 E, 39.975-40.005 N, 京A00003 east of 116.44 E.
        Assert.True(run.WaitUntil(Function() gis.GMapMain.Overlays.SelectMany(Function(o) o.Markers).Count(Function(m) TypeOf m.Tag Is String AndAlso CStr(m.Tag).StartsWith("京A0000")) = 3), "no vehicles on the map")
        run.ClickMenu(Function(m) m.区域查车ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() gis.GMapCursorName <> ""))
        DrawRectangle(New PointLatLng(40.01, 116.29), New PointLatLng(39.89, 116.43))
        Assert.True(run.WaitUntil(Function() PassHereColumn("车牌号").Count = 2))
        Assert.Equal({"京A00001", "京A00002"}, PassHereColumn("车牌号").OrderBy(Function(n) n))
        run.OnUi(Sub() Pelnera.My.Forms.FrmPassHere.Hide())
    End Sub

    <Fact>
    Public Sub A3_ThePassHereRectangleFillsItsRowInThePassHereWindow()
        Press(Function() gis.ToolStripMenuItemPassHere)
        DrawRectangle(New PointLatLng(39.9, 116.45), New PointLatLng(39.98, 116.31))
        Assert.True(run.WaitUntil(Function() PassHereColumn("ColumnLngLeft").Count > 0))
        ' West and north corner first, then east and south (to the map's pixel).
        Dim corners = {"ColumnLngLeft", "ColumnLatLeft", "ColumnLngRight", "ColumnLatRight"}.Select(Function(c) CDbl(PassHereColumn(c).Last())).ToList()
        Assert.Equal({116.31, 39.98, 116.45, 39.9}, corners.Select(Function(v) Math.Round(v, 2)))
        run.OnUi(Sub() Pelnera.My.Forms.FrmPassHere.Hide())
    End Sub

    <Fact>
    Public Sub A4_TheNavigationStartAndEndClicksFillItsBoxesAndItsViewDrawsTheRoute()
        run.ClickMenu(Function(m) m.ToolStripMenuItem3)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormNavigation.DockState = WeifenLuo.WinFormsUI.Docking.DockState.DockRight), "导航 is not docked on the right")
        Dim navi = run.OnUi(Function() Pelnera.My.Forms.FormNavigation)
        Dim start As New PointLatLng(39.91, 116.33), [end] As New PointLatLng(39.95, 116.41)
        run.OnUi(Sub() navi.ButtonNaviStartPnt.PerformClick())
        ClickMap(start)
        run.OnUi(Sub() navi.ButtonNaviEndPnt.PerformClick())
        ClickMap([end])
        Assert.StartsWith("经度：116.3", run.OnUi(Function() navi.TextBoxSetStartPnt.Text))
        Assert.StartsWith("经度：116.4", run.OnUi(Function() navi.TextBoxSetEndPnt.Text))
        run.OnUi(Sub() navi.ButtonNaviView.PerformClick())
        Dim route = run.OnUi(Function() gis.myTempPointLyr.Routes.FirstOrDefault(Function(r) r.Name = "navigate"))
        Assert.NotNull(route)
        Assert.Equal(116.33, route.Points(0).Lng, 2)
        Assert.Equal(116.41, route.Points(1).Lng, 2)
        run.OnUi(Sub() navi.Hide())
    End Sub

    <Fact>
    Public Sub A5_APanDragMovesTheMapAndAnArrowDragDoesNot()
        Dim drag = Sub()
                       For Each name In {"OnMouseDown", "OnMouseMove", "OnMouseUp"}
                           Dim x As Integer = If(name = "OnMouseDown", 100, 160)
                           Mouse(gis.GMapMain, name, New MouseEventArgs(MouseButtons.Left, 1, x, If(name = "OnMouseDown", 100, 130), 0))
                       Next
                   End Sub
        Dim under100 = run.OnUi(Function() gis.GMapMain.FromLocalToLatLng(100, 100))
        run.OnUi(Sub() gis.ToolStripButtonArrow.PerformClick())
        run.OnUi(drag)
        Assert.Equal(under100, run.OnUi(Function() gis.GMapMain.FromLocalToLatLng(100, 100)))
        run.OnUi(Sub() gis.ToolStripButtonPan.PerformClick())
        run.OnUi(drag)
        ' The place that was under the mouse is under it still, where the drag ended.
        Dim moved = run.OnUi(Function() gis.GMapMain.FromLatLngToLocal(under100))
        Assert.Equal(160L, moved.X)
        Assert.Equal(130L, moved.Y)
        run.OnUi(Sub() gis.ToolStripButtonArrow.PerformClick())
    End Sub

    <Fact>
    Public Sub A6_ThePointAndLineManagersOpenAndKeepTheirAlertSettingsAtTheBottom()
        Dim managers As New Dictionary(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Func(Of Pelnera.FormPLZManager)) From {
            {Function(m) m.点管理ToolStripMenuItem, Function() run.Main.PntManager}, {Function(m) m.线管理ToolStripMenuItem, Function() run.Main.LnManager}}
        ' The main window as large as a screen of 1600 x 1000.
        Dim size As Drawing.Size = run.OnUi(Function() run.Main.Size)
        run.OnUi(Sub() run.Main.Size = New Drawing.Size(1600, 1000))
        For Each item In managers.Keys
            Dim manager = managers(item)
            run.ClickMenu(item)
            Assert.True(run.WaitUntil(Function() manager().Visible), "not shown: " & run.OnUi(Function() manager().Text))
            ' The splitter dragged up: the alert settings take their 340 pixels at the bottom again
            ' (Functions.MyResize, which the splitter's move runs), and the move is not raised on and on.
            Dim moves As Integer = 0
            Dim counter As SplitterEventHandler = Sub(s, e) moves += 1
            run.OnUi(Sub()
                         AddHandler manager().SplitContainer2.SplitterMoved, counter
                         manager().SplitContainer2.SplitterDistance = 100
                         RemoveHandler manager().SplitContainer2.SplitterMoved, counter
                     End Sub)
            Assert.InRange(moves, 1, 3)
            Assert.InRange(run.OnUi(Function() manager().SplitContainer2.Height - manager().SplitContainer2.SplitterDistance), 340, 341)
            run.OnUi(Sub() manager().Hide())
        Next
        run.OnUi(Sub()
                     run.Main.Size = size
                     gis.Activate()
                 End Sub)
    End Sub
End Class
