' Switches the map control's interaction mode. Drawing, measuring and tagging modes show a
' crosshair, the idle mode shows an arrow, and pan, zoom and map-switch modes hand off to the
' Functions helpers. Right-button dragging is restored first, so only pan and map-switch turn on
' left-button dragging. Afterwards the mode's tag string is stored on the current cursor so it can
' be read back later. Exceptions are logged and not rethrown.
Imports WindowsControlLibrary.ModulePublicFunction
Imports WindowsControlLibrary

Module ModuleCursor
    Public Sub SetCursor(ByRef g As GMap.NET.WindowsForms.GMapControl, ByVal t As EnumCursorType)
        Try
            With g
                ' This reset runs on every call so left-button dragging from a previous pan mode
                ' does not carry over into drawing modes.
                .DragButton = Windows.Forms.MouseButtons.Right
                Select Case t
                    Case EnumCursorType.EnumCursorCircleOneCenter
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorCircleTwoRaduis
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorCircleTwoRaduisObb
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorDelFeature
                        .Cursor = Cursors.Cross

                    Case EnumCursorType.EnumCursorFreehand
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorLine1
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorMeterDis
                        .Cursor = Cursors.Cross
                    Case EnumCursorType.EnumCursorPt
                        .Cursor = Cursors.Cross

                    Case EnumCursorType.EnumCursorTagPoint
                        .Cursor = Cursors.Cross

                    Case EnumCursorType.EnumCursorNothing
                        .Cursor = Cursors.Arrow
                    ' Pan and map-switch are handled identically: left-drag plus Functions.Pan.
                    Case EnumCursorType.EnumCursorPan
                        .DragButton = Windows.Forms.MouseButtons.Left
                        Functions.Pan(g)
                    ' The zoom branches leave the cursor to the helpers and keep right-button
                    ' dragging.
                    Case EnumCursorType.EnumCursorZoomIn
                        Functions.ZoomInCursor(g)
                    Case EnumCursorType.EnumCursorZoomOut
                        Functions.ZoomOutCursor(g)
                    Case EnumCursorType.EnumCursorMapSwitch
                        .DragButton = Windows.Forms.MouseButtons.Left
                        Functions.Pan(g)

                End Select
                ' This runs after the Select, so the tag goes on whichever cursor is on the
                ' control once the chosen branch has finished. A cursor type not listed in the
                ' Select keeps the previous cursor but still gets its own tag.
                .Cursor.Tag = GetCursorTagStr(t)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetCursor")
        End Try
    End Sub
End Module
