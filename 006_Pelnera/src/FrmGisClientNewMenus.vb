Imports GMap.NET
Imports GMap.NET.MapProviders

''' <summary>
''' The map menus and map tools of the monitor window: each map item shows its provider
''' (Functions.ResetMap, as the GaoDe items do), the tool items and buttons zoom (with a zoom tool on,
''' each click on the map zooms), pan, select, show the whole map, save the view, search a rectangle,
''' and the view list goes to a saved view.
''' </summary>
Partial Public Class FrmGisClientNew

#Region "地图选择"
    ''' <summary>
    ''' Shared by every map item: the reset gets the chosen provider, the GMapMain control and
    ''' isGoogleSateMap. The combo box then shows the name of the provider the map holds afterwards,
    ''' not mapName, and is skipped while the combo box is Nothing.
    ''' </summary>
    Private Sub SelectMap(ByVal mapName As String, ByVal p As GMapProvider)
        Functions.ResetMap(mapName, p, Me.GMapMain, Me.isGoogleSateMap)
        If Me.ComboBoxItemMapSelect IsNot Nothing Then Me.ComboBoxItemMapSelect.Text = Me.GMapMain.MapProvider.Name
    End Sub

    ''' <summary>
    ''' Each map item below only picks a name and a GMapProviders provider; everything else happens
    ''' in SelectMap.
    ''' </summary>
    Private Sub ArcGisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcGisToolStripMenuItem.Click
        SelectMap("ArcGis", GMapProviders.ArcGIS_World_Physical_Map)
    End Sub

    Private Sub Google地形图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Google地形图ToolStripMenuItem.Click
        SelectMap("GoogleTerrain", GMapProviders.GoogleTerrainMap)
    End Sub

    Private Sub MapABCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapABCToolStripMenuItem.Click
        SelectMap("MapABC", GMapProviders.MapABC)
    End Sub

    Private Sub ToolStripMenuItemBingHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBingHybrid.Click
        SelectMap("BingHybrid", GMapProviders.BingHybridMap)
    End Sub

    Private Sub ToolStripMenuItemBingMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBingMap.Click
        SelectMap("BingMap", GMapProviders.BingMap)
    End Sub

    Private Sub ToolStripMenuItemBingSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBingSat.Click
        SelectMap("BingSat", GMapProviders.BingSatelliteMap)
    End Sub

    Private Sub ToolStripMenuItemGoogleMapChinaHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemGoogleMapChinaHybrid.Click
        SelectMap("GoogleChinaHybrid", GMapProviders.GoogleChinaHybridMap)
    End Sub

    Private Sub ToolStripMenuItemYahooMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemYahooMap.Click
        SelectMap("YahooMap", GMapProviders.YahooMap)
    End Sub

    Private Sub ToolStripMenuItemYahooMapHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemYahooMapHybrid.Click
        SelectMap("YahooHybrid", GMapProviders.YahooHybridMap)
    End Sub

    Private Sub ToolStripMenuItemYahooSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemYahooSat.Click
        SelectMap("YahooSat", GMapProviders.YahooSatelliteMap)
    End Sub

    ''' <summary>
    ''' Uses the same provider as ToolStripMenuItemYahooMap; only the name handed to
    ''' Functions.ResetMap differs ("YahooChina" against "YahooMap").
    ''' </summary>
    Private Sub Yahoo中国ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yahoo中国ToolStripMenuItem.Click
        SelectMap("YahooChina", GMapProviders.YahooMap)
    End Sub

    ''' <summary>
    ''' A text box item in the map menu: its Click selects the map just as a menu item's does.
    ''' </summary>
    Private Sub ToolStripTextBoxGoogleHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxGoogleHybrid.Click
        SelectMap("GoogleHybrid", GMapProviders.GoogleHybridMap)
    End Sub

    Private Sub ToolStripTextBoxGoogleMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxGoogleMap.Click
        SelectMap("GoogleMap", GMapProviders.GoogleMap)
    End Sub

    Private Sub ToolStripTextBoxGoogleMapChina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxGoogleMapChina.Click
        SelectMap("GoogleChina", GMapProviders.GoogleChinaMap)
    End Sub

    Private Sub ToolStripTextBoxGoogleSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxGoogleSat.Click
        SelectMap("GoogleSat", GMapProviders.GoogleSatelliteMap)
    End Sub

    ''' <summary>
    ''' The QQ satellite provider, passed to the reset under the name "QQSate".
    ''' </summary>
    Private Sub 卫星ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 卫星ToolStripMenuItem.Click
        SelectMap("QQSate", GMapProviders.QQSateMap)
    End Sub

    Private Sub 百度ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 百度ToolStripMenuItem.Click
        SelectMap("Baidu", GMapProviders.BaiduMap)
    End Sub
#End Region

#Region "地图工具"
    ''' <summary>
    ''' Zooms one step about the current centre; a map click with the zoom tool zooms about the
    ''' clicked point instead.
    ''' </summary>
    Private Sub ToolStripMenuItemZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoomIn.Click
        ZoomIn(GMapMain)
    End Sub

    Private Sub ToolStripMenuItemZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoomOut.Click
        ZoomOut(GMapMain)
    End Sub

    ''' <summary>
    ''' While the zoom-in or zoom-out tool is on (the cursor LoadCurSor tags), a left click on the map centres it on
    ''' the clicked place and zooms it one step; with the distance tool on, a left click adds a point to the measured
    ''' line (DoMapMouseClick) and the status line shows its length.
    ''' </summary>
    Private Sub GMapMain_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GMapMain.MouseClick
        ' Right and middle clicks neither add a measuring point nor zoom.
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' The status text goes to DoMapMouseClick with the temporary layer and its point list, and
        ' whatever distance holds after the call is written back to the status line.
        Dim distance As String = ToolStripStatusLabelDistance.Text
        DoMapMouseClick(GMapMain, e, lyrTemp, tempPts, distance)
        ToolStripStatusLabelDistance.Text = distance
        ' With no tag on the cursor, CStr gives Nothing, which VB compares as an empty string, so
        ' the check below ends the handler.
        Dim tool As String = CStr(GMapMain.Cursor.Tag)
        If tool <> "zoomin" AndAlso tool <> "zoomout" Then Exit Sub
        ' The map is centred on the clicked place before zooming, so that place stays under the
        ' view's centre. For example, a click at pixel (200, 150) becomes that pixel's latitude
        ' and longitude, the map centres there, and then it zooms one step.
        GMapMain.Position = GMapMain.FromLocalToLatLng(e.X, e.Y)
        ' The check above means Else is reached only with the "zoomout" tool.
        If tool = "zoomin" Then ZoomIn(GMapMain) Else ZoomOut(GMapMain)
    End Sub

    Private Sub ToolStripMenuItemPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPan.Click
        Pan(GMapMain)
    End Sub

    Private Sub ToolStripMenuItemArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemArrow.Click
        Arrow()
    End Sub

    ''' <summary>
    ''' The toolbar button and the map menu item both call ShowEntireMap, so they behave the same.
    ''' </summary>
    Private Sub ToolStripButtonFullMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFullMap.Click
        ShowEntireMap()
    End Sub

    Private Sub ToolStripMenuItemEntireMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemEntireMap.Click
        ShowEntireMap()
    End Sub

    ''' <summary>
    ''' SaveView asks for a name and replaces any view saved under the same name.
    ''' </summary>
    Private Sub ToolStripButtonSaveCurrView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSaveCurrView.Click
        SaveView()
    End Sub

    ''' <summary>
    ''' Only sets the cursor tag and GMapCursorName to the vehicle search; the rectangle itself is
    ''' drawn by later mouse actions on the map.
    ''' </summary>
    Private Sub ToolStripButtonSearchRect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchRect.Click
        SearchRect(WindowsControlLibrary.EnumCursorType.SearchVehicle)
    End Sub

    ''' <summary>Goes to the saved view chosen in the list.</summary>
    Private Sub ComboBoxViewList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxViewList.SelectedIndexChanged
        ' With nothing selected, SelectedItem is Nothing and CStr gives Nothing. SaveView never
        ' stores an empty name, so such views come only from the list file.
        Dim name As String = CStr(Me.ComboBoxViewList.SelectedItem)
        ' Find returns the first view with that name; SaveView removes same-named views before
        ' adding, so names it writes are unique.
        Dim v As PublicClass.ViewList = viewList.Find(Function(x) x.ViewName = name)
        ' Latitude (Y) goes first and longitude (X) second, the reverse of how SaveView fills X
        ' and Y. The Single zoom is rounded by CInt with banker's rounding: 12.5 becomes 12 and
        ' 13.5 becomes 14.
        If v IsNot Nothing Then SetCurrentView(v.Y, v.X, CInt(v.Zoom), GMapMain)
    End Sub
#End Region
End Class
