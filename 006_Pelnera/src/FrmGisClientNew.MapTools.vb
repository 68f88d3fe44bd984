''' <summary>
''' The monitor map's clicks for the tools that wait for them. 增加点 sends the point of the click under
''' the name given (Map_POINT); 增加线 and 增加区域 take each click as a corner, drawn on the temporary
''' layer, and a double click sends the line or zone (Map_LINE, Map_ZONE); the center's answer saves it
''' and draws it again with the saved ones (FrmMain.CmdPt/CmdLn/CmdZone). 区域查车 and 路线查车 (and
''' FrmPassHere's 选择) take a rectangle, from the click on one corner to the click on the other: 区域查车
''' lists the monitor grid's vehicles whose marker is inside it in FrmPassHere's result list, 路线查车
''' hands it to FrmPassHere's rectangle rows. FormNavigation's 起点/终点 take the next click.
''' </summary>
Partial Public Class FrmGisClientNew

    ''' <summary>The line or zone being drawn, as it shows on the temporary layer.</summary>
    Private drawnShape As GMap.NET.MapRoute

    Private Sub GMapMain_MapToolMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GMapMain.MouseClick
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim p As GMap.NET.PointLatLng = GMapMain.FromLocalToLatLng(e.X, e.Y)
        If GMapCursorName = "navistartpoint" Then FormNavigation.NaviStartPoint = p
        If GMapCursorName = "naviendpoint" Then FormNavigation.NaviEndPoint = p
        If GMapCursorName.StartsWith("navi") Then
            GMapCursorName = String.Empty
            Exit Sub
        End If
        CreateTempLyr(GMapMain, myTempPointLyr)
        Dim tool As WindowsControlLibrary.EnumCursorType = WindowsControlLibrary.ModulePublicFunction.GetCursorTypeFromStr(GMapMain.Cursor.Tag)
        Select Case tool
            Case WindowsControlLibrary.EnumCursorType.AddPoint, WindowsControlLibrary.EnumCursorType.AddCustom
                Dim pt As New MMapPoint(CSng(p.Lng), CSng(p.Lat)) With {.PtName = myAddLineName, .IsVisible = True}
                FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.Map_POINT, WindowsControlLibrary.EnumSubCmdType._add, pt.ToString)
                Arrow()
            Case WindowsControlLibrary.EnumCursorType.AddLine, WindowsControlLibrary.EnumCursorType.AddZone
                MMapPoints.Add(p)
                myTempPointLyr.Routes.Remove(TryCast(drawnShape, GMap.NET.WindowsForms.GMapRoute))
                myTempPointLyr.Polygons.Remove(TryCast(drawnShape, GMap.NET.WindowsForms.GMapPolygon))
                If tool = WindowsControlLibrary.EnumCursorType.AddLine Then
                    drawnShape = ConvertMLine2GRoute(DrawnLine())
                    myTempPointLyr.Routes.Add(drawnShape)
                Else
                    drawnShape = ConvertMLine2GPolygon(DrawnLine())
                    myTempPointLyr.Polygons.Add(drawnShape)
                End If
            Case WindowsControlLibrary.EnumCursorType.SearchRect, WindowsControlLibrary.EnumCursorType.SearchPasshere
                If gRecPolyGon Is Nothing Then
                    gRecPolyGon = New GMap.NET.WindowsForms.GMapPolygon(New List(Of GMap.NET.PointLatLng) From {p}, "rect")
                    myTempPointLyr.Polygons.Add(gRecPolyGon)
                    Exit Sub
                End If
                SetRectCorner(p)
                myTempPointLyr.Polygons.Remove(gRecPolyGon)
                Dim p1 As GMap.NET.PointLatLng = GetLeftTopPoint(gRecPolyGon.Points)
                Dim p2 As GMap.NET.PointLatLng = GetRightBottomPoint(gRecPolyGon.Points)
                gRecPolyGon = Nothing
                Arrow()
                If tool = WindowsControlLibrary.EnumCursorType.SearchRect Then ListVehiclesIn(New GMap.NET.RectLatLng(p1.Lat, p1.Lng, p2.Lng - p1.Lng, p1.Lat - p2.Lat))
                If tool = WindowsControlLibrary.EnumCursorType.SearchPasshere Then
                    If Not FrmPassHere.Visible Then FrmPassHere.Show(FrmMain)
                    If Not FrmPassHere.IsContainsColumn("ColumnLngLeft") Then FrmPassHere.InitLngLatTable()
                    FrmPassHere.AddSelectedPoints(p1, p2)
                End If
        End Select
    End Sub

    ''' <summary>The rectangle follows the mouse from its first corner.</summary>
    Private Sub GMapMain_MapToolMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GMapMain.MouseMove
        If gRecPolyGon IsNot Nothing Then SetRectCorner(GMapMain.FromLocalToLatLng(e.X, e.Y))
    End Sub

    ''' <summary>The rectangle from its first corner to this one, its four corners in turn.</summary>
    Private Sub SetRectCorner(ByVal p As GMap.NET.PointLatLng)
        Dim first As GMap.NET.PointLatLng = gRecPolyGon.Points(0)
        gRecPolyGon.Points.Clear()
        gRecPolyGon.Points.AddRange({first, New GMap.NET.PointLatLng(first.Lat, p.Lng), p, New GMap.NET.PointLatLng(p.Lat, first.Lng)})
        GMapMain.Invalidate()
    End Sub

    ''' <summary>A double click ends the line or zone being drawn and sends it to the center.</summary>
    Private Sub GMapMain_MapToolMouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GMapMain.MouseDoubleClick
        Dim tool As WindowsControlLibrary.EnumCursorType = WindowsControlLibrary.ModulePublicFunction.GetCursorTypeFromStr(GMapMain.Cursor.Tag)
        If (tool <> WindowsControlLibrary.EnumCursorType.AddLine AndAlso tool <> WindowsControlLibrary.EnumCursorType.AddZone) OrElse MMapPoints.Count < 2 Then Exit Sub
        FrmMain.SendMsgToComm(If(tool = WindowsControlLibrary.EnumCursorType.AddLine, WindowsControlLibrary.EnumCommCmd.Map_LINE, WindowsControlLibrary.EnumCommCmd.Map_ZONE), WindowsControlLibrary.EnumSubCmdType._add, DrawnLine().ToStringRoadPointsForTrans)
        MMapPoints.Clear()
        Arrow()
    End Sub

    ''' <summary>The line or zone of the clicked corners, with the name, colour and width chosen for it.</summary>
    Private Function DrawnLine() As WindowsControlLibrary.Mapx.MMLine
        Dim ml As New WindowsControlLibrary.Mapx.MMLine With {.infoName = myAddLineName, .lineColor = myAddLineColor, .lineWidth = myAddLineWith, .isVisible = True}
        ConvertPtsToLine(ml, MMapPoints)
        ml.ReinitPoints()
        Return ml
    End Function

    ''' <summary>Lists in FrmPassHere's results the rows of the monitor grid whose vehicle's marker is inside the area.</summary>
    Private Sub ListVehiclesIn(ByVal area As GMap.NET.RectLatLng)
        If Not FrmPassHere.Visible Then FrmPassHere.Show(FrmMain)
        FrmPassHere.DataGridViewPassHere.Rows.Clear()
        FrmPassHere.InitTable()
        For Each r As DataGridViewRow In DataGridViewDisp.Rows
            Dim m As GMap.NET.WindowsForms.Markers.GMarkerGoogle = GetGMarkerIndex(CStr(r.Cells("colVehicleName").Value), lyrMyLayer)
            If m IsNot Nothing AndAlso area.Contains(m.Position) Then
                FrmPassHere.DataGridViewPassHere.Rows.Add(r.Cells("ColGroupName").Value, r.Cells("colVehicleName").Value, r.Cells("colVehicleSpeed").Value, r.Cells("ColAreaName").Value,
                                                          r.Cells("colDate").Value, r.Cells("colAngle").Value, r.Cells("colLongtitude").Value, r.Cells("colLatitude").Value, r.Cells("ColumnTerminalID").Value)
            End If
        Next
    End Sub
End Class
