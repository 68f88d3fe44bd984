''' <summary>
''' The map tools of the track window (its tool strip and context menu): zoom in and out, pan,
''' arrow, measure, centre on the track; and the check boxes that show or hide the track line and
''' the track points.
''' </summary>
Partial Public Class FrmTrack

    Private Sub ToolStripButtonZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomIn.Click, ToolStripMenuItemZoomIN.Click
        ZoomIn(GMapControlTrack)
    End Sub

    Private Sub ToolStripButtonZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomOut.Click, ToolStripMenuItemZoomOut.Click
        ZoomOut(GMapControlTrack)
    End Sub

    Private Sub ToolStripButtonPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPan.Click, ToolStripMenuItemPan.Click
        Pan(GMapControlTrack)
    End Sub

    Private Sub ToolStripButtonArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonArrow.Click, ToolStripMenuItemArrow.Click
        GMapControlTrack.Cursor.Tag = WindowsControlLibrary.ModulePublicFunction.GetCursorTagStr(WindowsControlLibrary.EnumCursorType.Arrow)
    End Sub

    Private Sub ToolStripButtonDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDistance.Click
        DoDistanceCal(GMapControlTrack, tempPts, lyrTemp)
        DisDistance(GMapControlTrack)
    End Sub

    ''' <summary>With the distance tool on, a left click on the map adds a point to the measured line; its end marker shows the length.</summary>
    Private Sub GMapControlTrack_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GMapControlTrack.MouseClick
        If e.Button = MouseButtons.Left Then DoMapMouseClick(GMapControlTrack, e, lyrTemp, tempPts, "")
    End Sub

    ''' <summary>Fits the map to the track line (or its points when there is no line).</summary>
    Private Sub ToolStripButtonCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCenter.Click
        If trackRoute IsNot Nothing AndAlso trackRoute.Points.Count > 0 Then
            GMapControlTrack.ZoomAndCenterRoute(trackRoute)
        Else
            GMapControlTrack.ZoomAndCenterMarkers(Nothing)
        End If
    End Sub

    Private Sub CheckBoxTrackLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTrackLine.CheckedChanged
        If myTrackLineLyr IsNot Nothing Then myTrackLineLyr.IsVisibile = CheckBoxTrackLine.Checked
        GMapControlTrack.Refresh()
    End Sub

    Private Sub CheckBoxTrackPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTrackPoint.CheckedChanged
        If myTrackPointLyr IsNot Nothing Then myTrackPointLyr.IsVisibile = CheckBoxTrackPoint.Checked
        GMapControlTrack.Refresh()
    End Sub
End Class
