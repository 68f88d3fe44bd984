' Bridges the application's MMapPoint and MMLine geometry to GMap.NET objects. Points map X to
' longitude and Y to latitude. Lines become routes or polygons with a pen built from the line's
' colour and width, and points become Google-style markers labelled with the point name. The layer
' helpers load these objects into overlays, toggle visibility of whole collections, and hide items
' matched by tooltip text or name.
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary.Mapx
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary

Module ModuleMM2GMAP

    ''' <summary>
    ''' Points are appended to the existing line rather than replacing its points. Coordinates are
    ''' narrowed to Single, which keeps about seven significant digits, so 116.397128 becomes
    ''' roughly 116.3971.
    ''' </summary>
    Public Sub ConvertPtsToLine(ByRef ml As MMLine, ByVal pts As List(Of GMap.NET.PointLatLng))
        For Each p As GMap.NET.PointLatLng In pts
            ml.AddPt(New MMapPoint(CSng(p.Lng), CSng(p.Lat)))
        Next
    End Sub
    Public Function ConvertMPoint2GPoint(ByVal p As MMapPoint) As GMap.NET.PointLatLng
        ' PointLatLng takes latitude first, so Y is passed before X.
        Dim gp As New GMap.NET.PointLatLng(p.Y, p.X)
        Return gp
    End Function
    Public Function ConvertMLine2GRoute(ByVal mml As MMLine) As GMapRoute
        Dim arrPt() As MMapPoint = mml.pts
        Dim result As New List(Of GMap.NET.PointLatLng)
        For Each p As MMapPoint In arrPt
            result.Add(ConvertMPoint2GPoint(p))
        Next
        Dim gr As GMapRoute
        gr = New GMapRoute(result, mml.infoName)
        Using b As New System.Drawing.SolidBrush(mml.lineColor)
            gr.Stroke = New Pen(b, mml.lineWidth)
            ' IsHitTestVisible lets the route take part in mouse hit testing on the map.
            gr.IsHitTestVisible = True
        End Using
        Return gr
    End Function
    Public Function ConvertMLine2GPolygon(ByVal mml As MMLine) As GMapPolygon
        Dim arrPt() As MMapPoint = mml.pts
        Dim result As New List(Of GMap.NET.PointLatLng)
        For Each p As MMapPoint In arrPt
            result.Add(ConvertMPoint2GPoint(p))
        Next
        ' The result is returned by assigning to the function name; there is no explicit Return.
        ConvertMLine2GPolygon = New GMapPolygon(result, mml.infoName)
        ' Adding 100 to the packed ARGB integer raises the blue byte by 100 and carries into green
        ' past 255. For example, opaque red 0xFFFF0000 becomes 0xFFFF0064.
        Using b As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(mml.lineColor.ToArgb + 100))
            ConvertMLine2GPolygon.Stroke = New Pen(b, mml.lineWidth)
            ConvertMLine2GPolygon.IsHitTestVisible = True
        End Using
    End Function
    Public Function CreateMarker(ByVal pt As MMapPoint) As GMap.NET.WindowsForms.GMapMarker
        Dim mtype As GMarkerGoogleType
        ' The marker icon is chosen by a raw numeric GMarkerGoogleType value rather than a named
        ' member.
        mtype = 94
        Dim gp As New GMap.NET.PointLatLng(pt.Y, pt.X)
        Dim marker As New GMarkerGoogle(mtype, gp)
        With marker
            ' The point name is both the Tag and the always-visible tooltip. HideSinglePoints
            ' later matches markers by this tooltip text.
            .Tag = pt.PtName
            .ToolTipMode = MarkerTooltipMode.Always
            .ToolTipText = pt.PtName
        End With
        Return marker
    End Function
#Region "地图上显示标注点"
    ''' <summary>
    ''' 在制定图层上画标注点（不判重）
    ''' </summary>
    ''' <param name="lyr"></param>
    ''' <param name="ptsList"></param>
    ''' <remarks></remarks>
    Public Sub DrawPTListOnLyr(ByVal lyr As GMap.NET.WindowsForms.GMapOverlay, ByVal ptsList As List(Of NetLibrary.Mapx.MMapPoint), ByVal isOnlyAdd As Boolean)
        Try
            With lyr
                ' When isOnlyAdd is False, existing markers are cleared first. When it is True,
                ' the new markers are appended. Duplicates are not checked in either case.
                If Not isOnlyAdd Then
                    .Markers.Clear()
                End If
                For Each p As NetLibrary.Mapx.MMapPoint In ptsList
                    .Markers.Add(CreateMarker(p))
                Next
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DrawPTListOnLyr")
        End Try
    End Sub
#End Region

#Region "地图上显示路线"
    ''' <summary>
    ''' 在制定图层上画GMapPolygon
    ''' </summary>
    ''' <param name="lyr">要在其上面画的图层</param>
    ''' <param name="routeList">目标列表</param>
    ''' <remarks></remarks>
    Public Sub DrawRegionListOnLyr(ByVal lyr As GMap.NET.WindowsForms.GMapOverlay, ByVal routeList As List(Of GMap.NET.WindowsForms.GMapPolygon))
        Try
            With lyr
                ' Unlike DrawPTListOnLyr, this always clears existing polygons, so routeList
                ' replaces the layer's polygon contents.
                .Polygons.Clear()
                For Each Routes As GMap.NET.WindowsForms.GMapPolygon In routeList
                    .Polygons.Add(Routes)
                Next
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DrawRegionListOnLyr")
        End Try
    End Sub
#End Region

#Region "LAYER所有操作"

    ''' <summary>
    ''' Sets the same visibility on every item in the collection. DisplayAllRoutes and
    ''' DisplayAllRegions do the same for routes and polygons.
    ''' </summary>
    Public Sub DisplayAllPoints(ByVal display As Boolean, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapMarker))
        For Each gmarker As GMap.NET.WindowsForms.GMapMarker In mks
            gmarker.IsVisible = display
        Next
    End Sub
    Public Sub DisplayAllRoutes(ByVal display As Boolean, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapRoute))
        For Each gmarker As GMap.NET.WindowsForms.GMapRoute In mks
            gmarker.IsVisible = display
        Next
    End Sub
    Public Sub DisplayAllRegions(ByVal display As Boolean, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapPolygon))
        For Each gmarker As GMap.NET.WindowsForms.GMapPolygon In mks
            gmarker.IsVisible = display
        Next
    End Sub
    ''' <summary>
    ''' With hideAllOther True, every marker whose tooltip differs from gmarker's is hidden, and
    ''' matching markers keep their current visibility. With False, only the first marker with the
    ''' same tooltip is hidden, then the sub exits.
    ''' </summary>
    Public Sub HideSinglePoints(ByVal hideAllOther As Boolean, ByVal gmarker As GMap.NET.WindowsForms.GMapMarker, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapMarker))
        For Each m As GMap.NET.WindowsForms.GMapMarker In mks
            If hideAllOther Then
                If m.ToolTipText <> gmarker.ToolTipText Then
                    m.IsVisible = False
                End If
            Else
                If m.ToolTipText = gmarker.ToolTipText Then
                    m.IsVisible = False
                    Exit Sub
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Same rules as HideSinglePoints, but routes are matched by Name instead of tooltip text.
    ''' </summary>
    Public Sub HideSingleRoutes(ByVal hideAllOther As Boolean, ByVal gmarker As GMap.NET.WindowsForms.GMapRoute, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapRoute))
        For Each m As GMap.NET.WindowsForms.GMapRoute In mks
            If hideAllOther Then
                If m.Name <> gmarker.Name Then
                    m.IsVisible = False
                End If
            Else
                If m.Name = gmarker.Name Then
                    m.IsVisible = False
                    Exit Sub
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Same rules as HideSinglePoints, but polygons are matched by Name.
    ''' </summary>
    Public Sub HideSingleRegions(ByVal hideAllOther As Boolean, ByVal gmarker As GMap.NET.WindowsForms.GMapPolygon, ByVal mks As GMap.NET.ObjectModel.ObservableCollectionThreadSafe(Of GMap.NET.WindowsForms.GMapPolygon))
        For Each m As GMap.NET.WindowsForms.GMapPolygon In mks
            If hideAllOther Then
                If m.Name <> gmarker.Name Then
                    m.IsVisible = False
                End If
            Else
                If m.Name = gmarker.Name Then
                    m.IsVisible = False
                    Exit Sub
                End If
            End If

        Next
    End Sub
#End Region

End Module
