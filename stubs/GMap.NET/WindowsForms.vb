' Stand-in for the GMap.NET WinForms control and its overlays, markers, routes and polygons.
' It holds what the client hands it and answers position/pixel conversions with Web Mercator,
' drawing only a blank background with the routes, polygons and markers as plain shapes, and over them
' the tooltips whose ToolTipMode is Always as text in a box; a drag with its DragButton moves its position.
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.ObjectModel
Imports GMap.NET.Projections

Namespace GMap.NET.WindowsForms

    Public Enum HelperLineOptions
        DontShow
        ShowAlways
        ShowOnModifierKey
    End Enum

    Public Enum ScaleModes
        [Integer]
        Fractional
    End Enum

    Public Enum MarkerTooltipMode
        OnMouseOver
        Never
        Always
    End Enum

    ''' <summary>The map control: a view centred on Position at a zoom level, showing overlays.</summary>
    Public Class GMapControl
        Inherits UserControl

        Private positionValue As PointLatLng = New PointLatLng(0, 0)
        Private zoomValue As Double = 0
        Private providerValue As GMapProvider = EmptyProvider.Instance

        Public ReadOnly Property Overlays As New ObservableCollectionThreadSafe(Of GMapOverlay)
        Public ReadOnly Property Manager As GMaps = GMaps.Instance

        Public Event OnPositionChanged(point As PointLatLng)
        Public Event OnMapZoomChanged()
        Public Event OnMapTypeChanged(type As GMapProvider)

        Public Sub New()
            DoubleBuffered = True
            AddHandler Overlays.CollectionChanged,
                Sub(s, e)
                    If e.NewItems IsNot Nothing Then
                        For Each o As GMapOverlay In e.NewItems
                            o.Control = Me
                        Next
                    End If
                    Invalidate()
                End Sub
        End Sub

        Public Property MapProvider As GMapProvider
            Get
                Return providerValue
            End Get
            Set(value As GMapProvider)
                If value Is Nothing Then value = EmptyProvider.Instance
                If value IsNot providerValue Then
                    providerValue = value
                    RaiseEvent OnMapTypeChanged(value)
                    Invalidate()
                End If
            End Set
        End Property

        Public Property Position As PointLatLng
            Get
                Return positionValue
            End Get
            Set(value As PointLatLng)
                positionValue = value
                RaiseEvent OnPositionChanged(value)
                Invalidate()
            End Set
        End Property

        Public Property Zoom As Double
            Get
                Return zoomValue
            End Get
            Set(value As Double)
                If MaxZoom > 0 Then value = Math.Min(value, MaxZoom)
                value = Math.Max(value, MinZoom)
                If ScaleMode = ScaleModes.Integer Then value = Math.Round(value)
                If value <> zoomValue Then
                    zoomValue = value
                    RaiseEvent OnMapZoomChanged()
                    Invalidate()
                End If
            End Set
        End Property

        Public Property MinZoom As Integer = 0
        Public Property MaxZoom As Integer = 21
        Public Property ScaleMode As ScaleModes = ScaleModes.Integer
        ''' <summary>
        ''' Bearing, GrayScaleMode, NegativeMode, HelperLineOption, ShowTileGridLines, ShowCenter
        ''' and MapScaleInfoEnabled are only stored here, and drawing never reads them. GMap.NET
        ''' uses them to rotate the view, recolour tiles, and draw helper lines, a tile grid, a
        ''' centre cross and a scale.
        ''' </summary>
        Public Property Bearing As Single
        Public Property CanDragMap As Boolean = True
        Public Property DragButton As MouseButtons = MouseButtons.Right
        Public Property CursorBefore As Cursor
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property EmptyTileText As String = ""
        Public Property GrayScaleMode As Boolean
        Public Property NegativeMode As Boolean
        Public Property HelperLineOption As HelperLineOptions = HelperLineOptions.DontShow
        Public Property LevelsKeepInMemmory As Integer = 5
        Public Property MarkersEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property RetryLoadTile As Integer
        Public Property SelectedAreaFillColor As Color
        Public Property ShowTileGridLines As Boolean
        Public Property ShowCenter As Boolean = True
        Public Property MapScaleInfoEnabled As Boolean
        Public Property ForceDoubleBuffer As Boolean
        Public Property IgnoreMarkerOnMouseWheel As Boolean
        ''' <summary>
        ''' The mouse wheel does not zoom this control, so MouseWheelZoomType and
        ''' IgnoreMarkerOnMouseWheel change nothing. In GMap.NET the wheel zooms the map.
        ''' </summary>
        Public Property MouseWheelZoomType As MouseWheelZoomType = MouseWheelZoomType.MousePositionAndCenter

        ''' <summary>Where a drag with DragButton began on the control, and the position the view had then.</summary>
        Private dragStart As Point?
        Private dragFrom As PointLatLng

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If CanDragMap AndAlso e.Button = DragButton Then
                dragStart = e.Location
                dragFrom = positionValue
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>A drag moves the view with the mouse: the place under the pointer stays under it.</summary>
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If dragStart.HasValue Then
                Dim c As PointF = MercatorProjection.FromLatLngToPixel(dragFrom.Lat, dragFrom.Lng, zoomValue)
                Position = MercatorProjection.FromPixelToLatLng(c.X - (e.X - dragStart.Value.X), c.Y - (e.Y - dragStart.Value.Y), zoomValue)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If e.Button = DragButton Then dragStart = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>Pixel of the view centre in the world bitmap of the current zoom.</summary>
        Private Function CenterPixel() As PointF
            Return MercatorProjection.FromLatLngToPixel(positionValue.Lat, positionValue.Lng, zoomValue)
        End Function

        ''' <summary>The position under a point of the control.</summary>
        Public Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim c As PointF = CenterPixel()
            Return MercatorProjection.FromPixelToLatLng(c.X + x - Width / 2.0, c.Y + y - Height / 2.0, zoomValue)
        End Function

        ''' <summary>The point of the control that shows a position.</summary>
        Public Function FromLatLngToLocal(point As PointLatLng) As GPoint
            Dim c As PointF = CenterPixel()
            Dim p As PointF = MercatorProjection.FromLatLngToPixel(point.Lat, point.Lng, zoomValue)
            Return New GPoint(CLng(p.X - c.X + Width / 2.0), CLng(p.Y - c.Y + Height / 2.0))
        End Function

        ''' <summary>The area the view shows.</summary>
        Public ReadOnly Property ViewArea As RectLatLng
            Get
                Dim tl As PointLatLng = FromLocalToLatLng(0, 0)
                Dim br As PointLatLng = FromLocalToLatLng(Width, Height)
                Return New RectLatLng(tl.Lat, tl.Lng, br.Lng - tl.Lng, tl.Lat - br.Lat)
            End Get
        End Property

        ''' <summary>Centres the view on an area and takes the largest zoom at which it fits.</summary>
        Public Function SetZoomToFitRect(rect As RectLatLng) As Boolean
            If rect.WidthLng <= 0 AndAlso rect.HeightLat <= 0 Then
                Position = New PointLatLng(rect.Lat, rect.Lng)
                Return True
            End If
            Position = New PointLatLng(rect.Lat - rect.HeightLat / 2, rect.Lng + rect.WidthLng / 2)
            Dim z As Integer = MaxZoom
            Do While z > MinZoom
                Dim a As PointF = MercatorProjection.FromLatLngToPixel(rect.Lat, rect.Lng, z)
                Dim b As PointF = MercatorProjection.FromLatLngToPixel(rect.Lat - rect.HeightLat, rect.Lng + rect.WidthLng, z)
                If Math.Abs(b.X - a.X) <= Math.Max(Width, 1) AndAlso Math.Abs(b.Y - a.Y) <= Math.Max(Height, 1) Then Exit Do
                z -= 1
            Loop
            Zoom = z
            Return True
        End Function

        Private Shared Function Bounds(points As IEnumerable(Of PointLatLng)) As RectLatLng?
            If Not points.Any() Then Return Nothing
            Dim top As Double = points.Max(Function(p) p.Lat), bottom As Double = points.Min(Function(p) p.Lat)
            Dim left As Double = points.Min(Function(p) p.Lng), right As Double = points.Max(Function(p) p.Lng)
            Return New RectLatLng(top, left, right - left, top - bottom)
        End Function

        Public Function GetRectOfAllMarkers(overlayId As String) As RectLatLng?
            Dim pts = Overlays.Where(Function(o) overlayId Is Nothing OrElse o.Id = overlayId).SelectMany(Function(o) o.Markers.Where(Function(m) m.IsVisible).Select(Function(m) m.Position)).ToList()
            Return Bounds(pts)
        End Function

        Public Function ZoomAndCenterMarkers(overlayId As String) As Boolean
            Dim r = GetRectOfAllMarkers(overlayId)
            If r.HasValue Then Return SetZoomToFitRect(r.Value)
            Return False
        End Function

        Public Function ZoomAndCenterRoute(route As MapRoute) As Boolean
            Dim r = Bounds(route.Points)
            If r.HasValue Then Return SetZoomToFitRect(r.Value)
            Return False
        End Function

        Public Function ZoomAndCenterRoutes(overlayId As String) As Boolean
            Dim r = Bounds(Overlays.Where(Function(o) overlayId Is Nothing OrElse o.Id = overlayId).SelectMany(Function(o) o.Routes.SelectMany(Function(x) x.Points)).ToList())
            If r.HasValue Then Return SetZoomToFitRect(r.Value)
            Return False
        End Function

        ''' <summary>
        ''' This only repaints. The stub draws no tiles, so there is nothing to reload, unlike
        ''' GMap.NET, which reloads the provider's tiles.
        ''' </summary>
        Public Sub ReloadMap()
            Invalidate()
        End Sub

        ''' <summary>A picture of the control as it is drawn.</summary>
        Public Function ToImage() As Image
            Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            Using g As Graphics = Graphics.FromImage(bmp)
                DrawMap(g)
            End Using
            Return bmp
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            DrawMap(e.Graphics)
        End Sub

        Private Function ToLocalPoint(p As PointLatLng) As Point
            Dim l As GPoint = FromLatLngToLocal(p)
            Return New Point(CInt(Math.Max(Integer.MinValue / 2, Math.Min(Integer.MaxValue / 2, l.X))), CInt(Math.Max(Integer.MinValue / 2, Math.Min(Integer.MaxValue / 2, l.Y))))
        End Function

        ''' <summary>Blank background, then each visible overlay's polygons, routes and markers, then the markers' Always tooltips.</summary>
        Private Sub DrawMap(g As Graphics)
            ' No tiles are drawn, whatever MapProvider is set. The background is EmptyTileColor,
            ' or WhiteSmoke when that colour is fully transparent. GMap.NET fills this area with
            ' the provider's tiles.
            g.Clear(If(EmptyTileColor.A = 0, Color.WhiteSmoke, EmptyTileColor))
            For Each o As GMapOverlay In Overlays.ToList()
                If Not o.IsVisibile Then Continue For
                If PolygonsEnabled Then
                    For Each pg As GMapPolygon In o.Polygons.ToList()
                        If pg.IsVisible AndAlso pg.Points.Count > 1 Then
                            Dim pts = pg.Points.Select(AddressOf ToLocalPoint).ToArray()
                            g.FillPolygon(pg.Fill, pts)
                            g.DrawPolygon(pg.Stroke, pts)
                        End If
                    Next
                End If
                If RoutesEnabled Then
                    For Each r As GMapRoute In o.Routes.ToList()
                        If r.IsVisible AndAlso r.Points.Count > 1 Then g.DrawLines(r.Stroke, r.Points.Select(AddressOf ToLocalPoint).ToArray())
                    Next
                End If
                If MarkersEnabled Then
                    For Each m As GMapMarker In o.Markers.ToList()
                        If m.IsVisible Then
                            Dim p As Point = ToLocalPoint(m.Position)
                            ' Offset is not added to LocalPosition here. GMap.NET shifts the
                            ' marker's drawn point by it.
                            m.LocalPosition = p
                            m.OnRender(g)
                        End If
                    Next
                End If
            Next
            If MarkersEnabled Then
                For Each o As GMapOverlay In Overlays.ToList()
                    If Not o.IsVisibile Then Continue For
                    For Each m As GMapMarker In o.Markers.ToList()
                        ' Only Always tooltips are drawn here, so an OnMouseOver tooltip never
                        ' appears. GMap.NET shows it while the pointer is over the marker.
                        If m.IsVisible AndAlso m.ToolTipMode = MarkerTooltipMode.Always AndAlso Not String.IsNullOrEmpty(m.ToolTipText) Then m.ToolTip.OnRender(g)
                    Next
                Next
            End If
        End Sub
    End Class

    ''' <summary>A named layer of markers, routes and polygons.</summary>
    Public Class GMapOverlay
        Public Property Id As String
        Public Property Control As GMapControl
        ''' <summary>
        ''' Setting IsVisibile does not repaint the control in this stub. GMap.NET refreshes the
        ''' control when the value changes, so here the change shows only at the next paint, for
        ''' example after ReloadMap.
        ''' </summary>
        Public Property IsVisibile As Boolean = True
        Public ReadOnly Property Markers As New ObservableCollectionThreadSafe(Of GMapMarker)
        Public ReadOnly Property Routes As New ObservableCollectionThreadSafe(Of GMapRoute)
        Public ReadOnly Property Polygons As New ObservableCollectionThreadSafe(Of GMapPolygon)

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(id As String)
            Me.Id = id
            AddHandler Markers.CollectionChanged, Sub(s, e) SetOverlay(e.NewItems)
            AddHandler Routes.CollectionChanged, Sub(s, e) SetOverlay(e.NewItems)
            AddHandler Polygons.CollectionChanged, Sub(s, e) SetOverlay(e.NewItems)
        End Sub

        Private Sub SetOverlay(items As IList)
            If items IsNot Nothing Then
                For Each i As Object In items
                    If TypeOf i Is GMapMarker Then CType(i, GMapMarker).Overlay = Me
                    If TypeOf i Is GMapRoute Then CType(i, GMapRoute).Overlay = Me
                    If TypeOf i Is GMapPolygon Then CType(i, GMapPolygon).Overlay = Me
                Next
            End If
            Control?.Invalidate()
        End Sub

        Public Sub Clear()
            Markers.Clear()
            Routes.Clear()
            Polygons.Clear()
        End Sub
    End Class

    ''' <summary>A marker at a position, with its tooltip text.</summary>
    Public MustInherit Class GMapMarker
        Public Property Position As PointLatLng
        Public Property LocalPosition As Point
        Public Property Overlay As GMapOverlay
        Public Property Tag As Object
        Public Property ToolTipText As String
        Public Property ToolTipMode As MarkerTooltipMode = MarkerTooltipMode.OnMouseOver
        Public Property ToolTip As ToolTips.GMapToolTip
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean = True
        Public Property Size As Size = New Size(8, 8)
        Public Property Offset As Point

        Protected Sub New(pos As PointLatLng)
            Position = pos
            ToolTip = New ToolTips.GMapRoundedToolTip(Me)
        End Sub

        ''' <summary>Draws the marker as a plain dot at its local position.</summary>
        Public Overridable Sub OnRender(g As Graphics)
            ' GMap.NET's base marker draws nothing. Here any marker that does not override
            ' OnRender is drawn as a red dot of Size, centred on LocalPosition.
            g.FillEllipse(Brushes.Red, LocalPosition.X - Size.Width \ 2, LocalPosition.Y - Size.Height \ 2, Size.Width, Size.Height)
        End Sub
    End Class

    ''' <summary>A route drawn as a line.</summary>
    Public Class GMapRoute
        Inherits MapRoute
        Public Property Overlay As GMapOverlay
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean
        Public Stroke As New Pen(Color.FromArgb(144, Color.MidnightBlue), 5)

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            MyBase.New(points, name)
        End Sub
    End Class

    ''' <summary>A closed area.</summary>
    Public Class GMapPolygon
        Inherits MapRoute
        Public Property Overlay As GMapOverlay
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean
        Public Stroke As New Pen(Color.FromArgb(155, Color.MidnightBlue), 5)
        Public Fill As Brush = New SolidBrush(Color.FromArgb(62, Color.AliceBlue))

        Public Sub New(points As List(Of PointLatLng), name As String)
            MyBase.New(points, name)
        End Sub

        ''' <summary>Whether a position lies inside the polygon (ray casting).</summary>
        Public Function IsInside(p As PointLatLng) As Boolean
            Dim inside As Boolean = False
            Dim j As Integer = Points.Count - 1
            For i As Integer = 0 To Points.Count - 1
                If ((Points(i).Lat > p.Lat) <> (Points(j).Lat > p.Lat)) AndAlso
                   (p.Lng < (Points(j).Lng - Points(i).Lng) * (p.Lat - Points(i).Lat) / (Points(j).Lat - Points(i).Lat) + Points(i).Lng) Then
                    inside = Not inside
                End If
                j = i
            Next
            Return inside
        End Function
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    ''' <summary>An icon marker of a given type; the fork adds heading and speed for vehicle icons.</summary>
    Public Class GMarkerGoogle
        Inherits GMapMarker
        Public ReadOnly Property Type As GMarkerGoogleType
        Public Property Bearing As Int16
        Public Property Speed As Int16
        Public Property IsDot As Boolean
        ''' <summary>The fork's alert marker: while IsAnimateNow it is drawn with a ring in AnimateColor.</summary>
        Public Property IsAnimateNow As Boolean
        Public Property AnimateColor As Color = Color.Red
        Public ReadOnly Property Bitmap As Bitmap

        Public Sub New(p As PointLatLng, type As GMarkerGoogleType)
            MyBase.New(p)
            Me.Type = type
        End Sub

        Public Sub New(p As PointLatLng, bitmap As Bitmap)
            MyBase.New(p)
            Me.Bitmap = bitmap
        End Sub

        Public Sub New(type As GMarkerGoogleType, p As PointLatLng, Optional bearing As Int16 = 0, Optional speed As Int16 = 0, Optional isDot As Boolean = False)
            MyBase.New(p)
            Me.Type = type
            Me.Bearing = bearing
            Me.Speed = speed
            Me.IsDot = isDot
        End Sub

        Public Overrides Sub OnRender(g As Graphics)
            If Bitmap IsNot Nothing Then
                g.DrawImage(Bitmap, LocalPosition.X - Bitmap.Width \ 2, LocalPosition.Y - Bitmap.Height)
                Return
            End If
            ' Instead of GMap.NET's icon bitmaps, a typed marker is drawn as a dot. Its colour is
            ' the first listed colour name found in the type's name, and it stays red when none
            ' matches. For example, a name containing "green" but none of the earlier names gives
            ' Color.Green.
            Dim name As String = Type.ToString()
            Dim c As Color = Color.Red
            For Each col As String In {"black", "blue", "brown", "cyan", "green", "purple", "red", "orange", "yellow", "pink", "gray", "white"}
                If name.Contains(col) Then c = Color.FromName(col) : Exit For
            Next
            Using b As New SolidBrush(c)
                g.FillEllipse(b, LocalPosition.X - Size.Width \ 2, LocalPosition.Y - Size.Height \ 2, Size.Width, Size.Height)
            End Using
            If IsAnimateNow Then
                Using p As New Pen(AnimateColor, 2)
                    g.DrawEllipse(p, LocalPosition.X - Size.Width, LocalPosition.Y - Size.Height, Size.Width * 2, Size.Height * 2)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>A cross at a position.</summary>
    Public Class GMarkerCross
        Inherits GMapMarker
        Public Pen As New Pen(Brushes.Red, 1)

        Public Sub New(p As PointLatLng)
            MyBase.New(p)
        End Sub

        Public Sub New(p As PointLatLng?)
            MyBase.New(p.GetValueOrDefault())
        End Sub

        Public Overrides Sub OnRender(g As Graphics)
            g.DrawLine(Pen, LocalPosition.X - 5, LocalPosition.Y, LocalPosition.X + 5, LocalPosition.Y)
            g.DrawLine(Pen, LocalPosition.X, LocalPosition.Y - 5, LocalPosition.X, LocalPosition.Y + 5)
        End Sub
    End Class
End Namespace

Namespace GMap.NET.WindowsForms.ToolTips
    ''' <summary>The tooltip of a marker: its text is the marker's ToolTipText.</summary>
    Public Class GMapToolTip
        Public ReadOnly Marker As GMapMarker
        Public Property Font As Font = SystemFonts.DefaultFont
        Public Property Foreground As Brush = Brushes.Navy
        Public Property Fill As Brush = Brushes.White
        Public Property Stroke As Pen = Pens.Navy
        Public Property TextPadding As Size = New Size(10, 10)
        Public Property Offset As Point = New Point(14, -44)

        Public Sub New(marker As GMapMarker)
            Me.Marker = marker
        End Sub

        ''' <summary>Draws the marker's text in a box at its local position plus Offset: Fill, a Stroke border, Foreground text in Font, TextPadding around it.</summary>
        Public Overridable Sub OnRender(g As Graphics)
            Dim s As SizeF = g.MeasureString(Marker.ToolTipText, Font)
            Dim r As New Rectangle(Marker.LocalPosition.X + Offset.X, Marker.LocalPosition.Y + Offset.Y, CInt(Math.Ceiling(s.Width)) + TextPadding.Width * 2, CInt(Math.Ceiling(s.Height)) + TextPadding.Height * 2)
            g.FillRectangle(Fill, r)
            g.DrawRectangle(Stroke, r)
            g.DrawString(Marker.ToolTipText, Font, Foreground, r.X + TextPadding.Width, r.Y + TextPadding.Height)
        End Sub
    End Class

    ''' <summary>
    ''' The rounded and balloon tooltips draw the same plain rectangle as GMapToolTip in this stub.
    ''' GMap.NET draws a rounded box and a balloon shape for them.
    ''' </summary>
    Public Class GMapRoundedToolTip
        Inherits GMapToolTip
        Public Sub New(marker As GMapMarker)
            MyBase.New(marker)
        End Sub
    End Class

    Public Class GMapBaloonToolTip
        Inherits GMapToolTip
        Public Sub New(marker As GMapMarker)
            MyBase.New(marker)
        End Sub
    End Class
End Namespace
