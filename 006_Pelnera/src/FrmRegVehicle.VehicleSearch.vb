' Lets the user pick a vehicle in the search combo box and jumps the vehicle grid to that
' vehicle's row. The combo text filters the main form's vehicle list, and the first match's number
' is looked up in the grid's vehicle-name column. Selecting that row raises the grid's
' SelectionChanged event, which records the row index and shows its details through
' DisplayFirstRow.
Imports System
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class FrmRegVehicle
    Inherits WindowsControlLibrary.MyControls.YWinForm

    Private Sub ComboBoxSearchVehicle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxSearchVehicle.SelectedIndexChanged
        Try
            With ComboBoxSearchVehicle
                If .Items.Count > 0 Then
                    Dim strVehicleNo As String = Trim(.Text)
                    Dim CoboxType As PublicClass.ComboxDisplayTypeCn = CType(LabelVehicleName.Tag, PublicClass.ComboxDisplayTypeCn)
                    ' The main form's shared vehicle hashtable is converted and filtered by the
                    ' trimmed combo text, and only the first match is used.
                    Dim ComboxList As List(Of ClassVehicleInfo) = GetComboxVehicleRefresh(ConvertHashtableToList(My.Forms.FrmMain.vehiclelist), strVehicleNo, LabelVehicleName)
                    If ComboxList IsNot Nothing AndAlso ComboxList.Count > 0 Then
                        Dim dgrowIndex As DataGridViewRow = GetDataGridViewRowByVehicleNo(ComboxList(0).VehicleNO)

                        If dgrowIndex IsNot Nothing Then
                            ' The row must be visible before it can become the first displayed
                            ' scrolling row, or assigning that index throws.
                            dgrowIndex.Visible = True
                            DataGridViewList.FirstDisplayedScrollingRowIndex = dgrowIndex.Index
                            ' SelectedRows is filled only in a row-based selection mode, and the
                            ' SelectionChanged handler reads it.
                            DataGridViewList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                            With dgrowIndex
                                .Visible = True
                                .Selected = True
                            End With
                            Exit Sub
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxSearchVehicle_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first row whose vehicle-name cell equals the number, or Nothing when there is no
    ''' match or the scan throws.
    ''' </summary>
    Public Function GetDataGridViewRowByVehicleNo(ByVal vno As String) As DataGridViewRow

        Try
            For Each row As DataGridViewRow In DataGridViewList.Rows
                If row.Cells("colVehicleName").Value = vno Then
                    Return row
                End If
            Next
        Catch ex As Exception
        End Try

        Return Nothing
    End Function


    Private Sub DataGridViewList_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewList.SelectionChanged
        Try
            With DataGridViewList
                If .SelectedRows.Count > 0 Then
                    ' With several rows selected, only the first entry in SelectedRows drives the
                    ' display.
                    clickedRow = .SelectedRows.Item(0).Index
                    DisplayFirstRow(clickedRow)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "CellMouseDown", MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
