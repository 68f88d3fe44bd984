' Links the vehicle search combo box to the registered-vehicle grid. A pick in the combo box looks
' up matching vehicles in FrmMain.vehicleRegInfolist, finds the grid row for the first match by
' vehicle number, then scrolls to it and selects it. Selecting a grid row in turn records its
' index in clickedRow and passes it to DisplayFirstRow to show that vehicle's details.
Imports WindowsControlLibrary

Partial Public Class FormRegVehicleInfo
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' Index of the first selected grid row, updated on each selection change.
    ''' </summary>
    Private clickedRow As Integer

    Friend WithEvents ComboBoxSearchVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelVehicleName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents colVehicleName As System.Windows.Forms.DataGridViewTextBoxColumn

    '添加车辆到datagridview列表
    Private Delegate Sub DelegateDataGridViewListAdd(ByVal vi As ClassVehicleInfo)

    '刷新表格
    Private Delegate Sub DelegateFrmRegVehicleListInvoke()


    '在combox下拉列表中选择车辆编号触发事件
    Private Sub ComboBoxSearchVehicle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSearchVehicle.SelectedIndexChanged
        Try
            With ComboBoxSearchVehicle

                ' With an empty item list the handler does nothing.
                If .Items.Count > 0 Then
                    Dim text As String = Trim(.Text)
                    Dim searchType As PublicClass.ComboxDisplayTypeCn = LabelVehicleName.Tag

                    Dim matchedVehicles As List(Of ClassVehicleInfo) = GetComboxVehicleRefresh(ConvertHashtableToList(FrmMain.vehicleRegInfolist), text, LabelVehicleName)

                    ' Only the first matched vehicle is used, even when several match the entered
                    ' text.
                    If matchedVehicles IsNot Nothing AndAlso matchedVehicles.Count > 0 Then

                        Dim gridRow As DataGridViewRow = GetDataGridViewRowByVehicleNo(matchedVehicles(0).VehicleNO)

                        If gridRow IsNot Nothing Then
                            gridRow.Visible = True

                            ' The row is made visible first, because DataGridView will not scroll
                            ' to a hidden row.
                            DataGridViewList.FirstDisplayedScrollingRowIndex = gridRow.Index
                            ' Full-row mode makes the selection cover the whole row, and the
                            ' change raises SelectionChanged, which displays the details.
                            DataGridViewList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            With gridRow
                                .Visible = True
                                .Selected = True
                            End With
                            Return
                        End If
                    End If

                End If
            End With
        Catch ex As Exception
            ' Failures are logged, not shown to the user.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxSearchVehicle_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' GetDataGridViewRowByVehicleNo 函数。根据车辆编号返回需要的行
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataGridViewRowByVehicleNo(ByVal vno As String) As DataGridViewRow
        Try
            For Each dgr As DataGridViewRow In DataGridViewList.Rows
                ' Compares the cell value late-bound against vno; the first equal row wins.
                If dgr.Cells("colVehicleName").Value = vno Then
                    Return dgr
                End If
            Next
        Catch ex As Exception
        End Try
        ' Reached when no row matches or the loop throws, so callers must check for Nothing.
        Return Nothing
    End Function


    ''' <summary>
    ''' 选择行时显示行的信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridViewList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewList.SelectionChanged
        Try
            With DataGridViewList
                If .SelectedRows.Count > 0 Then
                    ' With several rows selected, only the first in SelectedRows is used.
                    clickedRow = .SelectedRows.Item(0).Index
                    DisplayFirstRow(clickedRow)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message + "CellMouseDown", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub txtHalfCostOil_MaskInputRejected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MaskInputRejectedEventArgs) Handles txtHalfCostOil.MaskInputRejected

    End Sub

End Class
