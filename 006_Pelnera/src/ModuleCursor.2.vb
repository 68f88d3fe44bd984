''' <summary>
''' Configures a GMap control for the chosen tool. DragButton is reset to the right button first, so
''' only Pan and MultSelection end up dragging with the left button. Point, edit, select, zoom-box
''' and measuring tools get a cross cursor, and Identify gets an arrow. Pan, ZoomIn, ZoomOut and
''' MultSelection hand the control to Functions helpers instead of setting a cursor here. After the
''' Select, whatever cursor is current is tagged with GetCursorTagStr(t), including when t matches
''' no case and the previous cursor remains. Any exception is logged and the rest of the setup is
''' skipped.
''' </summary>
Module ModuleCursor

    Sub SetCursor(ByRef g As GMap.NET.WindowsForms.GMapControl, ByVal t As WindowsControlLibrary.EnumCursorType)
        Try
            With g
                .DragButton = Windows.Forms.MouseButtons.Right
                Select Case t
                    Case WindowsControlLibrary.EnumCursorType.Cursor_AddPoint
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_EditObject
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_MovePoint
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_Scroll
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_Select
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_SelectRect
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_Zoom
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_MeasureLength
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Cursor_MeasureArea
                        .Cursor = Cursors.Cross
                    Case WindowsControlLibrary.EnumCursorType.Identify
                        .Cursor = Cursors.Arrow
                    Case WindowsControlLibrary.EnumCursorType.Pan
                        .DragButton = Windows.Forms.MouseButtons.Left
                        Functions.Pan(g)
                    Case WindowsControlLibrary.EnumCursorType.ZoomIn
                        Functions.ZoomInCursor(g)
                    Case WindowsControlLibrary.EnumCursorType.ZoomOut
                        Functions.ZoomOutCursor(g)
                    Case WindowsControlLibrary.EnumCursorType.MultSelection
                        .DragButton = Windows.Forms.MouseButtons.Left
                        Functions.Pan(g)
                End Select
                .Cursor.Tag = WindowsControlLibrary.ModulePublicFunction.GetCursorTagStr(t)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetCursor")
        End Try

    End Sub

End Module
