' Resizes the photo window by a factor of 1.5 per step, either from the menu items or from the
' mouse wheel while the middle button is held.
Imports WeifenLuo.WinFormsUI.Docking

Public Class FormSinglePhoto

    Private Sub 放大ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        ZoomIn()
    End Sub

    Sub ZoomIn()
        ' CInt rounds each step: 400x300 becomes 600x450 and returns to 400x300, but some sizes
        ' can drift by a pixel after an in/out pair.
        Me.Width = CInt(Me.Width * 1.5)
        Me.Height = CInt(Me.Height * 1.5)
    End Sub

    Sub ZoomOut()
        Me.Height = CInt(Me.Height / 1.5)
        Me.Width = CInt(Me.Width / 1.5)
    End Sub

    Private Sub ToolStripMenuItemZoomIn_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemZoomIn.Click
        ZoomOut()
    End Sub

    Private Sub FormSinglePhoto_MouseCaptureChanged(sender As Object, e As EventArgs) Handles Me.MouseCaptureChanged
    End Sub

    Private Sub FormSinglePhoto_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Only wheel turns made while the middle button is down resize the window; plain scrolling
        ' falls through the Select and does nothing.
        Select Case e.Button
            Case MouseButtons.Middle
                If e.Delta > 0 Then
                    ZoomIn()
                Else
                    ZoomOut()
                End If
        End Select
    End Sub

End Class
