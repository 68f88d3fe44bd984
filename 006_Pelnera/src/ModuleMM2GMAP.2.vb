' Bridges map objects (MMapPoint, MMLine) to GMap.NET overlay items and controls their visibility.
' MMapPoint keeps longitude in X and latitude in Y, while PointLatLng takes latitude first, so
' every conversion swaps the order. The converters build routes, polygons and markers, the Draw
' methods load them into overlays, and the Display/Hide methods only toggle IsVisible. The Hide
' methods match items by tooltip text or Name.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Module ModuleMM2GMAP
    ''' <summary>
    ''' Appends the points in list order, passing Lng as X and Lat as Y. An empty list leaves the
    ''' line unchanged.
    ''' </summary>
    Public Sub ConvertPtsToLine(ByRef ml As WindowsControlLibrary.Mapx.MMLine, _
                                ByVal pts As List(Of PointLatLng))
        For Each pLatLng As PointLatLng In pts
            ml.AddPt(New NetLibrary.Mapx.MMapPoint(pLatLng.Lng, pLatLng.Lat))
        Next
    End Sub
    ''' <summary>
    ''' Swaps the axes back, so a point with X=116.4 and Y=39.9 becomes PointLatLng(39.9, 116.4).
    ''' </summary>
    Public Function ConvertMPoint2GPoint(ByVal p As NetLibrary.Mapx.MMapPoint) As PointLatLng
        Dim gp As New PointLatLng(p.Y, p.X)
        Return gp
    End Function

    ''' <summary>
    ''' 将MLine转换为GRoute
    ''' </summary>
    ''' <param name="mml"></param>
    ''' <returns></returns>
    Public Function ConvertMLine2GRoute(ByVal mml As WindowsControlLibrary.Mapx.MMLine) As GMapRoute
        ' Vertices are converted in their stored order, so the route follows the line. The route
        ' is named after infoName, which HideSingleRoutes compares.
        Dim myPts As NetLibrary.Mapx.MMapPoint() = mml.pts
        Dim gPts As New List(Of PointLatLng)
        For Each Pt As NetLibrary.Mapx.MMapPoint In myPts
            gPts.Add(ConvertMPoint2GPoint(Pt))
        Next
        Dim gRoute As New GMapRoute(gPts, mml.infoName)
        ' The brush only serves to build the pen and is disposed when the block ends.
        ' IsHitTestVisible lets the route receive mouse hits.
        Using bru As New SolidBrush(mml.lineColor)
            gRoute.Stroke = New Pen(bru, mml.lineWidth)
            gRoute.IsHitTestVisible = True
        End Using
        Return gRoute
    End Function
    ''' <summary>
    ''' 将MLine转换为GPolygon
    ''' </summary>
    ''' <param name="mml"></param>
    ''' <returns></returns>
    Public Function ConvertMLine2GPolygon(ByVal mml As WindowsControlLibrary.Mapx.MMLine) As GMapPolygon
        Dim myPts As NetLibrary.Mapx.MMapPoint() = mml.pts
        Dim gPts As New List(Of PointLatLng)
        For Each Pt As NetLibrary.Mapx.MMapPoint In myPts
            gPts.Add(ConvertMPoint2GPoint(Pt))
        Next
        Dim gRoute As New GMapPolygon(gPts, mml.infoName)
        ' Adding 100 to the packed ARGB integer changes the low byte, carrying upward on overflow.
        ' For example, opaque red &HFFFF0000 becomes &HFFFF0064, while white (-1) becomes 99,
        ' which has alpha 0.
        Using bru As New SolidBrush(Color.FromArgb(mml.lineColor.ToArgb + 100))
            gRoute.Stroke = New Pen(bru, mml.lineWidth)
            gRoute.IsHitTestVisible = True
        End Using
        Return gRoute
    End Function
    Public Function CreateMarker(ByVal pt As NetLibrary.Mapx.MMapPoint) As GMapMarker
        ' The marker type comes from a numeric cast and is placed at latitude Y, longitude X.
        ' PtName becomes both Tag and tooltip, and HideSinglePoints matches on that tooltip.
        Dim gm As New Markers.GMarkerGoogle(CType(94, Markers.GMarkerGoogleType), New PointLatLng(pt.Y, pt.X), 0, 0, False)
        With gm
            .Tag = pt.PtName
            .ToolTipMode = MarkerTooltipMode.Always
            .ToolTipText = pt.PtName
        End With
        Return gm
    End Function
    ''' <summary>
    ''' When isOnlyAdd is True, markers are appended to the existing ones; when False, the overlay
    ''' is cleared first. If an exception is logged partway, the markers added before it stay.
    ''' </summary>
    Public Sub DrawPTListOnLyr(ByVal lyr As GMapOverlay, ByVal ptsList As List(Of NetLibrary.Mapx.MMapPoint), ByVal isOnlyAdd As Boolean)
        Try
            With lyr
                If Not isOnlyAdd Then
                    .Markers.Clear()
                End If

                For Each p As NetLibrary.Mapx.MMapPoint In ptsList
                    .Markers.Add(CreateMarker(p))
                Next
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DrawPTListOnLyr")
        End Try
    End Sub
    ''' <summary>
    ''' Always replaces every polygon in the overlay with the list's items. If adding fails after
    ''' the clear, the overlay is left partly filled or empty.
    ''' </summary>
    Public Sub DrawRegionListOnLyr(ByVal lyr As GMap.NET.WindowsForms.GMapOverlay, ByVal routeList As List(Of GMap.NET.WindowsForms.GMapPolygon))
        Try
            With lyr
                .Polygons.Clear()
                For Each gp As GMapPolygon In routeList
                    .Polygons.Add(gp)
                Next
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DrawRegionListOnLyr")
        End Try
    End Sub
    ''' <summary>
    ''' These three methods only set IsVisible on each item in the collection; nothing is added or
    ''' removed.
    ''' </summary>
    Public Sub DisplayAllPoints(ByVal display As Boolean, _
                              ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapMarker))
        For Each gm As GMapMarker In mks
            gm.IsVisible = display
        Next
    End Sub
    Public Sub DisplayAllRoutes(ByVal display As Boolean, _
                              ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapRoute))
        For Each gm As GMapRoute In mks
            gm.IsVisible = display
        Next
    End Sub
    Public Sub DisplayAllRegions(ByVal display As Boolean, _
                             ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapPolygon))
        For Each gm As GMapPolygon In mks
            gm.IsVisible = display
        Next
    End Sub

    ''' <summary>
    ''' With hideAllOther True, every marker whose tooltip differs is hidden and matching ones are
    ''' left as they are. With False, only the first matching marker is hidden. For tooltips A,B,A
    ''' and a target of A, True hides B, while False hides only the first A.
    ''' </summary>
    Public Sub HideSinglePoints(ByVal hideAllOther As Boolean, ByVal gmarker As GMapMarker, _
                                ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapMarker))
        For Each gm As GMapMarker In mks
            If hideAllOther Then
                If gm.ToolTipText <> gmarker.ToolTipText Then
                    gm.IsVisible = False
                End If
            Else
                If gm.ToolTipText = gmarker.ToolTipText Then
                    gm.IsVisible = False
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the same hiding rule as HideSinglePoints, but compares route Name.
    ''' </summary>
    Public Sub HideSingleRoutes(ByVal hideAllOther As Boolean, ByVal gmarker As GMapRoute, _
                                ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapRoute))
        For Each gm As GMapRoute In mks
            If hideAllOther Then
                If gm.Name <> gmarker.Name Then
                    gm.IsVisible = False
                End If
            Else
                If gm.Name = gmarker.Name Then
                    gm.IsVisible = False
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the same hiding rule as HideSinglePoints, but compares polygon Name.
    ''' </summary>
    Public Sub HideSingleRegions(ByVal hideAllOther As Boolean, ByVal gmarker As GMapPolygon, _
                            ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapPolygon))
        For Each gm As GMapPolygon In mks
            If hideAllOther Then
                If gm.Name <> gmarker.Name Then
                    gm.IsVisible = False
                End If
            Else
                If gm.Name = gmarker.Name Then
                    gm.IsVisible = False
                    Exit For
                End If
            End If
        Next
    End Sub
End Module
