''' <summary>
''' The monitor window's manual locate (定位) as a user runs it, logged in against the service center
''' stand-in: the position goes out on the address link and the stand-in's answer shows under it.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class ManualLocateTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub TheManualLocateShowsTheNearestPlaceTheCenterAnswers()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        ' The address link's state goes to the system log.
        Dim logged = Function() gis.DataGridViewSystemLog.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToList()
        Assert.True(run.WaitUntil(Function() logged().Contains("地址服务:" & NetLibrary.EnumConnectState.已连接.ToString())), String.Join("|", run.OnUi(logged)))
        ' The monitor window comes to the front (a screen opened before may stand over it), its 手动定位 page too.
        run.OnUi(Sub()
                     gis.Activate()
                     Dim p As Control = gis.ButtonManualSearch
                     Do While p IsNot Nothing
                         If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
                         p = p.Parent
                     Loop
                     gis.TextBoxLng.Text = "116.372"
                     gis.TextBoxLat.Text = "39.912"
                     gis.ButtonManualSearch.PerformClick()
                 End Sub)
        ' 西单 (116.374, 39.910) is the stand-in's place nearest to the position.
        Assert.True(run.WaitUntil(Function() gis.LabelRetAddr.Text = "北京市西城区西单"), run.OnUi(Function() gis.LabelRetAddr.Text))
    End Sub
End Class
