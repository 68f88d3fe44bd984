Imports GMap.NET
''' <summary>
''' 路线查车 (FrmPassHere) as a user runs it against the service center stand-in: a rectangle handed
''' over as the map hands it, over the south-west of 京A00001's stored track (positions.txt,
''' 2024-06-01 08:00 to 08:23), the period of that track, then the window's 确定.
''' </summary>
Public Class PassHereTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
        run.EnsureLoggedIn()
    End Sub

    <Fact>
    Public Sub TheVehicleThatPassedTheRectangleIsListedAndTheQueryEnds()
        Dim pass = run.OnUi(Function() Pelnera.My.Forms.FrmPassHere)
        run.OnUi(Sub()
                     pass.Show(run.Main)
                     pass.InitLngLatTable()
                     pass.AddSelectedPoints(New PointLatLng(39.905, 116.37), New PointLatLng(39.89, 116.395))
                     pass.UserControlDateTimePickerPassHere.StartTime = #2024-06-01 08:00:00#
                     pass.UserControlDateTimePickerPassHere.EndTime = #2024-06-01 09:00:00#
                     pass.ButtonPassHereOk.PerformClick()
                 End Sub)
        Dim status = Function() pass.ToolStripStatusLabelPassHere.Text
        Assert.True(run.WaitUntil(Function() status() = "查询结束..."), run.OnUi(status))
        Dim rows = run.OnUi(Function() pass.DataGridViewPassHere.Rows.Cast(Of DataGridViewRow).
                                Select(Function(r) r.Cells("车牌号").Value & " " & CDate(r.Cells("时间").Value).ToString("yyyy-MM-dd")).ToList())
        Assert.Equal({"京A00001 2024-06-01"}, rows)
        Assert.True(run.OnUi(Function() pass.ButtonPassHereOk.Enabled AndAlso pass.ButtonSelect.Enabled))
        run.OnUi(Sub() pass.Hide())
    End Sub
End Class
