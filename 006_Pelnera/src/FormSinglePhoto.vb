''' <summary>
''' Resizes the photo form by a factor of 1.5 in either direction, with menu items and the mouse
''' wheel all routed through ZoomIn and ZoomOut.
''' </summary>
Public Class FormSinglePhoto
    Private Sub 放大ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 放大ToolStripMenuItem.Click
        ZoomIn()
    End Sub
    Public Sub ZoomIn()
        With Me
            ' Width and Height are whole pixels, so each product is rounded back to an integer:
            ' 200 becomes 300, 201 becomes 302.
            .Width *= 1.5
            .Height *= 1.5
        End With
    End Sub
    Public Sub ZoomOut()
        With Me
            ' Divides each side by 1.5, so 300 returns to 200.
            .Height /= 1.5
            .Width /= 1.5
        End With
    End Sub

    ''' <summary>
    ''' This item shrinks the form through ZoomOut.
    ''' </summary>
    Private Sub ToolStripMenuItemZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoomIn.Click
        ZoomOut()
    End Sub

    Private Sub FormSinglePhoto_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseCaptureChanged

    End Sub

    Private Sub FormSinglePhoto_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Zooms only when the event reports the middle button; a positive Delta enlarges, and zero
        ' or negative shrinks.
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Middle
                If e.Delta > 0 Then
                    ZoomIn()
                Else
                    ZoomOut()
                End If
        End Select
    End Sub
End Class
