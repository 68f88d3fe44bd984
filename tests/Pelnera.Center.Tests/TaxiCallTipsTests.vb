Imports System.Reflection
Imports NetLibrary.GaoDe

''' <summary>
''' The GaoDe address tips as the program's screens ask for them, logged in against the service center
''' stand-in, with NetLibrary's GaoDe address pointed at the web-services stand-in (stubs/WebServices,
''' started in this process): the taxi-call window's address box and the monitor window's search box.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class TaxiCallTipsTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
        PointAt(GetType(ClassGaoDeTipsApi), "appGaoDeApiAddr")
        ' The program's own Web API (appDomain, read as the program starts) too: the window opens with no error box over it.
        Pelnera.publicModule.serverUrl = Base
        ' The search radius and count as the program ships them (their defaults), through the save and reload of the
        ' settings that the program's exit and next start make.
        For Each name In {"appSearchRadiusMin", "appSearchRadiusMax", "appSearchMinVehicleCount"}
            Pelnera.My.Settings.PropertyValues(name).SerializedValue = Nothing
        Next
        Pelnera.My.Settings.Save()
        Pelnera.My.Settings.Reload()
    End Sub

    Private Shared Function TipNames(box As ComboBox) As List(Of String)
        Return If(TryCast(box.DataSource, List(Of ClassGaoDeTip)), New List(Of ClassGaoDeTip)).Select(Function(t) t.name).ToList()
    End Function

    ''' <summary>The monitor window's search pin (its tooltip) and the map's centre.</summary>
    Private Function SearchPin() As String
        Return run.OnUi(Function()
                            Dim gis = Pelnera.My.Forms.FrmGisClientNew
                            Dim layer = gis.GMapMain.Overlays.FirstOrDefault(Function(o) o.Id = "mysearchlyr")
                            If layer Is Nothing OrElse layer.Markers.Count = 0 Then Return ""
                            Return String.Format("{0} {1:f4},{2:f4}", layer.Markers.Last().ToolTipText, gis.GMapMain.Position.Lat, gis.GMapMain.Position.Lng)
                        End Function)
    End Function

    <Fact>
    Public Sub A1_TheTaxiCallAddressBoxListsTheTipsSortedAndTheChosenOneIsPinnedOnTheMap()
        run.EnsureLoggedIn()
        ' A desktop-sized main window: the taxi-call panel (a quarter of it) is wider than its fixed columns.
        run.OnUi(Sub()
                     run.Main.WindowState = FormWindowState.Normal
                     run.Main.Size = New Drawing.Size(1400, 900)
                 End Sub)
        run.ClickMenu(Function(m) m.出租叫车管理ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormTaxiCall.DockPanel IsNot Nothing), "FormTaxiCall did not open")
        Dim taxi = run.OnUi(Function() Pelnera.My.Forms.FormTaxiCall)
        ' The window opens docked on the right, where the user types the address.
        Assert.True(run.WaitUntil(Function() taxi.YnButtonSearch.CanSelect), "the taxi-call window is not out")
        run.OnUi(Sub()
                     taxi.ComboBoxAddr.Text = "广场"
                     taxi.YnButtonSearch.PerformClick()
                 End Sub)
        ' The stand-in's places named with 广场, listed by name.
        Dim expected = {"二七广场", "五一广场", "五四广场", "人民广场", "天府广场", "泉城广场"}
        Assert.True(run.WaitUntil(Function() TipNames(taxi.ComboBoxAddr).Count = expected.Length), String.Join("|", run.OnUi(Function() TipNames(taxi.ComboBoxAddr))))
        Assert.Equal(expected, run.OnUi(Function() TipNames(taxi.ComboBoxAddr)))

        ' Choosing a tip pins it on the monitor window's map and centres the map there.
        run.OnUi(Sub() taxi.ComboBoxAddr.SelectedIndex = 3)
        Assert.True(run.WaitUntil(Function() SearchPin().StartsWith("地址：人民广场-上海市黄浦区 31.2304,121.4737")), SearchPin())
    End Sub

    <Fact>
    Public Sub A2_ACallFromAChosenTipGoesToTheVehiclesNearItAsATaxiMessage()
        run.EnsureLoggedIn()
        Dim taxi = run.OnUi(Function() Pelnera.My.Forms.FormTaxiCall)
        Assert.True(run.WaitUntil(Function() taxi.YnButtonSearch.CanSelect), "the taxi-call window is not out")
        ' The command window left open by another job is closed: the call opens it as a dialog.
        run.OnUi(Sub() Pelnera.My.Forms.FrmVehicleCtrl.Close())
        ' The user widens the search to 20 km: the center's vehicles drive in Beijing.
        Pelnera.My.Settings.appSearchRadiusMax = "20000"
        run.OnUi(Sub()
                     taxi.ComboBoxAddr.Text = "天安门"
                     taxi.YnButtonSearch.PerformClick()
                 End Sub)
        ' The single tip is chosen as it arrives; the vehicles near it are listed, all ticked.
        Dim near = Function() taxi.CheckedListBoxSendList.CheckedItems.Cast(Of String).ToList()
        Assert.True(run.WaitUntil(Function() near().Contains("京A00001")), String.Join("|", run.OnUi(near)))
        Dim ticked = run.OnUi(near)
        run.OnUi(Sub() taxi.TextBoxPhoneNum.Text = "13912345678")
        taxi.BeginInvoke(Sub() taxi.YnButtonSendCall.PerformClick())
        ' The command window opens on its taxi page, filled with the call, the vehicles near it ticked.
        Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
        Try
            Assert.True(run.WaitUntil(Function() ctrl.TextBoxTaxiMsgStart.Text = "北京市东城区天安门" AndAlso ctrl.TextBoxTaxiPhoneNo.Text = "13912345678"),
                        run.OnUi(Function() ctrl.TextBoxTaxiMsgStart.Text & " " & ctrl.TextBoxTaxiPhoneNo.Text))
            ctrl.BeginInvoke(Sub() ctrl.ButtonParaQuery.PerformClick())
            ' Every ticked vehicle's call is queued, and the main window's timer sends the queue one command a second:
            ' the test waits until the calls have left it, so none reaches the center during a later test.
            Assert.True(run.WaitUntil(Function() ticked.All(Function(v) run.CommandLog().Any(Function(l) l.Contains(v & "车台,发送出租车信息")))), String.Join("|", run.CommandLog()))
            Assert.True(run.WaitUntil(Function() Not run.Main.sendCmdSyn.Any(Function(c) c.StartsWith("cmdtmsg,")), 60), String.Join("|", run.OnUi(Function() run.Main.sendCmdSyn.ToArray())))
        Finally
            ' Once every call is out the window may have closed itself.
            run.OnUi(Sub() If ctrl.IsHandleCreated Then ctrl.Close())
            run.WaitUntil(Function() Not ctrl.Visible, 10)
        End Try
    End Sub

    <Fact>
    Public Sub A3_TheMonitorWindowsSearchBoxListsTheTipsAndPinsTheFirst()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        Dim box = run.OnUi(Function() gis.ToolStripTextBoxSearch.ComboBox)
        ' The user types the address into the map's search box and presses Enter.
        run.OnUi(Sub()
                     gis.ToolStripTextBoxSearch.Text = "天安门"
                     GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
                 End Sub)
        Assert.True(run.WaitUntil(Function() TipNames(box).SequenceEqual({"天安门"})), String.Join("|", run.OnUi(Function() TipNames(box))))
        Assert.True(run.WaitUntil(Function() SearchPin().StartsWith("地址：天安门-北京市东城区 39.9087,116.3975")), SearchPin())
    End Sub

    <Fact>
    Public Sub A4_AVehicleGoneFromTheVehicleListDoesNotStopTheSearchNearATip()
        run.EnsureLoggedIn()
        Dim taxi = run.OnUi(Function() Pelnera.My.Forms.FormTaxiCall)
        Assert.True(run.WaitUntil(Function() taxi.YnButtonSearch.CanSelect), "the taxi-call window is not out")
        Pelnera.My.Settings.appSearchRadiusMax = "20000"
        ' 京A00001 leaves the vehicle list as the center's answer to its deletion takes it out; its last position stays.
        Dim gone = run.OnUi(Function() run.Main.vehiclelist.Cast(Of Collections.DictionaryEntry).First(Function(e) CType(e.Value, WindowsControlLibrary.ClassVehicleInfo).VehicleNO = "京A00001"))
        run.OnUi(Sub() run.Main.vehiclelist.Remove(gone.Key))
        Try
            run.OnUi(Sub()
                         taxi.ComboBoxAddr.Text = "北京西站"
                         taxi.YnButtonSearch.PerformClick()
                     End Sub)
            Assert.True(run.WaitUntil(Function() SearchPin().StartsWith("地址：北京西站-")), SearchPin())
            Assert.Contains("京A00002", run.OnUi(Function() taxi.CheckedListBoxSendList.Items.Cast(Of String).ToList()))
        Finally
            run.OnUi(Sub() run.Main.vehiclelist(gone.Key) = gone.Value)
        End Try
    End Sub
End Class
