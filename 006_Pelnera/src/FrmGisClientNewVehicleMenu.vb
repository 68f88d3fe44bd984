Imports WindowsControlLibrary

''' <summary>
''' The vehicle menu of the monitor grid: a right click on a row makes its vehicle the one the menu
''' acts on (ToolStripMenuVehicleName); the command items open the vehicle command window on their
''' command's page for that vehicle, the track items follow it or stop following.
''' </summary>
Partial Public Class FrmGisClientNew

    ''' <summary>
    ''' Right-clicking a grid row selects only that row and stores its colVehicleName value in
    ''' ToolStripMenuVehicleName, which every later menu click reads until the next row right-click
    ''' replaces it. The command items all go through CommandForMenuVehicle, which passes the page
    ''' name, the radio button, a menu tab name and the stored vehicle to CallSubFunction. Several
    ''' items then set an extra option on FrmVehicleCtrl. The track items pass the same stored name
    ''' to SetTrAck or call CancelTrAck.
    ''' </summary>
    Private Sub DataGridViewDisp_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewDisp.CellMouseDown
        ' Header clicks (RowIndex -1) and non-right buttons leave the selection and the stored
        ' vehicle unchanged.
        If e.RowIndex < 0 OrElse e.Button <> MouseButtons.Right Then Exit Sub
        ' Clearing first leaves the clicked row as the only selected row.
        Me.DataGridViewDisp.ClearSelection()
        Me.DataGridViewDisp.Rows(e.RowIndex).Selected = True
        Me.ToolStripMenuVehicleName = CStr(Me.DataGridViewDisp.Rows(e.RowIndex).Cells("colVehicleName").Value)
    End Sub

    ''' <summary>Opens a command page of the vehicle command window for the menu's vehicle.</summary>
    Private Sub CommandForMenuVehicle(ByVal tabName As String, ByVal rd As RadioButton, Optional ByVal menuTabName As String = "ClassMyTabPageCustomCmd")
        ' An empty name means no row has been right-clicked yet, so nothing opens.
        If String.IsNullOrEmpty(Me.ToolStripMenuVehicleName) Then Exit Sub
        ' The menu tab is the custom-command tab unless a caller overrides it. The photo item
        ' passes the camera tab instead.
        CallSubFunction(tabName, rd, menuTabName, Me.ToolStripMenuVehicleName)
    End Sub

    Private Sub ToolStripMenuItemSendMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSendMsg.Click
        CommandForMenuVehicle("ClassMyTabPageSendMsg", FrmVehicleCtrl.RadioButtonSendMsg)
    End Sub

    Private Sub ToolStripMenuItemTakePhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTakePhoto.Click
        CommandForMenuVehicle("ClassMyTabPageTakePhoto", FrmVehicleCtrl.RadioButtonTakePhoto, "ClassMyTabPageCameraCmd")
    End Sub

    Private Sub ToolStripMenuItemCutOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCutOff.Click
        ' CutOff and NotCut open the same Cut page and differ only in which option is checked
        ' afterwards.
        CommandForMenuVehicle("ClassMyTabPageCut", FrmVehicleCtrl.RadioButtonCut)
        ' This line runs even when CommandForMenuVehicle exited early because no vehicle was
        ' stored.
        FrmVehicleCtrl.RadioButtonCutOff.Checked = True
    End Sub

    Private Sub ToolStripMenuItemNotCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemNotCut.Click
        CommandForMenuVehicle("ClassMyTabPageCut", FrmVehicleCtrl.RadioButtonCut)
        FrmVehicleCtrl.RadioButtonNotCutOff.Checked = True
    End Sub

    Private Sub ToolStripMenuItemListenStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemListenStart.Click
        CommandForMenuVehicle("ClassMyTabPageListen", FrmVehicleCtrl.RadioButtonListen)
        ' Listen start clears both Talk and SetNo, so neither listen option is checked.
        FrmVehicleCtrl.RadioButtonTalk.Checked = False
        FrmVehicleCtrl.RadioButtonSetNo.Checked = False
    End Sub

    Private Sub ToolStripMenuItemListenQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemListenQuery.Click
        CommandForMenuVehicle("ClassMyTabPageListen", FrmVehicleCtrl.RadioButtonListen)
        ' Query uses the same Listen page as start, with QueryNo checked instead.
        FrmVehicleCtrl.RadioButtonQueryNo.Checked = True
    End Sub

    Private Sub ToolStripMenuItemCancelAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCancelAlert.Click
        CommandForMenuVehicle("ClassMyTabPageCancelAlert", FrmVehicleCtrl.RadioButtonCancelAlert)
    End Sub

    Private Sub ToolStripMenuItemOverSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOverSpeed.Click
        CommandForMenuVehicle("ClassMyTabPageOverSpeed", FrmVehicleCtrl.RadioButtonOverSpeed)
    End Sub

    Private Sub ToolStripMenuItemPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPosition.Click
        CommandForMenuVehicle("ClassMyTabPagePosition", FrmVehicleCtrl.RadioButtonPosition)
    End Sub

    Private Sub ToolStripMenuItemSetInterval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSetInterval.Click
        CommandForMenuVehicle("ClassMyTabPageSetInterval", FrmVehicleCtrl.RadioButtonSetInterval)
    End Sub

    Private Sub ToolStripMenuItemTrAckDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTrAckDo.Click
        ' Following needs a stored vehicle, the same rule CommandForMenuVehicle applies.
        If String.IsNullOrEmpty(Me.ToolStripMenuVehicleName) Then Exit Sub
        SetTrAck(Me.ToolStripMenuVehicleName)
    End Sub

    Private Sub ToolStripMenuItemTrAckCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTrAckCancel.Click
        ' Cancelling does not check the stored vehicle, so it works even before any row has been
        ' right-clicked.
        CancelTrAck()
    End Sub
End Class
