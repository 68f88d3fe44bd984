' Centres the main client's map on the search point chosen in the combo box, ignores an empty
' selection, and logs any error instead of raising it.
Imports CommonDll.ClassMyLog
Imports WindowsControlLibrary

Public Class FormSearchAddrList

    Private Sub ComboBoxList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxList.SelectedIndexChanged
        Try
            Dim csp As ClassSearchPoint = ComboBoxList.SelectedItem
            With _frmGisClientNew
                If csp IsNot Nothing Then
                    MapCenter(csp.Lng, csp.Lat, .GMapMain, False)
                End If
            End With

        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ComboBoxList_SelectedIndexChanged")
        End Try
    End Sub
End Class
