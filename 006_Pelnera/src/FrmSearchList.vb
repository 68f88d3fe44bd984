Imports WindowsControlLibrary

''' <summary>
''' The vehicle finder docked left after login: the vehicles of FrmMain.vehiclelist whose plate
''' number, terminal id or group holds the text typed in the box.
''' </summary>
Public Class FrmSearchList

    Private Sub FrmSearchList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        With Me.DataGridViewSearch.Columns
            If .Count = 0 Then
                .Add("ColumnVno", "车牌号")
                .Add("ColumnTid", "终端号")
                .Add("ColumnGroup", "组名")
            End If
        End With
        ShowList(String.Empty)
    End Sub

    Private Sub TextBoxSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxSearch.TextChanged
        ShowList(Trim(Me.TextBoxSearch.Text))
    End Sub

    ''' <summary>Lists the vehicles matching the text (all of them for an empty text), by plate number.</summary>
    Public Sub ShowList(ByVal key As String)
        Try
            Dim vl As List(Of ClassVehicleInfo) = ConvertHashtableToList(FrmMain.vehiclelist)
            Me.DataGridViewSearch.Rows.Clear()
            If vl Is Nothing Then Exit Sub
            For Each v As ClassVehicleInfo In vl.OrderBy(Function(x) x.VehicleNO)
                If key.Length = 0 OrElse (v.VehicleNO & "").Contains(key) OrElse (v.TId & "").Contains(key) OrElse (v.groupName & "").Contains(key) Then
                    Me.DataGridViewSearch.Rows.Add(v.VehicleNO, v.TId, v.groupName)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmSearchList.ShowList")
        End Try
    End Sub
End Class
