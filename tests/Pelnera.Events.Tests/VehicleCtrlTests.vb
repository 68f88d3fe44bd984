Imports WindowsControlLibrary

''' <summary>
''' FrmVehicleCtrl: a command's radio button shows that command's page; the send button sends the
''' page's command to the vehicles checked in the tree, through FrmMain's send queue.
''' </summary>
Public Class VehicleCtrlTests

    Private Shared Function OpenWithCheckedVehicle() As Pelnera.FrmVehicleCtrl
        Dim f As New Pelnera.FrmVehicleCtrl
        f.Show()
        Dim v = Client.Vehicle()
        Dim group As New TreeNode("G1") With {.Name = "1", .Tag = "group"}
        Dim car As New TreeNode(v.VehicleNO) With {.Name = v.TerminalID, .Tag = ModuleGroupTree.GetCheckedNodeTypeStr(EnumCheckedNodeType.Vehicle)}
        group.Nodes.Add(car)
        f.TreeViewVehicleControl.Nodes.Clear()
        f.TreeViewVehicleControl.Nodes.Add(group)
        car.Checked = True
        Return f
    End Function


    <Fact>
    Public Sub APageChosenByItsTabChecksItsRadioButton()
        Client.LoggedIn()
        Dim f = OpenWithCheckedVehicle()
        Try
            f.TabControlCmdPara.SelectTab("ClassMyTabPageSleep")
            Assert.True(f.RadioButtonSleep.Checked)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheListenPageAsksANumberExceptForAQuery()
        Client.LoggedIn()
        Dim f = OpenWithCheckedVehicle()
        Try
            f.RadioButtonTalk.Checked = True
            Assert.True(f.MaskedTextBoxListenNo.Enabled)
            f.RadioButtonQueryNo.Checked = True
            Assert.False(f.MaskedTextBoxListenNo.Enabled)
            f.RadioButtonSetNo.Checked = True
            Assert.True(f.MaskedTextBoxListenNo.Enabled)
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
