''' <summary>
''' Recenters the main GIS window's map on a search result picked from the list, passing longitude
''' before latitude. The selected item is cast to ClassSearchPoint, and failures are logged rather
''' than shown.
''' </summary>
Public Class FormSearchAddrList

    Private Sub ComboBoxList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxList.SelectedIndexChanged
        Try
            Dim point As ClassSearchPoint = ComboBoxList.SelectedItem
            With FrmGisClientNew
                If point IsNot Nothing Then
                    Call MapCenter(point.Lng, point.Lat, .GMapMain, False)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxList_SelectedIndexChanged")
        End Try
    End Sub

End Class
