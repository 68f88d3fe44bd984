''' <summary>
''' The vehicle command window: a command's radio button shows the page of its parameters, and the
''' send button queues that command for the checked vehicles (FrmMain.sendCmdSyn, sent by its timer).
''' </summary>
Public Class VehicleCommandTests
    <Fact>
    Public Sub ACommandRadioButtonShowsItsPageAndSendQueuesItsCommand()
        Dim ctrl As Pelnera.FrmVehicleCtrl = Pelnera.My.Forms.FrmVehicleCtrl
        Try
            ctrl.Show()
            Application.DoEvents()
            ctrl.RadioButtonSleep.Checked = True
            Assert.Equal("ClassMyTabPageSleep", ctrl.TabControlCmdPara.SelectedTab.Name)
            ctrl.RadioButtonEnterSleep.Checked = True
            Dim node As New TreeNode("粤A12345") With {.Name = "T100", .Checked = True, .Tag = "vehicle"}
            ctrl.TreeViewVehicleControl.Nodes.Add(New TreeNode("组") With {.Name = "g1"})
            ctrl.TreeViewVehicleControl.Nodes(0).Nodes.Add(node)
            Pelnera.My.Forms.FrmMain.sendCmdSyn.Clear()
            ctrl.ButtonParaQuery.PerformClick()
            Assert.Contains(Pelnera.My.Forms.FrmMain.sendCmdSyn, Function(s) s.StartsWith("cmdsleep,") AndAlso s.EndsWith(",T100,1;"))
        Finally
            ctrl.Dispose()
        End Try
    End Sub
End Class
