' Shared helpers for a vehicle-tracking client built on GMap.NET and WeifenLuo docking. They cover
' message boxes and dock skins, map overlays, cursor and zoom tools, distance measuring, vehicle
' marker drawing, group and vehicle lookups, and report table and grid setup. Map tool state lives
' on the control: LoadCurSor and DisDistance write a mode string into g.Cursor.Tag, and
' DoMapMouseClick and DoDistanceCal read or reset it, so a tool must be selected before clicks are
' handled. DrawCar picks a coloured marker factory from alarm, speed, load and ignition state,
' then adds the marker tagged with the plate or replaces the existing one. The report helpers work
' as a set: InitDataTable defines the columns that AddRowsToDataTable fills and SetDgvForOil
' styles, and most routines log exceptions instead of rethrowing them.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports System.Globalization.CultureInfo
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET
Imports System.Math
Imports GMap.NET.WindowsForms

Partial Module Functions
    ''' <summary>
    ''' Provider classification kept at module level. InitGmap has a ByRef parameter with the same
    ''' name, which hides this field inside that method, so InitGmap changes the field only when a
    ''' caller passes it as the argument.
    ''' </summary>
    Public isGoogleSateMap As EnumIsGoogleMap

    ''' <summary>
    ''' Read once from My.Settings when the module is first used, so a later change to the setting
    ''' is not seen here. DrawCar checks it only for stopped, non-alarm vehicles, to decide whether
    ''' the load state or only the ignition state picks the marker colour.
    ''' </summary>
    Private isCheckLoadOn As Boolean = My.Settings.appIsCheckLoadOn

    ''' <summary>
    ''' Cache of loaded cursor files, keyed by full path. LoadCurSor fills it and nothing empties
    ''' it, so each .cur file is read from disk once and every map control that asks for it shares
    ''' the same Cursor object.
    ''' </summary>
    Private loadedCursors As New Dictionary(Of String, Cursor)

    ''' <summary>
    ''' 统一展示的消息框
    ''' </summary>
    ''' <param name="msgContent"></param>
    ''' <remarks></remarks>
    Public Sub ShowMsgBox(ByVal msgContent As String)
        ' The title comes from GetDisplayTitle, which builds a new ClassIniManager and reads the
        ' INI value on every call, so an edited title appears on the next message without a
        ' restart.
        ShowMsgBox(msgContent, GetDisplayTitle)
    End Sub


    Public Sub ShowMsgBox(ByVal msgContent As String, ByVal btnType As MsgBoxStyle, ByVal title As String)
        MessageBox.Show(FrmMain, msgContent, title, MessageBoxButtons.OK)
    End Sub

    ''' <summary>
    ''' 统一展示 转换语言
    ''' </summary>
    ''' <param name="msgContent"></param>
    ''' <param name="title"></param>
    ''' <remarks></remarks>
    Public Sub ShowMsgBox(ByVal msgContent As String, ByVal title As String)
        ' The owner is the FrmMain default instance, so the box is modal to the main window. The
        ' box shows a single OK button.
        MessageBox.Show(FrmMain, msgContent, title, MessageBoxButtons.OK)
    End Sub

    Public Sub ShowAlertMsgBox(ByVal msgContent As String, ByVal title As String)
        ShowMsgBox(msgContent, "车辆报警")
    End Sub

    ''' <summary>
    ''' Builds a fresh auto-hide strip skin on each call. The start and end gradient colours are
    ''' equal, so the vertical gradient paints as a solid dark fill. Tabs are slightly darker with
    ''' light text, and a new Font object is created on every call and kept by the skin.
    ''' </summary>
    Public Function GetAutoHideSkin() As WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin
        Dim skin As New WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin()

        skin.DockStripGradient.StartColor = Color.FromArgb(52, 52, 52)
        skin.DockStripGradient.EndColor = Color.FromArgb(52, 52, 52)
        skin.DockStripGradient.LinearGradientMode = Drawing.Drawing2D.LinearGradientMode.Vertical

        skin.TabGradient.StartColor = Color.FromArgb(33, 33, 33)
        skin.TabGradient.EndColor = Color.FromArgb(33, 33, 33)

        skin.TabGradient.TextColor = Color.FromArgb(228, 228, 228)

        skin.TextFont = New Font("Showcard Gothic", 10)

        Return skin
    End Function

    ''' <summary>
    ''' 获取dockcontent的skin属性
    ''' </summary>
    ''' <returns>skin属性</returns>
    ''' <remarks></remarks>
    Public Function GetDockSkin() As WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin
        ' Builds a fresh document tab-strip skin on each call. A light vertical gradient sits
        ' behind the tabs. The active tab is solid blue with white text and inactive tabs are
        ' solid grey, using the same equal-colour trick for solid fills.
        Dim skin As New WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin()

        With skin.DocumentGradient

            .DockStripGradient.LinearGradientMode = Drawing.Drawing2D.LinearGradientMode.Vertical
            .DockStripGradient.StartColor = Color.FromArgb(255, 255, 255)
            .DockStripGradient.EndColor = Color.FromArgb(241, 242, 244)

            .ActiveTabGradient.StartColor = Color.FromArgb(113, 150, 219)
            .ActiveTabGradient.EndColor = Color.FromArgb(113, 150, 219)
            .ActiveTabGradient.TextColor = Color.White

            .InactiveTabGradient.StartColor = Color.FromArgb(147, 147, 147)
            .InactiveTabGradient.EndColor = Color.FromArgb(147, 147, 147)
            .InactiveTabGradient.TextColor = Color.FromArgb(215, 215, 215)
        End With
        skin.TextFont = New Font("SketchFlow Print", 10)
        Return skin
    End Function

    ''' <summary>
    ''' GPS分公司设置网站版权
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCopyRight() As String

        Dim myIni As New ClassIniManager("pelnera")
        Return myIni.ReadIniValue(ClassIniManager.EnumINI.appCopyRight)
    End Function

    ''' <summary>
    ''' 获取网易图标的标题
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDisplayTitle() As String
        ' Same per-call INI read as GetCopyRight, for the title that the one-argument ShowMsgBox
        ' uses.
        Dim myIni As New ClassIniManager("pelnera")
        Return myIni.ReadIniValue(ClassIniManager.EnumINI.appDisplayTitle)
    End Function

    Public Function GetValideStr(ByVal isValide As EnumIsValideGps) As String
        ' The display text is the enum member name itself, so renaming an EnumIsValideGps member
        ' changes what users see. A value with no named member yields Nothing.
        Return [Enum].GetName(GetType(EnumIsValideGps), isValide)
    End Function

    Public Function GetYesNoStr(ByVal b As Boolean) As String
        If b Then
            Return "是"
        Else
            Return "否"
        End If
    End Function

    Public Function GetPowerOnStr(ByVal isPowerOn As EnumIsPowerOn) As String
        ' Same member-name lookup as GetValideStr. An undefined EnumIsPowerOn value yields
        ' Nothing.
        Return [Enum].GetName(GetType(EnumIsPowerOn), isPowerOn)
    End Function

    ''' <summary>
    ''' 返回加载状态
    ''' </summary>
    ''' <param name="isLoadOn"></param>
    ''' <param name="loadOnFalseStr">空重车</param>
    ''' <param name="loadOnTrueStr">满重车</param>
    ''' <param name="loadOnStopStr">-1</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLoadOnStr(ByVal isLoadOn As EnumLoadOnState, ByVal loadOnFalseStr As String, ByVal loadOnTrueStr As String, ByVal loadOnStopStr As String) As String
        ' Maps the three load states onto caller-supplied labels. Any value outside the three
        ' named cases falls back to loadOnStopStr. When the three labels are distinct,
        ' GetLoadOnStateFromStr turns each result back into the state it came from.
        Select Case isLoadOn
            Case EnumLoadOnState.反转_空载
                Return loadOnFalseStr
            Case EnumLoadOnState.正转_半载
                Return loadOnTrueStr
            Case EnumLoadOnState.停转_保留
                Return loadOnStopStr
            Case Else
                Return loadOnStopStr
        End Select
    End Function


    Public Function GetLoadOnStateFromStr(ByVal loadOnStr As String, ByVal loadOnFalseStr As String, ByVal loadOnTrueStr As String, ByVal loadOnStopStr As String) As EnumLoadOnState
        ' Select Case tests the labels in order, so if two labels are equal the earlier state
        ' wins: with loadOnFalseStr = loadOnTrueStr = "X", the text "X" returns 反转_空载. Text that
        ' matches no label maps to 停转_保留.
        Select Case loadOnStr
            Case loadOnFalseStr
                Return EnumLoadOnState.反转_空载
            Case loadOnTrueStr
                Return EnumLoadOnState.正转_半载
            Case loadOnStopStr
                Return EnumLoadOnState.停转_保留
            Case Else
                Return EnumLoadOnState.停转_保留
        End Select
    End Function

    ''' <summary>
    ''' 判断一个图层是否存在
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="lyrName">图层名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsLyrExist(ByVal g As GMapControl, ByVal lyrName As String) As Boolean
        ' Linear scan over the control's overlays that compares each Id with the name.
        ' CreateTempLyr and CreateSearchLyr use it so they never add a second overlay with their
        ' Id.
        For Each lyr As GMapOverlay In g.Overlays
            If lyr.Id = lyrName Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub CreateTempLyr(ByVal g As GMapControl, ByRef myTempPointLyr As GMapOverlay)
        ' When the overlay already exists, the method returns without assigning myTempPointLyr, so
        ' the caller's variable keeps whatever it held before. The caller must therefore already
        ' hold the existing overlay.
        If IsLyrExist(g, "mytemplyr") Then
            Exit Sub
        End If

        With g.Overlays
            Dim lyr As New GMapOverlay("mytemplyr")
            ' The ByRef argument is set before the overlay is added to the control, so the caller
            ' gets the same instance that the control draws.
            myTempPointLyr = lyr
            lyr.IsVisibile = True
            .Add(lyr)
        End With
    End Sub

    Public Sub CreateSearchLyr(ByVal g As GMapControl, ByRef myTempPointLyr As GMapOverlay)
        ' Same early exit as CreateTempLyr, keyed on the 'mysearchlyr' Id. The ByRef argument is
        ' left unchanged when the overlay exists.
        If IsLyrExist(g, "mysearchlyr") Then
            Exit Sub
        End If

        With g.Overlays
            Dim lyr As New GMapOverlay("mysearchlyr")
            myTempPointLyr = lyr
            lyr.IsVisibile = True
            .Add(lyr)
        End With
    End Sub

    Public Sub CreateAnimationLyr(ByVal g As GMapControl, ByRef lyrMyLayer As GMapOverlay)
        ' There is no existence check here or in the two creators below. Each call adds another
        ' overlay, so calling twice leaves two overlays with the same Id, and only the newer one
        ' is handed back through the ByRef argument.
        With g.Overlays
            Dim myLayer As New GMapOverlay("carlyr")
            lyrMyLayer = myLayer
            myLayer.IsVisibile = True
            .Add(myLayer)
        End With
    End Sub

    ''' <summary>
    ''' 创建轨迹的图层
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="myTrackLineLayer"></param>
    ''' <param name="myTrackPntLyr"></param>
    ''' <remarks></remarks>
    Public Sub CreateTrackPntAndLineLyr(ByVal g As GMapControl, ByRef myTrackLineLayer As GMapOverlay, ByRef myTrackPntLyr As GMapOverlay)
        ' The line overlay is added before the point overlay. GMap.NET draws overlays in
        ' collection order, so track points render on top of the connecting line.
        With g.Overlays
            Dim myLayer As New GMapOverlay("myTrackLineLyr")
            myTrackLineLayer = myLayer
            myLayer.IsVisibile = True
            .Add(myLayer)

            myLayer = New GMapOverlay("myTrackPointLyr")
            myTrackPntLyr = myLayer
            myLayer.IsVisibile = True
            .Add(myLayer)
        End With
    End Sub

    Public Sub CreateDistanceLyr(ByVal g As GMapControl, ByRef lyrTemp As GMapOverlay)
        With g.Overlays
            Dim myLayer As New GMapOverlay("distancelyr")
            lyrTemp = myLayer
            myLayer.IsVisibile = True
            .Add(myLayer)
        End With
    End Sub

    Public Sub Center(ByVal g As GMapControl, ByVal lat As Single, ByVal lng As Single)
        ' lat and lng arrive as Single, so the position is built from values with about seven
        ' significant digits. On failure the exception is logged as Critical and the view stays
        ' where it was.
        Try
            With g
                .Position = New PointLatLng(lat, lng)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Center")
        End Try
    End Sub

    Public Sub Pan(ByVal g As GMapControl)
        Try
            With g
                ' Pan mode drags with the left button; the zoom-cursor modes below move dragging
                ' to the right button. LoadCurSor then records 'pan' in the cursor Tag.
                .DragButton = Windows.Forms.MouseButtons.Left
                LoadCurSor(g, "pan")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Pan")
        End Try
    End Sub

    Public Sub ZoomIn(ByVal g As GMapControl)
        Try
            With g
                ' When the control shows the stock hand cursor, the call does nothing: neither the
                ' zoom level nor the cursor changes.
                If .Cursor Is Cursors.Hand Then Exit Sub
                ' Steps one level and stops at MaxZoom. With MaxZoom 21 (set in InitGmap), a map
                ' already at 21 stays there but still gets the zoom-in cursor.
                If .Zoom < .MaxZoom Then
                    .Zoom += 1
                End If
                LoadCurSor(g, "zoomin")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZoomIn")
        End Try
    End Sub
    Public Sub ZoomInCursor(ByVal g As GMapControl)
        Try
            With g
                ' Only arms the zoom-in tool: dragging moves to the right button and the cursor
                ' Tag becomes 'zoomin'. The zoom level itself is not changed.
                .DragButton = Windows.Forms.MouseButtons.Right
                LoadCurSor(g, "zoomin")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZoomInCursor")
        End Try
    End Sub

    Public Sub ZoomOut(ByVal g As GMapControl)
        Try
            With g
                If .Cursor Is Cursors.Hand Then Exit Sub
                ' Mirror of ZoomIn: steps down one level and stops at MinZoom, with the same
                ' hand-cursor guard.
                If .Zoom > .MinZoom Then
                    .Zoom -= 1
                End If
                LoadCurSor(g, "zoomout")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZoomOut")
        End Try
    End Sub
    Public Sub ZoomOutCursor(ByVal g As GMapControl)
        Try
            With g
                ' Arms the zoom-out tool the same way ZoomInCursor arms zoom-in, without changing
                ' the zoom level.
                .DragButton = Windows.Forms.MouseButtons.Right
                LoadCurSor(g, "zoomout")
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ZoomOutCursor")
        End Try
    End Sub

    Public Sub LoadCurSor(ByRef g As GMapControl, ByVal cursorName As String)
        Try
            With g
                ' The path is <application folder>\cursor\<lower-case name>.cur, so 'ZoomIn' and
                ' 'zoomin' load the same file and share one cache entry.
                Dim cursorPath As String = GetStartPath() & "\cursor\" & cursorName.ToLower & ".cur"
                Dim ZOOM_CURSOR As Cursor = Nothing
                ' A missing or unreadable file makes the Cursor constructor throw before anything
                ' is cached. The catch logs it, the control keeps its old cursor, and the next
                ' call tries the file again.
                If Not loadedCursors.TryGetValue(cursorPath, ZOOM_CURSOR) Then
                    ZOOM_CURSOR = New Cursor(cursorPath)
                    loadedCursors(cursorPath) = ZOOM_CURSOR
                End If
                .Cursor = ZOOM_CURSOR
                ' The Tag is set on the cached, shared Cursor object, not on the control.
                ' DoMapMouseClick reads the mode back through GetCursorTypeFromStr. Because the
                ' object is shared, the Tag keeps the casing passed in the most recent call.
                .Cursor.Tag = cursorName

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LoadCurSor")
        End Try

    End Sub

    Public Function GetStartPath()
        ' Declared without a return type, so callers receive an Object. The string concatenation
        ' in LoadCurSor converts it back to text.
        Return My.Application.Info.DirectoryPath
    End Function

    ''' <summary>
    ''' 切换鼠标到测距状态
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Public Sub DisDistance(ByRef g As GMapControl)
        With g
            ' The stock Cross cursor marks measuring mode. Its Tag is set to the Distance marker
            ' string, which DoMapMouseClick matches to add measuring points.
            .Cursor = Cursors.Cross
            .Cursor.Tag = GetCursorTagStr(EnumCursorType.Distance)
        End With
    End Sub

    ''' <summary>
    ''' 执行测距工具类
    ''' </summary>
    Public Function DoDistanceCal(ByVal g As GMapControl, ByVal tmpPts As List(Of PointLatLng), ByVal lyrTemp As GMapOverlay) As String
        ' Starts a new measurement. It drops the collected points and the drawn route and markers,
        ' moves dragging to the right button and tags the cursor ClearDistance. DoMapMouseClick
        ' ignores clicks under that tag until DisDistance sets Distance again. The returned label
        ' is the zero reading.
        tmpPts.Clear()
        With lyrTemp
            .Routes.Clear()
            .Markers.Clear()
        End With
        g.DragButton = Windows.Forms.MouseButtons.Right

        g.Cursor.Tag = GetCursorTagStr(EnumCursorType.ClearDistance)
        Return String.Format("距离:{0}KM", 0)
    End Function

    Public Sub DoMapMouseClick(ByVal g As GMapControl, ByVal e As MouseEventArgs, ByVal lyr As GMapOverlay, ByVal tempPts As List(Of PointLatLng), ByRef distance As String)
        Try
            ' The active tool is recovered from the cursor Tag. Only the Distance case acts, so
            ' clicks in pan, zoom or ClearDistance mode do nothing here.
            Dim ct As EnumCursorType = GetCursorTypeFromStr(g.Cursor.Tag)
            Select Case ct
                Case EnumCursorType.Distance
                    Try
                        Dim pos As PointLatLng
                        pos = g.FromLocalToLatLng(e.X, e.Y)
                        ' Points accumulate across clicks until 测距 is chosen again (DoDistanceCal
                        ' clears tempPts), and the route is rebuilt from all of them each time.
                        tempPts.Add(pos)

                        ' The route and markers are rebuilt from scratch on each click rather than
                        ' appended, so the layer holds exactly one route and at most two markers.
                        lyr.Routes.Clear()
                        lyr.Markers.Clear()

                        Dim r As GMapRoute = New GMapRoute(tempPts, "distance")
                        With r
                            .Stroke.Color = Color.Red
                            .Stroke.StartCap = Drawing2D.LineCap.Triangle
                            .Stroke.EndCap = Drawing2D.LineCap.ArrowAnchor
                        End With
                        lyr.Routes.Add(r)

                        ' GMapRoute.Distance sums the distances between consecutive points in
                        ' kilometres, and "f2" rounds it to two decimals: 3.14159 becomes
                        ' "距离:3.14KM".
                        Dim strDistance As String = String.Format("距离:{0}KM", r.Distance.ToString("f2"))

                        Dim m1 As GMarkerCross = New GMarkerCross(r.From)
                        m1.ToolTipText = "起点"
                        m1.ToolTipMode = MarkerTooltipMode.Always

                        ' The start and end markers and the ByRef distance change only when the
                        ' route reports an end point. Otherwise distance keeps its previous text
                        ' and only the line is on the layer.
                        If r.To IsNot Nothing Then
                            Dim m2 As GMarkerCross = New GMarkerCross(r.To)
                            m2.ToolTipText = String.Format("终点,{0}", strDistance)
                            m2.ToolTipMode = MarkerTooltipMode.Always

                            lyr.Markers.Add(m1)
                            lyr.Markers.Add(m2)
                            distance = strDistance
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoMapMouseClick")
                    End Try

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoMapMouseClick")
        End Try


    End Sub

    ''' <summary>
    ''' 获取一组坐标中 位置最靠左上的坐标点
    ''' </summary>
    ''' <param name="myTempPoints"></param>
    ''' <remarks>一般作为多边形或者区域最上面的一个点（比如百度或者google的区域）</remarks>
    Public Function GetLeftTopPoint(ByVal myTempPoints As List(Of PointLatLng))
        ' Element 0 is read first, so an empty list throws here, and nothing in the method catches
        ' it. The return type is left unspecified, so the PointLatLng comes back boxed as an
        ' Object.
        Dim lt As PointLatLng = myTempPoints(0)
        Dim index As Integer = 0
        For Each l As PointLatLng In myTempPoints
            If index > 0 Then
                ' The current candidate survives a point only if it is both no further east and no
                ' further south than that point; otherwise that point replaces it, so the result
                ' depends on list order. For example, starting at (lat 10, lng 5), the point (lat
                ' 12, lng 6) replaces it because it lies further north.
                If lt.Lng <= l.Lng And lt.Lat >= l.Lat Then
                Else
                    lt = l
                End If
            End If
            index = index + 1
        Next
        Return lt
    End Function

    ''' <summary>
    ''' 获取一组坐标中最靠右下的点
    ''' </summary>
    ''' <param name="myTempPoints"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRightBottomPoint(ByVal myTempPoints As List(Of PointLatLng))
        Dim lt As PointLatLng = myTempPoints(0)
        Dim index As Integer = 0
        For Each l As PointLatLng In myTempPoints
            If index > 0 Then
                ' Mirror test toward the lower right: the candidate survives only when it is no
                ' further west and no further north than the point. Starting at (lat 10, lng 5),
                ' the point (lat 8, lng 4) replaces it because it lies further south.
                If lt.Lng >= l.Lng And lt.Lat <= l.Lat Then
                Else
                    lt = l
                End If
            End If
            index = index + 1
        Next
        Return lt
    End Function

    ''' <summary>
    ''' 根据车辆类型的枚举得到车辆的字符串显示
    ''' </summary>
    ''' <param name="vNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVtypeStr(ByVal vNum As NetLibrary.EnumCarTypeCn)
        ' Uses the enum member name as display text. An undefined value yields Nothing.
        Return [Enum].GetName(GetType(NetLibrary.EnumCarTypeCn), vNum)
    End Function

    Public Function GetVtypeInt(ByVal vStr As String)
        ' Inverse of GetVtypeStr that matches names without regard to case. Enum.Parse also
        ' accepts a numeric string, and it throws ArgumentException for an unknown name, which
        ' nothing here catches. The result is returned as an Object.
        Return [Enum].Parse(GetType(NetLibrary.EnumCarTypeCn), vStr, True)
    End Function

    ''' <summary>
    ''' 判断一个字符串是否为数字
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MyIsNumberic(ByVal s As String) As Boolean
        Dim c As Char
        ' Every character must pass IsNumeric. The loop never runs for an empty string, so ""
        ' returns True. ValideIp applies this check to each part of an address.
        For Each c In s
            If Not IsNumeric(c) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 地图的中心和缩放比例改变
    ''' </summary>
    ''' <param name="longtitude"></param>
    ''' <param name="latitude"></param>
    ''' <remarks></remarks>
    Public Sub MapCenter(ByVal longtitude As Double, ByVal latitude As Double, ByVal g As GMapControl, Optional ByVal isNeedCorrect As Boolean = True)
        ' Centres on the position, corrected for the current provider when isNeedCorrect is True.
        ' A zero longitude or latitude counts as no position and leaves the view alone. Zoom is
        ' raised to at least 15 but never lowered.
        Try
            If longtitude <> 0 And latitude <> 0 Then
                Dim pos As PointLatLng
                If isNeedCorrect Then
                    ' IsGoogleMap(g) is evaluated on every call, so switching the control's
                    ' provider changes the correction applied to the next centring.
                    CorrectLngLat(IsGoogleMap(g), longtitude, latitude)
                End If
                pos.Lng = longtitude
                pos.Lat = latitude

                With g
                    .Position = pos
                    If .Zoom < 15 Then
                        .Zoom = 15
                    End If
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "MapCenter")
        End Try
    End Sub

    ''' <summary>
    ''' 地图的中点定位
    ''' </summary>
    ''' <param name="longtitude">此参数必须是纠偏误后的</param>
    ''' <param name="latitude">此参数必须是纠偏误后的</param>
    Public Sub MapCenter(ByVal longtitude As Double, ByVal latitude As Double, ByVal g As GMapControl, ByVal zoom As Single)
        ' Unlike the other overload, no provider correction is applied and the zoom is set
        ' exactly, which can lower it. A zero in either coordinate still leaves the view alone.
        If longtitude <> 0 And latitude <> 0 Then
            Dim pos As PointLatLng
            pos.Lng = longtitude
            pos.Lat = latitude

            With g
                .Position = pos
                .Zoom = zoom

            End With
        End If
    End Sub

    ''' <summary>
    ''' 绘制车辆
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <param name="alert"></param>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Public Sub DrawCar(ByVal sm As ClassSendMsg, ByVal vno As String, ByVal ov As GMapOverlay, ByVal alert As Boolean, ByVal g As GMapControl, ByVal trackVid As String, ByVal isVnoAlwaysDisplayed As Boolean, ByVal carType As EnumCarTypeCn, ByVal alertType As EnumGBAlarm)
        ' The marker is chosen in this order. An alarm always wins and gives an animated red
        ' marker. Otherwise a moving vehicle (speed > 0) gets blue, and a stopped one gets green,
        ' brown or black from its load and ignition state. The result replaces the overlay marker
        ' tagged with vno, or is appended when there is none.
        Try
            If ov Is Nothing Then Exit Sub
            Dim m As GMarkerGoogle
            Dim myRecPosition As PointLatLng

            myRecPosition.Lat = sm.MyRecLatitude
            myRecPosition.Lng = sm.MyRecLongtitude

            ' VB's Mod keeps the sign of the dividend: 370 becomes 10, while -10 stays -10. The
            ' marker receives this value as its bearing.
            Dim angle As Int16 = sm.MyRecAngel Mod 360 '0-359
            Dim speed As Byte = sm.MyRecSpeed

            If alert Then
                Dim alerColor As System.Drawing.Color = Color.Red
                ' Only the flashing colour depends on the alarm type: 超时停车 flashes blue,
                ' 车辆移动报警 flashes black, and every other alarm flashes red.
                Select Case alertType
                    Case EnumGBAlarm.超时停车
                        alerColor = Color.Blue
                    Case EnumGBAlarm.车辆移动报警
                        alerColor = Color.Black
                    Case Else
                        alerColor = Color.Red
                End Select

                m = GetRedCarGM(carType, myRecPosition, angle, speed)
                ' Animation is switched on only for alarm markers, and AnimateColor takes the
                ' alarm colour chosen above.
                m.IsAnimateNow = True
                m.AnimateColor = alerColor
            Else
                If speed > 0 Then
                    m = GetBlueCarGM(carType, myRecPosition, angle, speed)
                Else

                    ' With load checking on, the load state of a stopped vehicle decides first:
                    ' 正转_半载 gives green, 反转_空载 goes on to the ignition test, and 停转_保留 gives
                    ' black. A state or ignition value outside these cases leaves m as Nothing.
                    If isCheckLoadOn Then
                        Select Case sm.IsLoadOn
                            Case EnumLoadOnState.正转_半载
                                m = GetGreenCarGM(carType, myRecPosition, angle, speed)
                            Case EnumLoadOnState.反转_空载
                                Select Case sm.IsPowerOn
                                    Case EnumIsPowerOn.点火
                                        m = GetBrownCarGM(carType, myRecPosition, angle, speed)
                                    Case EnumIsPowerOn.熄火, EnumIsPowerOn.否, EnumIsPowerOn.未知
                                        m = GetBlackCarGM(carType, myRecPosition, angle, speed)
                                End Select
                            Case EnumLoadOnState.停转_保留
                                m = GetBlackCarGM(carType, myRecPosition, angle, speed)
                        End Select
                    Else
                        ' Without load checking, only ignition counts: 点火 gives brown, and 熄火, 否
                        ' and 未知 give black.
                        Select Case sm.IsPowerOn
                            Case EnumIsPowerOn.点火
                                m = GetBrownCarGM(carType, myRecPosition, angle, speed)
                            Case EnumIsPowerOn.熄火, EnumIsPowerOn.否, EnumIsPowerOn.未知
                                m = GetBlackCarGM(carType, myRecPosition, angle, speed)
                        End Select
                    End If

                End If
            End If

            ' m is still Nothing when no Select case matched. The vehicle's existing marker then
            ' stays as it was.
            If m Is Nothing Then Exit Sub

            m.Tag = vno
            ' The plate tooltip is shown permanently or on hover, according to the caller's flag.
            ' Tracked vehicles get a longer text below.
            If isVnoAlwaysDisplayed Then
                m.ToolTipMode = MarkerTooltipMode.Always
            Else
                m.ToolTipMode = MarkerTooltipMode.OnMouseOver
            End If
            m.ToolTipText = vno

            ' Or and And both evaluate their operands fully here. A vehicle counts as tracked when
            ' it is drawn on the control named GMapControlTrack or is the one named by trackVid.
            ' An empty vno never qualifies.
            If (g.Name = "GMapControlTrack" Or trackVid = vno) And vno.Length > 0 Then
                ' The view follows a tracked vehicle only when it leaves the visible area, so the
                ' map is not recentred on every update. Recentring goes through MapCenter with
                ' correction on, which also raises the zoom to at least 15.
                Dim isCenter As Boolean = Functions.IsContainsPoint(g, myRecPosition.Lat, myRecPosition.Lng)
                If isCenter = False Then
                    Dim x As Decimal = myRecPosition.Lng
                    Dim y As Decimal = myRecPosition.Lat
                    MapCenter(x, y, g)
                End If

                ' trackNo is passed as 0, so the 顺序点 field of the tooltip always reads 0 when
                ' drawing live positions.
                m.ToolTipText = GetTrackInfo(sm, 0, vno)
            End If

            ' Replacing in place keeps the marker's position in the collection, so draw order
            ' among vehicles stays stable across updates. GetGMarkerIndexByTag also returns -1
            ' when its scan throws, and that leads to an append here.
            Dim index As Integer = Functions.GetGMarkerIndexByTag(vno, ov)
            If index = -1 Then
                ov.Markers.Add(m)
            Else
                ov.Markers(index) = m
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DrawCar")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a multi-line tooltip. vbNewLine is appended to the speed, date and trackNo arguments,
    ''' so the text breaks after 速度, 时间 and 顺序点, giving lines like "车牌号:A1;速度:60" / "时间:…" /
    ''' "点火状态:…;加载状态:…;顺序点:0" / "油量:…;里程:…". Ignition and load states appear as their enum member
    ''' names.
    ''' </summary>
    Public Function GetTrackInfo(ByVal sm As ClassSendMsg, ByVal trackNo As Integer, ByVal vno As String) As String
        With sm
            Dim strTrackInfo As String = String.Format("车牌号:{0};速度:{1}时间:{2}点火状态:{3};加载状态:{4};顺序点:{5}油量:{6};里程:{7};温度:{8};高度:{9}",
                                                       vno, .MyRecSpeed & vbNewLine,
                                                       .MyRecDate & vbNewLine,
                                                       [Enum].GetName(GetType(EnumIsPowerOn), .IsPowerOn),
                                                       [Enum].GetName(GetType(EnumLoadOnState), .IsLoadOn),
                                                       trackNo & vbNewLine,
                                                       .Oil,
                                                       .Distance,
                                                       .temp,
                                                       .altitude)

            Return strTrackInfo
        End With
    End Function

    ''' <summary>
    ''' Green marker factory. The Case labels are matched against the underlying numeric value of
    ''' carType. Side-view vehicle images and the small default get the angle and speed, while the
    ''' dot, ship and plane images are built without them. Any unlisted type falls back to the small
    ''' green marker.
    ''' </summary>
    Public Function GetGreenCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle

        Select Case carType
            Case 225
                Return New GMarkerGoogle(GMarkerGoogleType.green_small, pos, angle, speed, )
            Case 220
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_green, pos, angle, speed, )
            Case 222
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_green, pos, angle, speed, )
            Case 221
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_green, pos, angle, speed, )
            Case 219
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_green, pos, angle, speed, )
            Case 223
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_green, pos, angle, speed, )
            Case 224
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_green, pos, angle, speed, )
            Case 218
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_green, pos, angle, speed, )
            Case 310
                Return New GMarkerGoogle(GMarkerGoogleType.green_dot, pos, , , )
            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_green, pos, , , )
            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_green, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.green_small, pos, angle, speed, )
        End Select

    End Function

    ''' <summary>
    ''' Cyan counterpart of GetGreenCarGM, with the same type-to-image table and the same fallback.
    ''' </summary>
    Public Function GetCyanCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle

        Select Case carType
            Case 225
                Return New GMarkerGoogle(GMarkerGoogleType.cyan_small, pos, angle, speed, )

            Case 220
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_cyan, pos, angle, speed, )

            Case 222
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_cyan, pos, angle, speed, )

            Case 221
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_cyan, pos, angle, speed, )

            Case 219
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_cyan, pos, angle, speed, )

            Case 223
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_cyan, pos, angle, speed, )

            Case 224
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_cyan, pos, angle, speed, )

            Case 218
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_cyan, pos, angle, speed, )

            Case 310
                Return New GMarkerGoogle(GMarkerGoogleType.cyan_dot, pos, , , )
            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_cyan, pos, , , )
            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_cyan, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.cyan_small, pos, angle, speed, )
        End Select

    End Function

    ''' <summary>
    ''' Blue set with the same table. DrawCar uses it for every moving vehicle without an alarm.
    ''' </summary>
    Public Function GetBlueCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle
        Select Case carType
            Case 225
                Return New GMarkerGoogle(GMarkerGoogleType.blue_small, pos, angle, speed, )

            Case 220
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_blue, pos, angle, speed, )

            Case 222
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_blue, pos, angle, speed, )

            Case 221
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_blue, pos, angle, speed, )

            Case 219
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_blue, pos, angle, speed, )

            Case 223
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_blue, pos, angle, speed, )

            Case 224
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_blue, pos, angle, speed, )

            Case 218
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_blue, pos, angle, speed, )

            Case 310
                Return New GMarkerGoogle(GMarkerGoogleType.blue_dot, pos, , , )
            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_blue, pos, , , )
            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_blue, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.blue_small, pos, angle, speed, )
        End Select

    End Function

    ''' <summary>
    ''' Red set used for alarms. Its only difference from the other sets is the True passed as the
    ''' last constructor argument for the dot image.
    ''' </summary>
    Public Function GetRedCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle
        Select Case carType
            Case 225
                Return New GMarkerGoogle(GMarkerGoogleType.red_small, pos, angle, speed, )

            Case 220
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_red, pos, angle, speed, )

            Case 222
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_red, pos, angle, speed, )

            Case 221
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_red, pos, angle, speed, )

            Case 219
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_red, pos, angle, speed, )

            Case 223
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_red, pos, angle, speed, )

            Case 224
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_red, pos, angle, speed, )

            Case 218
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_red, pos, angle, speed, )

            Case 310
                Return New GMarkerGoogle(GMarkerGoogleType.red_dot, pos, , , True)
            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_red, pos, , , )
            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_red, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.red_small, pos, angle, speed, )
        End Select

    End Function

    ''' <summary>
    ''' Brown set. DrawCar chooses it for stopped vehicles with ignition on, and with load checking
    ''' on also requires the 反转_空载 state.
    ''' </summary>
    Public Function GetBrownCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle
        Select Case carType
            Case 225 '普通小汽车
                Return New GMarkerGoogle(GMarkerGoogleType.brown_small, pos, angle, speed, )

            Case 220 '大巴
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_brown, pos, angle, speed, )
            Case 222 'pickup
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_brown, pos, angle, speed, )

            Case 221 '卡车
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_brown, pos, angle, speed, )

            Case 219 'van
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_brown, pos, angle, speed, )

            Case 223 '翻斗车
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_brown, pos, angle, speed, )

            Case 224 '小翻斗
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_brown, pos, angle, speed, )

            Case 218 'car
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_brown, pos, angle, speed, )
            Case 310 '站点
                Return New GMarkerGoogle(GMarkerGoogleType.brown_dot, pos, , , )

            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_brown, pos, , , )

            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_brown, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.brown_small, pos, angle, speed, )
        End Select

    End Function

    ''' <summary>
    ''' Black set. DrawCar chooses it for stopped vehicles whose ignition is 熄火, 否 or 未知, or, with
    ''' load checking on, whose load state is 停转_保留.
    ''' </summary>
    Public Function GetBlackCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Int16, ByVal speed As Int16) As GMarkerGoogle
        Select Case carType

            Case 225 '普通小汽车
                Return New GMarkerGoogle(GMarkerGoogleType.black_small, pos, angle, speed, )

            Case 220 '大巴
                Return New GMarkerGoogle(GMarkerGoogleType.bus_side_black, pos, angle, speed, )

            Case 222 'pickup
                Return New GMarkerGoogle(GMarkerGoogleType.pickup_side_black, pos, angle, speed, )

            Case 221 '卡车
                Return New GMarkerGoogle(GMarkerGoogleType.truck_side_black, pos, angle, speed, )

            Case 219 'van
                Return New GMarkerGoogle(GMarkerGoogleType.van_side_black, pos, angle, speed, )

            Case 223 '翻斗车
                Return New GMarkerGoogle(GMarkerGoogleType.dumper_side_black, pos, angle, speed, )

            Case 224 '小翻斗
                Return New GMarkerGoogle(GMarkerGoogleType.s_dumper_side_black, pos, angle, speed, )

            Case 218 'car
                Return New GMarkerGoogle(GMarkerGoogleType.car_side_black, pos, angle, speed, )
            Case 310
                Return New GMarkerGoogle(GMarkerGoogleType.black_dot, pos, , , )
            Case 40, 41
                Return New GMarkerGoogle(GMarkerGoogleType.ship1_black, pos, , , )

            Case 97
                Return New GMarkerGoogle(GMarkerGoogleType.plane_side_black, pos, , , )
            Case Else
                Return New GMarkerGoogle(GMarkerGoogleType.black_small, pos, angle, speed, )
        End Select


    End Function

    ''' <summary>
    ''' Swaps a vehicle's marker for a new one of the given image type at the same position, bearing
    ''' and speed. The Tag is kept, so tag lookups still find it. The old marker is removed and the
    ''' new one appended, so it moves to the end of the collection, and its tooltip is always shown.
    ''' </summary>
    Public Sub DrawCarForFlash(ByVal cCar As GMarkerGoogle, ByVal ov As GMapOverlay, ByVal g As GMapControl, ByVal color As GMarkerGoogleType)
        Try
            Dim myGMarker As GMarkerGoogle = New GMarkerGoogle(color, cCar.Position, cCar.Bearing, cCar.Speed, )
            myGMarker.Tag = cCar.Tag
            myGMarker.ToolTipMode = MarkerTooltipMode.Always
            myGMarker.ToolTipText = cCar.Tag

            ov.Markers.Remove(cCar)
            ov.Markers.Add(myGMarker)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DrawCarForFlash")
        End Try

    End Sub

    ''' <summary>
    ''' 通过tag查找GMarker索引
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="ov"></param>
    ''' <returns>-1表示不存在</returns>
    ''' <remarks></remarks>
    Public Function GetGMarkerIndexByTag(ByVal tid As String, ByVal ov As GMapOverlay) As Integer
        ' Linear scan that returns the first matching position and skips Nothing entries. Tag is
        ' compared with late-bound =, so a non-string Tag is converted for the test. Any exception
        ' during the scan is swallowed and the method returns -1, which DrawCar treats as
        ' "append".
        With ov
            Dim i As Integer
            Try
                For i = 0 To .Markers.Count - 1
                    If .Markers.Item(i) IsNot Nothing Then
                        If .Markers.Item(i).Tag = tid Then
                            Return i
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

            Return -1
        End With
    End Function
    ''' <summary>
    ''' Returns the first marker whose Tag equals vno, scanning like GetGMarkerIndexByTag. A
    ''' matching marker that is not a GMarkerGoogle fails the assignment to tm, and the swallowed
    ''' exception makes the result Nothing.
    ''' </summary>
    Public Function GetGMarkerIndex(ByVal vno As String, ByVal ov As GMapOverlay) As GMarkerGoogle
        Try
            Dim tm As GMarkerGoogle
            With ov
                For i As Integer = 0 To .Markers.Count - 1
                    If .Markers.Item(i) IsNot Nothing Then
                        If .Markers.Item(i).Tag = vno Then
                            tm = .Markers.Item(i)
                            Return tm
                        End If
                    End If
                Next

                Return Nothing
            End With
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 判断点是否在地图可视范围内
    ''' </summary>
    ''' <param name="lat"></param>
    ''' <param name="lng"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsPoint(ByVal g As GMapControl, ByVal lat As Single, ByVal lng As Single) As Boolean
        ' ViewArea is the latitude/longitude rectangle currently visible. The Single arguments are
        ' widened to Double for the test.
        Return g.ViewArea.Contains(lat, lng)
    End Function

    Public Function GetStopTimeStr(ByVal stopStartDate As Date, ByVal stopEndDate As Date)
        ' DateDiff counts whole seconds between the two dates, and integer division splits the
        ' total. For 3725 s: hours = 3725 \ 3600 = 1, minutes = 3725 \ 60 - 60 = 2, seconds = 3725
        ' - 3600 - 120 = 5. If the end is before the start, all three parts are negative. The
        ' period shows clock times only, so a stop across midnight ends at an earlier time than it
        ' starts.
        Dim totalSeconds As Int32 = DateDiff(DateInterval.Second, stopStartDate, stopEndDate)
        Dim minutes As Int32
        Dim hours As Int32
        Dim seconds As Int32

        hours = totalSeconds \ 3600
        minutes = totalSeconds \ 60 - hours * 60
        seconds = totalSeconds - hours * 3600 - minutes * 60

        Return String.Format("停车时长：{0}小时{1}分钟{2}秒{5}停车时段：{3}--{4}", hours, minutes, seconds, stopStartDate.ToString("HH时mm分ss秒"), stopEndDate.ToString("HH时mm分ss秒"), vbNewLine)
    End Function

    ''' <summary>
    ''' dockpane初始位置
    ''' </summary>
    ''' <param name="myPanes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDockState(ByVal myPanes As WeifenLuo.WinFormsUI.Docking.DockPaneCollection) As WeifenLuo.WinFormsUI.Docking.DockState
        ' Each pane overwrites ss, so the last pane in one of the five listed states decides the
        ' result: DockTop gives DockBottom, DockBottom gives DockLeft, DockLeft gives DockRight,
        ' and DockRight or Document gives Document. With no panes, or only panes in other states,
        ' the result is DockTop. Panes [DockTop, DockLeft] give DockRight.
        Dim ss As WeifenLuo.WinFormsUI.Docking.DockState = WeifenLuo.WinFormsUI.Docking.DockState.DockTop
        For Each p As WeifenLuo.WinFormsUI.Docking.DockPane In myPanes
            Select Case p.DockState
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockTop
                    ss = WeifenLuo.WinFormsUI.Docking.DockState.DockBottom
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockBottom
                    ss = WeifenLuo.WinFormsUI.Docking.DockState.DockLeft
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockLeft
                    ss = WeifenLuo.WinFormsUI.Docking.DockState.DockRight
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockRight
                    ss = WeifenLuo.WinFormsUI.Docking.DockState.Document
                Case WeifenLuo.WinFormsUI.Docking.DockState.Document
                    ss = WeifenLuo.WinFormsUI.Docking.DockState.Document
            End Select
        Next
        Return ss
    End Function

    ''' <summary>
    ''' 根据当前车辆信息获取组信息 并以外包的形式返回
    ''' </summary>
    ''' <param name="vl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupInfoFromVehicleInfo(ByVal vl As List(Of ClassVehicleInfo)) As List(Of ClassGroup)
        ' Collects each vehicle's group plus all its ancestor groups, in the order found, with
        ' duplicates removed by groupID. Group names are taken distinct from the vehicle list, and
        ' empty names are skipped. Any exception, such as a Nothing group name reaching .Length,
        ' is logged and returns Nothing instead of a partial list.
        Try
            Dim myGroupList As New List(Of ClassGroup)

            Dim lstGroupName As List(Of String) = GetGroupNameListFromVehiclelist(vl, True)
            Dim vgl As List(Of ClassGroup) = FrmMain.GroupManager.GroupList

            For Each gctname As String In lstGroupName
                If gctname.Length > 0 Then
                    Dim list1 As List(Of ClassGroup) = GetGroupListByGoupnameFromGrouplist(vgl, gctname)

                    'list:ID=2组下的所有组包括两层
                    If list1.Count > 0 Then
                        Dim myStringAllGroupBelongTo As New List(Of ClassGroup)
                        myStringAllGroupBelongTo.Add(list1(0))
                        ' The group itself is added first, so GetGroupBelongTo only appends
                        ' parents and the list reads from child to root.
                        GetGroupBelongTo(list1(0), myStringAllGroupBelongTo, vgl)

                        For Each clsG As ClassGroup In myStringAllGroupBelongTo
                            ' Duplicates are detected by groupID, not by object identity, so a
                            ' group reached from two vehicles is kept once, at its first position.
                            If IsContaisGroupInGroupList(clsG, myGroupList) = False Then
                                myGroupList.Add(clsG)
                            End If
                        Next
                    End If
                End If
            Next

            Return myGroupList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromVehicleInfo")
            Return Nothing
        End Try
    End Function

    Public Function IsContaisGroupInGroupList(ByVal g As ClassGroup, ByVal gl As List(Of ClassGroup)) As Boolean
        For Each tempG As ClassGroup In gl
            If tempG.groupID = g.groupID Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 获取一个组的所有上级组 包括本身
    ''' </summary>
    ''' <param name="cg"></param>
    ''' <param name="gl">vehicle中的所有组</param>
    ''' <remarks></remarks>
    Public Sub GetGroupBelongTo(ByVal cg As ClassGroup, ByRef cgList As List(Of ClassGroup), ByVal gl As List(Of ClassGroup))
        Try
            ' Finds every group whose groupID equals this group's belongto, appends each one, and
            ' climbs further unless that group's own belongto is -1. Example: C.belongto = 5,
            ' group 5 has belongto 2, group 2 has belongto -1; after the caller adds C, the list
            ' is [C, 5, 2]. Recursion also stops when no group has the requested ID.
            Dim belongG As List(Of ClassGroup) = GetGroupListByGoupIDFromVehiclelist(gl, cg.belongto)
            If belongG.Count > 0 Then
                For Each cbg As ClassGroup In belongG
                    cgList.Add(cbg)

                    If cbg.belongto <> -1 Then
                        GetGroupBelongTo(cbg, cgList, gl)
                    End If
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupBelongTo")
        End Try
    End Sub

    ''' <summary>
    ''' 找到所有已经打钩的车
    ''' </summary>
    ''' <param name="tc"></param>
    ''' <param name="vlTmp"></param>
    ''' <remarks></remarks>
    Public Sub FindAllCheckedVehicle(ByVal tc As TreeNodeCollection, ByRef vlTmp As List(Of ClassVehicleInfo), ByVal vl As List(Of ClassVehicleInfo))
        ' Depth-first walk of the tree. Nodes tagged "group" are descended whatever their own
        ' check state, nodes tagged "vehicle" are added only when checked, and nodes with any
        ' other Tag are skipped together with their children. A vehicle node's Name holds the TId
        ' looked up in vl. Results are appended to vlTmp, which is never cleared here.
        Dim tid As String
        Dim myCvl As ClassVehicleInfo
        Try
            For Each t As TreeNode In tc
                Select Case t.Tag
                    Case "group"
                        FindAllCheckedVehicle(t.Nodes, vlTmp, vl)
                    Case "vehicle"
                        If t.Checked Then
                            tid = t.Name
                            myCvl = GetVehicleInfoInVL(tid, vl)
                            If myCvl IsNot Nothing Then
                                vlTmp.Add(myCvl)
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindAllCheckedVehicle")
        End Try

    End Sub

    ''' <summary>
    ''' 找到所有车辆名称 不管是否打钩
    ''' </summary>
    ''' <param name="tc"></param>
    ''' <param name="vlTmp"></param>
    ''' <remarks></remarks>
    Public Sub FindAllVehicle(ByVal tc As TreeNodeCollection, ByRef vlTmp As List(Of ClassVehicleInfo), ByVal vl As List(Of ClassVehicleInfo))
        ' Same walk as FindAllCheckedVehicle without the check test. A TId that appears under two
        ' nodes is added twice.
        Dim tid As String
        Dim myCvl As ClassVehicleInfo
        Try
            For Each t As TreeNode In tc
                Select Case t.Tag
                    Case "group"
                        FindAllVehicle(t.Nodes, vlTmp, vl)
                    Case "vehicle"
                        tid = t.Name
                        myCvl = GetVehicleInfoInVL(tid, vl)
                        If myCvl IsNot Nothing Then
                            vlTmp.Add(myCvl)
                        End If
                End Select
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindAllVehicle")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first vehicle whose TId equals tid, or Nothing. Both tree walks skip nodes for
    ''' which this finds nothing.
    ''' </summary>
    Public Function GetVehicleInfoInVL(ByVal tid As String, ByVal vl As List(Of ClassVehicleInfo)) As ClassVehicleInfo
        Try
            For Each myv As ClassVehicleInfo In vl
                If myv.TId = tid Then
                    Return myv
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoInVL")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 排序
    ''' </summary>
    ''' <param name="drl"></param>
    ''' <remarks></remarks>
    Public Sub BubbleSortExtendInfoReport(ByRef drl As List(Of ClassExtendInfoReport))
        ' Bubble sort, ascending by PreExtendInfo.SystemTime. Only a strictly later item moves, so
        ' equal times keep their order, and a pass with no swap ends the sort early. Example:
        ' [10:02, 10:00, 10:01] becomes [10:00, 10:01, 10:02] after pass one, and pass two swaps
        ' nothing and exits. Lists of zero or one item skip the loops.
        Dim flag As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim myptr As ClassExtendInfoReport

        Try
            myptr = New ClassExtendInfoReport()
            For i = 0 To drl.Count - 1 - 1
                flag = False
                For j = 0 To drl.Count - 1 - 1
                    If DateTime.Compare(drl(j).PreExtendInfo.SystemTime, drl(j + 1).PreExtendInfo.SystemTime) > 0 Then
                        myptr = drl(j)
                        drl(j) = drl(j + 1)
                        drl(j + 1) = myptr
                        flag = True
                    End If
                Next
                If flag = False Then
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' An exception here goes only to the console and can leave the list partly sorted.
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 判断一个字符串是否为浮点数
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MyIsDouble(ByVal s As String) As Boolean
        ' Accepts characters that pass IsNumeric plus '.', without checking how many dots there
        ' are or where they sit. As with MyIsNumberic, an empty string returns True.
        Dim c As Char
        For Each c In s
            If Not IsNumeric(c) AndAlso CStr(c) <> "." Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 有没有缓存信息
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub HasBatchingInfo(ByVal e As FormClosingEventArgs)
        ' Asks for confirmation only when the user starts the close and FrmMain.sendCmdSyn still
        ' holds entries; answering No cancels the close. Closes for other reasons, such as a
        ' Windows shutdown, go ahead without a prompt.
        If e.CloseReason = CloseReason.UserClosing AndAlso FrmMain.sendCmdSyn.Count > 0 Then
            If MsgBox("内存中还有未发送的信息，确认是否退出！", MsgBoxStyle.YesNo, My.Resources.strAppTitle) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 for checked and 0 otherwise, the same encoding as ConvertBooleanToByte.
    ''' </summary>
    Public Function IsCheckBoxChecked(ByVal ckb As CheckBox) As Byte
        Dim p As Byte = 0
        If ckb.Checked Then
            p = 1
        Else
            p = 0
        End If
        Return p
    End Function

    ''' <summary>
    ''' Takes Single coordinates. InitGmap restores the saved view through this method.
    ''' </summary>
    Public Sub SetCurrentView(ByVal lat As Single, ByVal lng As Single, ByVal zoom As Int32, ByVal gmap As GMapControl)
        Dim pos As PointLatLng
        With gmap
            pos.Lat = lat
            pos.Lng = lng
            .Position = pos
            .Zoom = zoom
        End With
    End Sub

    ''' <summary>
    ''' Configures the control, picks the provider from settings and restores the saved view.
    ''' isGoogleSateMap is ByRef and is passed on to CorrectMap, so the caller's variable can
    ''' receive the classification.
    ''' </summary>
    Public Sub InitGmap(ByVal map As GMapControl, ByRef isGoogleSateMap As EnumIsGoogleMap)
        Try
            With map

                .ForceDoubleBuffer = True

                ' Tiles come from the server and are also kept in the cache. The geocoder, memory,
                ' placemark and route caches are all switched on.
                .Manager.Mode = AccessMode.ServerAndCache

                .Manager.UseGeocoderCache = True
                .Manager.UseMemoryCache = True
                .Manager.UsePlacemarkCache = True
                .Manager.UseRouteCache = True

                ' Vehicle drawing uses markers, and the measuring tool uses routes and markers, so
                ' these layers must stay enabled.
                .MarkersEnabled = True
                .PolygonsEnabled = True
                .RoutesEnabled = True

                .CanDragMap = True

                .IgnoreMarkerOnMouseWheel = False

                ' Wheel zoom centres on the mouse position.
                .MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter

                .ShowCenter = False

                .EmptyTileText = "WWW.MAPTILE.EXAMPLE"

                '地图供应商
                Try
                    ' Every provider in GMapProviders.List is compared by DbId with the saved
                    ' setting. A match becomes the control's provider and is passed to CorrectMap.
                    ' If nothing matches, the control keeps its current provider. Errors here are
                    ' logged separately, so the zoom limit, saved view and cursor tag below are
                    ' still applied.
                    For Each p As GMap.NET.MapProviders.GMapProvider In GMap.NET.MapProviders.GMapProviders.List
                        If p.DbId = My.Settings.appCureentMap Then
                            .MapProvider = p
                            CorrectMap(map, p, isGoogleSateMap)
                        End If
                    Next
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitGmap111 " & ex.StackTrace)
                End Try

                ' MaxZoom is set after the provider, so it is 21 whichever provider was chosen;
                ' ZoomIn stops at this level.
                .MaxZoom = 21
            End With

            With My.Settings
                SetCurrentView(.appCurrentLa, .appCurrentLon, .appCurrentZoom, map)
            End With

            ' Starts the map in pan mode by tagging the control's current cursor. DoMapMouseClick
            ' reads that tag as a non-measuring tool.
            map.Cursor.Tag = WindowsControlLibrary.ModulePublicFunction.GetCursorTagStr(EnumCursorType.Pan)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitGmap222" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 根据gmap中的地图供应商判断是否为google地图
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsGoogleMap(ByVal gmap As GMapControl) As EnumIsGoogleMap
        Dim m As EnumIsGoogleMap = EnumIsGoogleMap.False
        With gmap
            ' Only the simple type Name of the provider is compared. The Google, Bing and Yahoo
            ' satellite and hybrid provider classes give True, the Baidu provider gives Baidu, and
            ' everything else gives False, including the classes listed explicitly. MapCenter
            ' passes the result to CorrectLngLat.
            Select Case .MapProvider.GetType.Name
                Case GetType(GMap.NET.MapProviders.GoogleSatelliteMapProvider).Name, GetType(GMap.NET.MapProviders.GoogleHybridMapProvider).Name, GetType(GMap.NET.MapProviders.GoogleChinaSatelliteMapProvider).Name
                    m = EnumIsGoogleMap.True
                Case GetType(GMap.NET.MapProviders.BingHybridMapProvider).Name, GetType(GMap.NET.MapProviders.BingSatelliteMapProvider).Name
                    m = EnumIsGoogleMap.True
                Case GetType(GMap.NET.MapProviders.YahooHybridMapProvider).Name, GetType(GMap.NET.MapProviders.YahooSatelliteMapProvider).Name
                    m = EnumIsGoogleMap.True
                Case GetType(GMap.NET.MapProviders.MapABCProvider).Name, GetType(GMap.NET.MapProviders.ArcGIS_World_Physical_MapProvider).Name 'MapABC地图
                    m = EnumIsGoogleMap.False
                Case GetType(GMap.NET.MapProviders.QQSateMapProvider).Name
                    m = EnumIsGoogleMap.False
                Case GetType(GMap.NET.MapProviders.BaiduMapProvider).Name
                    m = EnumIsGoogleMap.Baidu
                Case Else
                    m = EnumIsGoogleMap.False
            End Select
        End With
        Return m
    End Function

    ''' <summary>
    ''' Returns the first index whose LnName equals lnName, skipping Nothing entries. The result is
    ''' -1 when there is no match or when the scan throws.
    ''' </summary>
    Public Function GetLnIndex(ByVal lnName As String, ByVal lnSaveList As List(Of ClassLn)) As Integer
        Try
            For i As Integer = 0 To lnSaveList.Count - 1
                If lnSaveList(i) IsNot Nothing Then
                    If lnSaveList(i).LnName = lnName Then
                        Return i
                    End If
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLnIndex")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 查找特定行的index
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataGridViewRowIndex(ByVal dgv As DataGridView, ByVal clmName1 As String, ByVal findStr1 As String, ByVal clmName2 As String, ByVal findStr2 As String) As Integer
        ' A row matches when both named cells equal their strings, and And evaluates both tests.
        ' Cell values are compared late-bound, and VB treats a Nothing value as equal to "", so
        ' searching for "" also matches empty cells. An unknown column name throws inside the
        ' loop; the exception is logged and -1 is returned.
        Try
            For Each row As DataGridViewRow In dgv.Rows
                If row.Cells(clmName1).Value = findStr1 And row.Cells(clmName2).Value = findStr2 Then
                    Return row.Index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDataGridViewRowIndex2")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Single-column version with the same comparison rules and the same -1 result.
    ''' </summary>
    Public Function GetDataGridViewRowIndex(ByVal dgv As DataGridView, ByVal clmName1 As String, ByVal findStr1 As String) As Integer
        Try
            For Each row As DataGridViewRow In dgv.Rows
                If row.Cells(clmName1).Value = findStr1 Then
                    Return row.Index
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDataGridViewRowIndex2")
        End Try
        Return -1
    End Function

    Public Sub DeletePtFromTmpLyr(ByRef myTempPtLyr As GMapOverlay, ByVal ptName As String)
        Try
            Dim myTempMarker As GMapMarker
            Dim delList As New List(Of GMapMarker)

            ' Matches are gathered first and removed in a second loop, because removing from
            ' Markers while a For Each enumerates it invalidates the enumerator. Every marker with
            ' the tag is removed, not just the first.
            For Each myTempMarker In myTempPtLyr.Markers
                If myTempMarker.Tag = ptName Then
                    delList.Add(myTempMarker)
                End If
            Next

            For Each myTempMarker In delList
                myTempPtLyr.Markers.Remove(myTempMarker)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePtFromTmpLyr")
        End Try
    End Sub

    Public Function ValideIp(ByVal IpStr As String) As Boolean
        ' An address counts as valid when every dot-separated part passes MyIsNumberic. Only the
        ' characters are checked, not the number of parts or their numeric range.
        Dim d() As String = IpStr.Split(CChar("."))
        For Each s As String In d
            If MyIsNumberic(s) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function ConvertBooleanToByte(ByVal b As Boolean) As Byte
        If b Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only exactly 1 maps to True; 0, 2 and every other value give False.
    ''' </summary>
    Public Function ConvertByteToBoolean(ByVal b As Byte) As Boolean
        If b = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "从列表中获取车牌号"

    ''' <summary>
    ''' Returns the plates of vehicles whose SimNo contains simNo as an ordinal, case-sensitive
    ''' substring, each plate once and in list order. An empty simNo matches every vehicle. A
    ''' vehicle with a Nothing SimNo throws, and the swallowed exception makes the whole result
    ''' Nothing rather than a partial list.
    ''' </summary>
    Public Function GetVNoListBySimNoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If myV.SimNo.Contains(simNo) Then
                    If myList.Contains(myV.VehicleNO) = False Then
                        myList.Add(myV.VehicleNO)
                    End If
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects the plate of every vehicle. With isDistinct, each value is kept once at its first
    ''' position, found through List.Contains. The other Get*ListFromVehiclelist functions below
    ''' follow the same pattern for other fields and return Nothing on any exception.
    ''' </summary>
    Public Function GetVNoListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.VehicleNO) = False Then
                        myList.Add(myV.VehicleNO)
                    End If
                Else
                    myList.Add(myV.VehicleNO)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same projection for TId; with isDistinct, each terminal id appears once in first-seen order.
    ''' </summary>
    Public Function GetTidListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.TId) = False Then
                        myList.Add(myV.TId)
                    End If
                Else
                    myList.Add(myV.TId)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same projection for CarColor. A Nothing colour is kept like any other value, and with
    ''' isDistinct it appears once.
    ''' </summary>
    Public Function GetCarColorListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.CarColor) = False Then
                        myList.Add(myV.CarColor)
                    End If
                Else
                    myList.Add(myV.CarColor)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Function GetCarModelListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.CarModel) = False Then
                        myList.Add(myV.CarModel)
                    End If
                Else
                    myList.Add(myV.CarModel)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same projection for SimNo.
    ''' </summary>
    Public Function GetSimListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.SimNo) = False Then
                        myList.Add(myV.SimNo)
                    End If
                Else
                    myList.Add(myV.SimNo)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Supplies the distinct group names that GetGroupInfoFromVehicleInfo walks. A Nothing name is
    ''' kept here and only fails later at .Length.
    ''' </summary>
    Public Function GetGroupNameListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If isDistinct Then
                    If myList.Contains(myV.groupName) = False Then
                        myList.Add(myV.groupName)
                    End If
                Else
                    myList.Add(myV.groupName)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring search on CarModel; vehicles with a Nothing model are skipped. Unlike the SimNo
    ''' search, plates are not deduplicated, so two vehicles with the same plate appear twice. The
    ''' parameter named simNo holds the search text.
    ''' </summary>
    Public Function GetVNoListByCarModelFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If myV.CarModel IsNot Nothing AndAlso myV.CarModel.Contains(simNo) Then
                    myList.Add(myV.VehicleNO)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as the car-model version, applied to CarColor.
    ''' </summary>
    Public Function GetVNoListByCarColorFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If myV.CarColor IsNot Nothing AndAlso myV.CarColor.Contains(simNo) Then
                    myList.Add(myV.VehicleNO)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring search on the plate itself. A Nothing plate throws, and the result becomes
    ''' Nothing.
    ''' </summary>
    Public Function GetVNoListByVnoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If myV.VehicleNO.Contains(simNo) Then
                    myList.Add(myV.VehicleNO)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same substring search on TId, returning plates. There is no Nothing check on TId.
    ''' </summary>
    Public Function GetVNoListByTidFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim myList As New List(Of String)
            For Each myV As ClassVehicleInfo In vl
                If myV.TId.Contains(simNo) Then
                    myList.Add(myV.VehicleNO)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' 通过组名称获得组list
    ''' </summary>
    ''' <param name="gl"></param>
    ''' <param name="gname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupListByGoupnameFromGrouplist(ByVal gl As List(Of ClassGroup), ByVal gname As String) As List(Of ClassGroup)
        ' Returns all groups with exactly this name, in list order. GetGroupInfoFromVehicleInfo
        ' uses only the first.
        Try
            Dim myList As New List(Of ClassGroup)
            For Each myV As ClassGroup In gl
                If myV.GroupName = gname Then
                    myList.Add(myV)
                End If
            Next

            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取某个组内的所有组
    ''' </summary>
    ''' <param name="vl">车辆对象组</param>
    ''' <param name="belongto">某个组的ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupListByGoupIDFromVehiclelist(ByVal vl As List(Of ClassGroup), ByVal belongto As Integer) As List(Of ClassGroup)
        ' Returns all groups whose groupID equals belongto. Given a group's belongto, the result
        ' is that group's parent, not its children, and GetGroupBelongTo climbs the hierarchy with
        ' it. On an exception it logs and returns Nothing.
        Try
            Dim myList As New List(Of ClassGroup)
            For Each myV As ClassGroup In vl
                If myV.groupID = belongto Then
                    myList.Add(myV)
                End If
            Next

            Return myList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupListByGoupIDFromVehiclelist")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 通过列表获得dgvrow集合
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="dgv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataGridViewRowListByVno(ByVal vno As String, ByVal dgv As DataGridView, ByVal colName As String) As List(Of DataGridViewRow)
        ' Returns every row whose colName cell equals vno, compared late-bound like
        ' GetDataGridViewRowIndex. An unknown column returns Nothing instead of an empty list.
        Try
            Dim myList As New List(Of DataGridViewRow)
            For Each r As DataGridViewRow In dgv.Rows
                If r.Cells(colName).Value = vno Then
                    myList.Add(r)
                End If
            Next
            Return myList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the report columns from scratch. The temperature column exists only when
    ''' appShowTempReport is on, and AddRowsToDataTable and SetDgvForOil test the same setting. If
    ''' the setting changes between building the table and filling or styling it, the ColumnTemp
    ''' lookups fail and are logged.
    ''' </summary>
    Public Sub InitDataTable(ByVal dt As DataTable)
        Try
            With dt
                .Columns.Clear()
                .Columns.Add(CreateTmpDtClm("vehicleNo", "车牌号", GetType(String)))
                .Columns.Add(CreateTmpDtClm("ColumnOil", "油耗", GetType(Double)))
                .Columns.Add(CreateTmpDtClm("ColumnDistance", "里程", GetType(Double)))
                If My.Settings.appShowTempReport Then
                    .Columns.Add(CreateTmpDtClm("ColumnTemp", "温度", GetType(Double)))
                End If

                .Columns.Add(CreateTmpDtClm("speed", "速度", GetType(UInt16)))
                .Columns.Add(CreateTmpDtClm("ColumnAltitude", "海拔", GetType(Int32)))
                .Columns.Add(CreateTmpDtClm("angle", "方向", GetType(UInt16)))
                .Columns.Add(CreateTmpDtClm("lng", "经度", GetType(Double)))
                .Columns.Add(CreateTmpDtClm("lat", "纬度", GetType(Double)))
                .Columns.Add(CreateTmpDtClm("currentTime", "时间", GetType(DateTime)))
                .Columns.Add(CreateTmpDtClm("colIsValide", "点火", GetType(Byte)))

                .Columns.Add(CreateTmpDtClm("IsValide", "有效", GetType(Byte)))
                .Columns.Add(CreateTmpDtClm("ColumnVoltage", "电压", GetType(Double)))
                .Columns.Add(CreateTmpDtClm("Columnweight", "重量", GetType(Double)))
                .Columns.Add(CreateTmpDtClm("Columnpresure", "压力", GetType(Double)))
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' ColumnName is the key that AddRowsToDataTable and SetDgvForOil use to find the column;
    ''' Caption holds the Chinese label.
    ''' </summary>
    Public Function CreateTmpDtClm(ByVal columnName As String, ByVal caption As String, ByVal t As Type) As DataColumn
        Try
            Dim dc As New DataColumn
            dc.Caption = caption
            dc.ColumnName = columnName
            dc.DataType = t

            Return dc
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateTmpDtClm")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A DataGridViewButtonCell template makes every cell in the new column a button.
    ''' </summary>
    Public Function CreateDataGridColumnCmd(ByVal colWidth As Integer, ByVal colName As String, ByVal colHeader As String) As DataGridViewColumn
        Try
            Dim dg As New DataGridViewColumn
            With dg
                .Width = colWidth
                .Name = colName
                .HeaderText = colHeader
                Dim cell As New DataGridViewButtonCell()
                .CellTemplate = cell
            End With
            Return dg
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateDataGridColumn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same construction with a text-box cell template, giving an ordinary text column.
    ''' </summary>
    Public Function CreateDataGridColumn(ByVal colWidth As Integer, ByVal colName As String, ByVal colHeader As String) As DataGridViewColumn
        Try
            Dim dg As New DataGridViewColumn
            With dg
                .Width = colWidth
                .Name = colName
                .HeaderText = colHeader
                Dim cell As New DataGridViewTextBoxCell()
                .CellTemplate = cell
            End With
            Return dg
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CreateDataGridColumn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 添加行到dt中
    ''' </summary>
    ''' <param name="extend"></param>
    ''' <param name="minMile"></param>
    ''' <param name="maxMile"></param>
    ''' <param name="isGoogleSatMap"></param>
    ''' <param name="plist"></param>
    ''' <param name="dt"></param>
    ''' <param name="bg"></param>
    ''' <remarks></remarks>
    Public Sub AddRowsToDataTable(ByVal extend As List(Of ClassSendMsg), ByRef minMile As Single, ByRef maxMile As Single, ByVal isGoogleSatMap As EnumIsGoogleMap, ByVal plist As List(Of PointLatLng), ByVal dt As DataTable, ByVal bg As System.ComponentModel.BackgroundWorker)
        ' Fills dt from the messages, collects map points into plist and reports progress through
        ' bg. minMile starts from the first message's Distance / 1000 and maxMile from 0, so
        ' maxMile stays 0 if no reading is positive. An empty extend throws at extend(0) before
        ' the table is cleared; the catch logs it and leaves dt and plist unchanged.
        Try
            minMile = extend(0).Distance / 1000
            maxMile = 0

            dt.Rows.Clear()
            For i As Integer = 0 To extend.Count - 1
                Dim sm As ClassSendMsg = extend.Item(i)
                Dim dr As DataRow = dt.NewRow()
                dr.Item("vehicleNo") = sm.Vno
                dr.Item("ColumnOil") = sm.Oil.ToString("f2")
                dr.Item("ColumnAltitude") = sm.altitude
                Dim dd As Single = sm.Distance / 1000
                ' CLng rounds to a whole number (ties to even) before formatting. A Distance of
                ' 12678 gives dd = 12.678; CLng gives 13, and the row stores "13.00", which the
                ' Double column converts to 13. minMile and maxMile use the unrounded dd.
                dr.Item("ColumnDistance") = (CLng(dd) \ 1L).ToString("f2")

                If dd < minMile Then
                    minMile = dd
                End If

                If dd > maxMile Then
                    maxMile = dd
                End If

                If My.Settings.appShowTempReport Then
                    dr.Item("ColumnTemp") = sm.temp.ToString("f2")
                End If

                dr.Item("currentTime") = sm.SystemTime
                dr.Item("speed") = sm.MyRecSpeed
                dr.Item("angle") = sm.MyRecAngel

                Dim x As Single = sm.MyRecLongtitude
                Dim y As Single = sm.MyRecLatitude

                ' A zero longitude or latitude leaves the lng and lat cells empty and adds no
                ' point. Otherwise the grid shows the raw coordinates to five decimals, while
                ' plist gets the pair that went through CorrectLngLat; PointLatLng takes latitude
                ' first.
                If x <> 0 And y <> 0 Then
                    CorrectLngLat(isGoogleSatMap, x, y)
                    Dim pos As PointLatLng = New PointLatLng(y, x)
                    dr.Item("lng") = sm.MyRecLongtitude.ToString("f5")
                    dr.Item("lat") = sm.MyRecLatitude.ToString("f5")
                    plist.Add(pos)
                End If

                dr.Item("colIsValide") = sm.IsPowerOn

                dr.Item("IsValide") = True
                dr.Item("ColumnVoltage") = sm.voltage
                ' 'columnWeight' and 'columnPresure' differ in case from the names InitDataTable
                ' created. DataRow lookup by name falls back to a case-insensitive match, so they
                ' resolve to those columns.
                dr.Item("columnWeight") = sm.weight
                dr.Item("columnPresure") = sm.presure

                dt.Rows.Add(dr)
                ' Progress uses floating division rounded to an Integer, so with 3 rows it reports
                ' 0, 33 and 67, never 100. ReportProgress throws unless the worker has
                ' WorkerReportsProgress set, and that exception would end the loop through the
                ' catch.
                bg.ReportProgress(i / extend.Count * 100)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddRowsToDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' 添加行到dt中
    ''' </summary>
    ''' <param name="extend"></param>
    ''' <param name="dt"></param>
    ''' <param name="isGoogleSatMap"></param>
    ''' <remarks></remarks>
    Public Sub AddRowsToDataTable(ByVal extend As List(Of ClassSendMsg), ByVal dt As DataTable, ByVal isGoogleSatMap As EnumIsGoogleMap)
        ' Same row mapping as the overload above, but with no distance range, point list or
        ' progress, and with coordinates shown to four decimals.
        Try
            dt.Rows.Clear()
            For i As Integer = 0 To extend.Count - 1
                Dim sm As ClassSendMsg = extend.Item(i)
                Dim dr As DataRow = dt.NewRow()
                dr.Item("vehicleNo") = sm.Vno
                dr.Item("ColumnOil") = sm.Oil.ToString("f2")
                dr.Item("ColumnAltitude") = sm.altitude
                Dim dd As Single = sm.Distance / 1000
                dr.Item("ColumnDistance") = (CLng(dd) \ 1L).ToString("f2")

                If My.Settings.appShowTempReport Then
                    dr.Item("ColumnTemp") = sm.temp.ToString("f2")
                End If

                dr.Item("currentTime") = sm.SystemTime
                dr.Item("speed") = sm.MyRecSpeed
                dr.Item("angle") = sm.MyRecAngel

                Dim x As Single = sm.MyRecLongtitude
                Dim y As Single = sm.MyRecLatitude

                If x <> 0 And y <> 0 Then
                    CorrectLngLat(isGoogleSatMap, x, y)
                    Dim pos As PointLatLng = New PointLatLng(y, x)
                    dr.Item("lng") = sm.MyRecLongtitude.ToString("f4")
                    dr.Item("lat") = sm.MyRecLatitude.ToString("f4")
                End If

                dr.Item("colIsValide") = sm.IsPowerOn

                dr.Item("IsValide") = True
                dr.Item("ColumnVoltage") = sm.voltage
                dr.Item("Columnpresure") = sm.presure
                dr.Item("Columnweight") = sm.weight

                dt.Rows.Add(dr)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddRowsToDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' 设置油耗监控 所有列的列宽度
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <remarks></remarks>
    Public Sub SetDgvForOil(ByVal dgv As DataGridView)
        ' Assumes the grid's columns were generated from InitDataTable's table, since every lookup
        ' uses those names. DataGridView column lookup by name ignores case, so 'ColumnWeight'
        ' finds 'Columnweight'. A missing column throws at the first bad lookup, is logged, and
        ' the remaining widths and headers are skipped. Weight and pressure get headers but keep
        ' their default widths.
        Try
            With dgv
                .Columns("vehicleNo").Width = 100
                .Columns("speed").Width = 80
                .Columns("currentTime").Width = 140
                .Columns("angle").Width = 80
                .Columns("lng").Width = 100
                .Columns("lat").Width = 100
                .Columns("ColumnOil").Width = 80
                If My.Settings.appShowTempReport Then
                    .Columns("ColumnTemp").Width = 80
                End If
                .Columns("ColumnAltitude").Width = 80
                .Columns("ColumnDistance").Width = 100
                .Columns("colIsValide").Width = 80
                .Columns("IsValide").Width = 80
                .Columns("ColumnVoltage").Width = 80


                .Columns("vehicleNo").HeaderText = "车牌号"
                .Columns("speed").HeaderText = "速度"
                .Columns("currentTime").HeaderText = "时间"
                .Columns("angle").HeaderText = "方向"
                .Columns("lng").HeaderText = "经度"
                .Columns("lat").HeaderText = "纬度"

                .Columns("ColumnOil").HeaderText = "油耗"
                .Columns("ColumnDistance").HeaderText = "里程"
                If My.Settings.appShowTempReport Then
                    .Columns("ColumnTemp").HeaderText = "温度"
                End If
                .Columns("ColumnAltitude").HeaderText = "海拔"
                .Columns("colIsValide").HeaderText = "点火"
                .Columns("IsValide").HeaderText = "有效"
                .Columns("ColumnVoltage").HeaderText = "电压"
                .Columns("ColumnWeight").HeaderText = "重量"
                .Columns("ColumnPresure").HeaderText = "压力"
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetDgvForOil")
        End Try
    End Sub

    ''' <summary>
    ''' With the user setting enabled, only the sign of val matters: positive selects the true text,
    ''' zero the zero text, negative the false text. With containsHeader, the header and ":" come
    ''' first, so val = -3 gives header &amp; ":" &amp; the false text. With the setting off, oriStr
    ''' is returned unchanged.
    ''' </summary>
    Public Function GetAltitudeDisplay(ByVal oriStr As String, ByVal val As Integer, ByVal containsHeader As Boolean, ByVal appUserConfigAltitudeEnabled As Boolean, ByVal appUserConfigAltitudeTrueStr As String, ByVal appUserConfigAltitudeZeroStr As String, ByVal appUserConfigAltitudeFalseStr As String, ByVal appUserConfigAltitudeHeaderStr As String) As String
        If appUserConfigAltitudeEnabled Then
            Dim str As String = String.Empty
            Select Case val
                Case Is > 0
                    str = appUserConfigAltitudeTrueStr
                Case Is = 0
                    str = appUserConfigAltitudeZeroStr
                Case Is < 0
                    str = appUserConfigAltitudeFalseStr
            End Select
            If containsHeader Then
                Return appUserConfigAltitudeHeaderStr & ":" & str
            Else
                Return str
            End If

        Else
            Return oriStr
        End If
    End Function

    ''' <summary>
    ''' Voltage counterpart of GetAltitudeDisplay, with the same sign rules and header handling.
    ''' </summary>
    Public Function GetVoltageDisplay(ByVal oriStr As String, ByVal val As Integer, ByVal containsHeader As Boolean, ByVal appUserConfigVoltageEnable As Boolean, ByVal appUserConfigVoltageTrue As String, ByVal appUserConfigVoltageZero As String, ByVal appUserConfigVoltageFalse As String, ByVal appUserConfigVoltageHeader As String) As String
        If appUserConfigVoltageEnable Then
            Dim str As String = String.Empty
            Select Case val
                Case Is > 0
                    str = appUserConfigVoltageTrue
                Case Is = 0
                    str = appUserConfigVoltageZero
                Case Is < 0
                    str = appUserConfigVoltageFalse
            End Select
            If containsHeader Then
                Return appUserConfigVoltageHeader & ":" & str
            Else
                Return str
            End If

        Else
            Return oriStr
        End If
    End Function

    ''' <summary>
    ''' 显示通用图属性
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowMVPPropertyByName(ByVal ptName As String, ByVal showType As WindowsControlLibrary.Mapx.EnumMapxObjectType, ByRef f As FormPLZManager, ByVal plzManager As ClassPLZManager, Optional ByVal tid As String = "")
        ' Loads the alert settings of the named map object into the form. With no stored record it
        ' fills defaults by type. Lines get distance 20, window 00:00:01-23:59:59, overspeed 80
        ' and zero stay and run times. Regions and rectangles get the same window and overspeed
        ' with all zone boxes cleared, and other types only clear AlertToPhone.
        Try
            With f
                Dim p As ClassZoneAlertSet = plzManager.GetMAPByNameType(ptName, showType, tid)
                If p Is Nothing Then
                    Select Case showType
                        Case EnumMapxObjectType.miObjectTypeLine
                            .TextBoxAlertDistance.Text = 20
                            .RichTextBoxAlertTime.Text = "00:00:01-23:59:59"
                            .TextBoxOverspeed.Text = 80
                            .TextBoxStayTimeOut.Text = 0
                            .TextBoxRunTime.Text = 0
                        Case EnumMapxObjectType.miObjectTypeRegion, EnumMapxObjectType.miObjectTypeRect
                            .RichTextBoxAlertTime.Text = "00:00:01-23:59:59"
                            .TextBoxOverspeed.Text = 80
                            .CheckBoxZoneIn.Checked = False
                            .CheckBoxZoneOut.Checked = False
                            .CheckBoxShiGuQu.Checked = False
                            .CheckBoxIsBusStation.Checked = False
                            .CheckBoxZoneSort.Checked = False
                            .TextBoxStayTimeOut.Text = 0
                            .TextBoxRunTime.Text = 0
                    End Select
                    .CheckBoxAlertToPhone.Checked = False
                    .StatusStripMain.Text = ptName & "没有找到MVP"
                Else
                    .StatusStripMain.Text = ptName & "找到MVP"
                    .TextBoxAlertDistance.Text = p.Distance
                    ' Stored time windows separate entries with "//", which become line breaks for
                    ' editing: "08:00-12:00//14:00-18:00" shows as two lines.
                    .RichTextBoxAlertTime.Text = p.AlertTimeStr.ToString.Replace("//", vbNewLine)
                    .TextBoxOverspeed.Text = p.OverSpeed
                    .CheckBoxZoneIn.Checked = p.ZoneIn
                    .CheckBoxZoneOut.Checked = p.ZoneOut
                    .TextBoxStayTimeOut.Text = p.ZoneTimeOutAlert
                    .CheckBoxZoneSort.Checked = p.IsZoneSort
                    .CheckBoxShiGuQu.Checked = p.IsShiGUQU
                    .CheckBoxIsBusStation.Checked = p.IsBusStation
                    .TextBoxRunTime.Text = p.ZoneStayTime
                    .CheckBoxAlertToPhone.Checked = p.AlertToPhone

                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ShowMVPPropertyByName")
        End Try
    End Sub

    Public Sub ShowVMVPPropertyByName(ByVal ptName As String, ByVal tid As String, ByVal showType As WindowsControlLibrary.Mapx.EnumMapxObjectType, ByRef f As FormPLZManager, ByVal plzManager As ClassPLZManager)
        Try
            ' Only the vehicle-specific set for tid is consulted. If it has no Tid, or none of its
            ' zone sets has the requested type, the form is left unchanged. The first set of a
            ' matching type calls ShowMVPPropertyByName with tid, which loads the record by name,
            ' type and tid.
            Dim vindex As Integer = plzManager.IsContainsTidInVmap(tid)
            If vindex <> -1 Then
                Dim vm As ClassVehicleMoveAlertProperty = plzManager.GetVMALIST.Item(vindex)
                If vm.Tid Is Nothing Then
                    Exit Sub
                Else
                    For Each m As ClassZoneAlertSet In vm.MAP
                        If m.Type = showType Then
                            ShowMVPPropertyByName(ptName, m.Type, f, plzManager, tid)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ShowVMVPPropertyByName")
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the alert panel by hand with a running position: L is the next x and T the current
    ''' row top, and each control goes 2 px after the previous one. Row one holds four label and
    ''' text-box pairs with 30 px boxes. Row two holds the zone checkboxes, and the time group fills
    ''' what remains.
    ''' </summary>
    Public Sub MyResize(ByVal f As FormPLZManager, ByVal showType As EnumMapxObjectType)
        Try
            Dim labW As Integer = 30
            With f
                '##########################################################################################################################################################################
                .GroupBoxAlert.Height = .SplitContainer2.Panel2.Height

                Dim L As Integer = 2
                Dim T As Integer = 10
                ' Labels sit at T + 2 and text boxes at T - 1; T then advances by one text-box
                ' height for the next row.
                .LabelAlertDistance.Top = 2 + T
                .LabelAlertDistance.Left = L

                .TextBoxAlertDistance.Top = T - 1
                L = .LabelAlertDistance.Width + 2
                .TextBoxAlertDistance.Left = L
                .TextBoxAlertDistance.Width = labW
                L = L + .TextBoxAlertDistance.Width + 2

                .LabelOverSpeed.Top = 2 + T
                .LabelOverSpeed.Left = L
                .TextBoxOverspeed.Top = T - 1
                L = L + .LabelOverSpeed.Width + 2
                .TextBoxOverspeed.Left = L
                .TextBoxOverspeed.Width = labW
                L = L + .TextBoxOverspeed.Width + 2

                .LabelStayTimeOut.Top = 2 + T
                .LabelStayTimeOut.Left = L
                .TextBoxStayTimeOut.Top = T - 1
                L = L + .LabelStayTimeOut.Width + 2
                .TextBoxStayTimeOut.Left = L
                .TextBoxStayTimeOut.Width = labW
                L = L + .TextBoxStayTimeOut.Width + 2

                .LabelRunTime.Top = 2 + T
                .LabelRunTime.Left = L
                .TextBoxRunTime.Top = T - 1
                L = L + .LabelRunTime.Width + 2
                .TextBoxRunTime.Left = L
                .TextBoxRunTime.Width = labW

                T = T + .TextBoxOverspeed.Height

                L = 2
                ' Zone checkboxes apply only to regions and rectangles. For any other type they
                ' are hidden, and AlertToPhone moves to the left edge of the row.
                If showType = EnumMapxObjectType.miObjectTypeRegion Or showType = EnumMapxObjectType.miObjectTypeRect Then
                    .CheckBoxZoneOut.Visible = True
                    .CheckBoxZoneIn.Visible = True
                    .CheckBoxZoneSort.Visible = True
                    .CheckBoxShiGuQu.Visible = True
                    .CheckBoxIsBusStation.Visible = True
                    .CheckBoxZoneIn.Top = 2 + T
                    .CheckBoxZoneIn.Left = L

                    .CheckBoxZoneOut.Top = 2 + T
                    L = .CheckBoxZoneIn.Width + 2
                    .CheckBoxZoneOut.Left = L

                    .CheckBoxZoneSort.Top = 2 + T
                    L = L + .CheckBoxZoneOut.Width + 2
                    .CheckBoxZoneSort.Left = L

                    .CheckBoxShiGuQu.Top = 2 + T
                    L = L + .CheckBoxZoneSort.Width + 2
                    .CheckBoxShiGuQu.Left = L

                    .CheckBoxIsBusStation.Top = 2 + T
                    L = L + .CheckBoxShiGuQu.Width + 2
                    .CheckBoxIsBusStation.Left = L

                    .CheckBoxAlertToPhone.Top = 2 + T
                    L = L + .CheckBoxIsBusStation.Width + 2
                    .CheckBoxAlertToPhone.Left = L

                    T = T + .CheckBoxZoneIn.Height
                    L = 2
                Else
                    .CheckBoxZoneIn.Visible = False
                    .CheckBoxZoneOut.Visible = False
                    .CheckBoxZoneSort.Visible = False
                    .CheckBoxShiGuQu.Visible = False
                    .CheckBoxIsBusStation.Visible = False

                    .CheckBoxAlertToPhone.Top = 2 + T
                    .CheckBoxAlertToPhone.Left = L

                    T = T + .CheckBoxAlertToPhone.Height
                    L = 2
                End If

                .GroupBoxAlertTime.Top = T
                .GroupBoxAlertTime.Left = L
                .GroupBoxAlertTime.Width = .GroupBoxAlert.Width - 4
                ' The time group takes the panel height left below T, minus 60 px. The rich text
                ' box then gets that height minus its top margin, the SplitContainer3 height, one
                ' date-picker height and 36 px.
                .GroupBoxAlertTime.Height = .GroupBoxAlert.Height - T - 60
                L = 2
                T = 10
                .RichTextBoxAlertTime.Top = T
                .RichTextBoxAlertTime.Left = L
                .RichTextBoxAlertTime.Width = .GroupBoxAlert.Width - 8
                .RichTextBoxAlertTime.Height = .GroupBoxAlertTime.Height - T - .SplitContainer3.Height - .DateTimePickerStart.Height - 36

                T = T + .RichTextBoxAlertTime.Height + 2
                .DateTimePickerStart.Top = T
                .DateTimePickerStart.Left = L
                ' The two date pickers share the width left after the end label. Group width 300
                ' and label width 20 give 276, so each picker is 138 px; an odd value such as 277
                ' gives 138.5, which CInt rounds to the even 138.
                Dim myInt As Integer = (.GroupBoxAlertTime.Width - 4 - .LabelTimeEnd.Width)
                .DateTimePickerStart.Width = CInt(myInt / 2)
                L = L + .DateTimePickerStart.Width
                .LabelTimeEnd.Top = T + 2
                .LabelTimeEnd.Left = L
                L = L + .LabelTimeEnd.Width
                .DateTimePickerEnd.Top = T
                .DateTimePickerEnd.Left = L
                .DateTimePickerEnd.Width = CInt(myInt / 2)

                With .ListViewVehiclePointList
                    ' The list's first column is stretched to the group box width minus 2, but
                    ' only when the box is wider than 20 px, so a very narrow box never produces a
                    ' tiny or negative column width.
                    If .Columns.Count > 0 Then
                        If f.GroupBoxVMS.Width > 20 Then
                            .Columns(0).Width = f.GroupBoxVMS.Width - 2
                        End If
                    End If
                End With

                .ButtonMoveOut.Width = .ButtonMoveIn.Width
                .ButtonMoveOut.Left = .ButtonMoveIn.Left

                With .SplitContainer1
                    ' Keeps the lower panel of SplitContainer1 at 125 px whenever the container is
                    ' taller than that. Smaller heights leave the splitter alone, because setting
                    ' SplitterDistance out of range throws.
                    If .Height > 125 Then
                        .SplitterDistance = .Height - 125
                    End If
                End With

                '##########################################################################################################################################################################
                With .SplitContainer2
                    ' Same guard for a 340 px bottom panel. It is set only when it is off by more
                    ' than the pixel Mono's layout may take from it: setting it raises SplitterMoved,
                    ' whose handler runs this again.
                    If .Height > 340 AndAlso Math.Abs(.SplitterDistance - (.Height - 340)) > 1 Then
                        .SplitterDistance = .Height - 340
                    End If
                End With

                With .ListViewPointList
                    If .Columns.Count > 0 Then
                        If f.GroupBoxPointList.Width > 20 Then
                            .Columns(0).Width = f.GroupBoxPointList.Width - 2
                        End If
                    End If
                End With

                With .GroupBoxPointList
                    .Height = f.SplitContainer2.Panel1.Height

                    ' Buttons are positioned from the group box's Bottom, so they follow its lower
                    ' edge as the splitter moves. Refresh starts after the select-all checkbox and
                    ' Delete sits 8 px right of Refresh, both 80 px wide. Below 50 px nothing is
                    ' repositioned.
                    If .Height > 50 Then
                        f.ListViewPointList.Height = .Height - 80
                        f.CheckBoxCheckAllPoint.Left = .Left + 2
                        f.CheckBoxCheckAllPoint.Top = .Bottom - 35

                        f.ButtonRefresh.Left = .Left + 2 + f.CheckBoxCheckAllPoint.Width
                        f.ButtonRefresh.Top = .Bottom - 45
                        f.ButtonRefresh.Width = 80

                        f.ButtonDel.Left = f.ButtonRefresh.Right + 8
                        f.ButtonDel.Top = .Bottom - 45
                        f.ButtonDel.Width = 80
                    End If
                End With

            End With
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "myresize")
        End Try
    End Sub


    ''' <summary>
    ''' 显示txt文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowReportTxt(ByVal f As String, ByVal title As String)
        Try
            ' A Nothing path shows nothing. Otherwise each call opens a new report form, docked as
            ' a document tab in the main dock panel and titled with the 报表 suffix.
            If f IsNot Nothing Then
                Dim reportTxtForm As New FormReportTxt
                reportTxtForm.fileStr = f
                reportTxtForm.TabText = title & "报表"
                reportTxtForm.Text = title & "报表"
                With reportTxtForm
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Show(FrmMain.DockPanelMain)
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ShowReportTxt")
        End Try

    End Sub

    Public Delegate Sub DelegateInvokeObject(ByVal para As Object)


    ''' <summary>
    ''' Only the caption and name are applied, so the column keeps DataColumn's default data type,
    ''' String.
    ''' </summary>
    Public Function NewDataTableCol(ByVal columnName As String, ByVal caption As String, Optional ByVal width As Integer = 0, Optional ByVal isShow As Boolean = False) As DataColumn
        Dim col As New DataColumn
        With col
            .Caption = caption
            .ColumnName = columnName
        End With
        Return col
    End Function
End Module
