' Shared helpers for a vehicle-monitoring client built on GMap.NET and the WeifenLuo docking
' library: message boxes, docking skins, state-to-text conversions, overlay creation, map
' navigation, distance measuring, vehicle marker drawing, vehicle and group list queries, report
' tables and form layout. The map's interaction mode is held in the Tag of the control's current
' cursor. LoadCurSor, DisDistance, DoDistanceCal and InitGmap write that Tag, and DoMapMouseClick
' reads it to decide what a click does. Vehicle markers are keyed by plate in their own Tag:
' DrawCar picks a colour factory from online, alarm, speed, load and power state, then overwrites
' the marker with the same Tag, so repeated reports for one plate move a single marker. MapCenter
' and AddRowsToDataTable pass coordinates through CorrectLngLat, using IsGoogleMap's
' classification of the current provider. Many methods log exceptions through ClassMyLog and
' return Nothing, -1 or a partly filled result rather than rethrowing.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports System.Math
Imports System.Data.OleDb

Module Functions
    ''' <summary>
    ''' Read from application settings once, when the module is first used, so DrawCar keeps that
    ''' value even if the setting changes later in the session. When True, a stopped vehicle's
    ''' colour depends on its load state; when False, only speed and power state decide it.
    ''' </summary>
    Private isCheckLoadOn As Boolean = My.Settings.appIsCheckLoadOn
    ''' <summary>
    ''' Holds the cursors LoadCurSor has created from files and not yet replaced. Membership decides
    ''' whether LoadCurSor may dispose a replaced cursor. Stock cursors such as Cursors.Cross, which
    ''' DisDistance sets, are never in the set and so are never disposed here.
    ''' </summary>
    Private loadedCursors As New HashSet(Of Cursor)
    Public Delegate Sub DelegateInvokeObject(ByVal para As Object)
#Region "消息框函数"

    ''' <summary>
    ''' Uses the application-wide caption appDisplayTitle. The ShowMsgBox overloads show an OK-only
    ''' box owned by FrmMain, so it stays above the main window and blocks it until closed.
    ''' </summary>
    Public Sub ShowMsgBox(ByVal msgContent As String)
        ShowMsgBox(msgContent, appDisplayTitle)
    End Sub

    Public Sub ShowMsgBox(ByVal msgContent As String, ByVal btnType As MsgBoxStyle, ByVal title As String)
        MessageBox.Show(FrmMain, msgContent, title, MessageBoxButtons.OK)
    End Sub
    Public Sub ShowMsgBox(ByVal msgContent As String, ByVal title As String)
        MessageBox.Show(FrmMain, msgContent, title, MessageBoxButtons.OK)
    End Sub

    Public Sub ShowAlertMsgBox(ByVal msgContent As String, ByVal title As String)
        ShowMsgBox(msgContent, "车辆报警")
    End Sub

#End Region
#Region "返回多样窗体外观"
    ''' <summary>
    ''' Builds a new auto-hide strip skin on each call. Both gradients use equal start and end
    ''' colours, so the strip and its tabs render as flat dark greys with light grey tab text. A new
    ''' Font is created on every call and handed to the skin, not disposed here.
    ''' </summary>
    Public Function GetAutoHideSkin() As WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin
        Dim res As New WeifenLuo.WinFormsUI.Docking.AutoHideStripSkin
        With res
            With .DockStripGradient
                .StartColor = Color.FromArgb(52, 52, 52)
                .EndColor = Color.FromArgb(52, 52, 52)
                .LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
            End With
            With .TabGradient
                .StartColor = Color.FromArgb(33, 33, 33)
                .EndColor = Color.FromArgb(33, 33, 33)
                .TextColor = Color.FromArgb(228, 228, 228)
            End With
            .TextFont = New Font("Showcard Gothic", 10)
        End With
        Return res
    End Function

    ''' <summary>
    ''' Builds a document-strip skin on each call. The strip fades vertically from white to a pale
    ''' grey, the active tab is flat blue with white text, and inactive tabs are flat grey with
    ''' lighter grey text.
    ''' </summary>
    Public Function GetDockSkin() As WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin
        Dim res As New WeifenLuo.WinFormsUI.Docking.DockPaneStripSkin
        With res.DocumentGradient
            With .DockStripGradient
                .LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
                .StartColor = Color.FromArgb(255, 255, 255)
                .EndColor = Color.FromArgb(241, 242, 244)
            End With
            With .ActiveTabGradient
                .StartColor = Color.FromArgb(113, 150, 219)
                .EndColor = Color.FromArgb(113, 150, 219)
                .TextColor = Color.White
            End With
            With .InactiveTabGradient
                .StartColor = Color.FromArgb(147, 147, 147)
                .EndColor = Color.FromArgb(147, 147, 147)
                .TextColor = Color.FromArgb(215, 215, 215)
            End With
            ' Inside With res.DocumentGradient only leading-dot members bind to the gradient; this
            ' line names res explicitly, so the font is set on the skin itself.
            res.TextFont = New Font("SketchFlow Print", 10)
        End With
        Return res
    End Function

#End Region
#Region "字符串函数"
    ''' <summary>
    ''' Returns the member name through Enum.GetName, which yields Nothing for a value that is not a
    ''' defined member, so a display cell fed from this can come out empty.
    ''' </summary>
    Public Function GetValideStr(isValide As EnumIsValideGps) As String
        Return [Enum].GetName(GetType(EnumIsValideGps), isValide)
    End Function
    ''' <summary>
    ''' Returns one of two fixed characters for yes and no, for showing a Boolean in the interface.
    ''' </summary>
    Public Function GetYesNoStr(ByVal b As Boolean) As String
        If b Then
            Return "是"
        Else
            Return "否"
        End If
    End Function
    Public Function GetPowerOnStr(ByVal isPowerOn As EnumIsPowerOn) As String
        Return [Enum].GetName(GetType(EnumIsPowerOn), isPowerOn)
    End Function
    ''' <summary>
    ''' Chooses among three caller-supplied labels. Only Unloading and Loading get their own labels.
    ''' Unknown and every other member, including Unloaded and Offline, fall to loadOnStopStr, so
    ''' passing the result back through GetLoadOnStateFromStr turns those states into Unknown.
    ''' </summary>
    Public Function GetLoadOnStr(ByVal isLoadOn As EnumLoadOnState, ByVal loadOnFalseStr As String, ByVal loadOnTrueStr As String, ByVal loadOnStopStr As String) As String
        Select Case isLoadOn
            Case EnumLoadOnState.Unloading
                Return loadOnFalseStr
            Case EnumLoadOnState.Loading
                Return loadOnTrueStr
            Case EnumLoadOnState.Unknown
                Return loadOnStopStr
            Case Else
                Return loadOnStopStr
        End Select
    End Function
    ''' <summary>
    ''' Reverse of GetLoadOnStr. Select Case tests its cases in order, so if two labels are equal
    ''' the first matching case wins. For example, with loadOnFalseStr and loadOnTrueStr set to the
    ''' same text, that text gives Unloading. Any string that matches none of the labels gives
    ''' Unknown.
    ''' </summary>
    Public Function GetLoadOnStateFromStr(ByVal loadOnStr As String, ByVal loadOnFalseStr As String, ByVal loadOnTrueStr As String, ByVal loadOnStopStr As String) As EnumLoadOnState
        Select Case loadOnStr
            Case loadOnFalseStr
                Return EnumLoadOnState.Unloading
            Case loadOnTrueStr
                Return EnumLoadOnState.Loading
            Case loadOnStopStr
                Return EnumLoadOnState.Unknown
            Case Else
                Return EnumLoadOnState.Unknown
        End Select
    End Function
#End Region
#Region "将标号图标设置到地图上"
    ''' <summary>
    ''' Linear scan of the control's overlays by Id. Only existence is reported, so several overlays
    ''' sharing one Id still just give True.
    ''' </summary>
    Public Function IsLyrExist(ByVal g As GMapControl, ByVal lyrName As String) As Boolean
        For Each lyr As GMapOverlay In g.Overlays
            If lyr.Id = lyrName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates the overlay only on first use. When an overlay with Id mytemplyr is already on the
    ''' control, the method returns without touching myTempPointLyr, so the caller's variable keeps
    ''' whatever it held before, possibly Nothing. Only on first creation is the new overlay both
    ''' added to the control and handed back through the ByRef argument.
    ''' </summary>
    Public Sub CreateTempLyr(ByVal g As GMapControl, ByRef myTempPointLyr As GMapOverlay)
        If IsLyrExist(g, "mytemplyr") Then
            Exit Sub
        End If
        With g.Overlays
            myTempPointLyr = New GMapOverlay("mytemplyr")
            myTempPointLyr.IsVisibile = True
            .Add(myTempPointLyr)
        End With
    End Sub

    ''' <summary>
    ''' Same pattern as CreateTempLyr for the overlay with Id mysearchlyr: it is created and
    ''' returned once, and on later calls the ByRef argument is left as the caller passed it.
    ''' </summary>
    Public Sub CreateSearchLyr(ByVal g As GMapControl, ByRef myTempPointLyr As GMapOverlay)
        If IsLyrExist(g, "mysearchlyr") Then
            Exit Sub
        End If
        With g.Overlays
            myTempPointLyr = New GMapOverlay("mysearchlyr")
            myTempPointLyr.IsVisibile = True
            .Add(myTempPointLyr)
        End With
    End Sub
    ''' <summary>
    ''' Has no existence check. Each call adds another overlay with Id carlyr and rebinds lyrMyLayer
    ''' to the newest one, so calling it again leaves the earlier overlays, and their markers, on
    ''' the map.
    ''' </summary>
    Public Sub CreateAnimationLyr(ByVal g As GMapControl, ByRef lyrMyLayer As GMapOverlay)
        With g.Overlays
            lyrMyLayer = New GMapOverlay("carlyr")
            lyrMyLayer.IsVisibile = True
            .Add(lyrMyLayer)
        End With
    End Sub

    ''' <summary>
    ''' Adds two overlays in a fixed order, the line overlay first and the point overlay second, so
    ''' the point overlay follows the line overlay in g.Overlays. Like CreateAnimationLyr it has no
    ''' existence check, so repeated calls add further pairs.
    ''' </summary>
    Public Sub CreateTrackPntAndLineLyr(ByVal g As GMapControl, ByRef myTrackLineLayer As GMapOverlay, ByRef myTrackPntLyr As GMapOverlay)
        With g.Overlays
            myTrackLineLayer = New GMapOverlay("myTrackLineLyr")
            myTrackLineLayer.IsVisibile = True
            .Add(myTrackLineLayer)
            myTrackPntLyr = New GMapOverlay("myTrackPointLyr")
            myTrackPntLyr.IsVisibile = True
            .Add(myTrackPntLyr)
        End With
    End Sub

    ''' <summary>
    ''' Also unconditional: each call adds a new overlay with Id distancelyr and returns it through
    ''' lyrTemp.
    ''' </summary>
    Public Sub CreateDistanceLyr(ByVal g As GMapControl, ByRef lyrTemp As GMapOverlay)
        With g.Overlays
            lyrTemp = New GMapOverlay("distancelyr")
            lyrTemp.IsVisibile = True
            .Add(lyrTemp)
        End With
    End Sub

#End Region
#Region "加载图片到地图上"
    ''' <summary>
    ''' The Single arguments widen to the Double fields of PointLatLng. No coordinate correction or
    ''' zero check is made here, unlike MapCenter. Any exception from the control is logged, not
    ''' rethrown.
    ''' </summary>
    Public Sub Center(ByVal g As GMapControl, ByVal lat As Single, ByVal lng As Single)
        Try
            With g
                .Position = New PointLatLng(lat, lng)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Center")
        End Try
    End Sub

    ''' <summary>
    ''' Puts map dragging back on the left button and loads the pan cursor from the cursor folder.
    ''' LoadCurSor stores pan in the new cursor's Tag.
    ''' </summary>
    Public Sub Pan(ByVal g As GMapControl)
        Try
            With g
                .DragButton = Windows.Forms.MouseButtons.Left
                LoadCurSor(g, "pan")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Pan")
        End Try
    End Sub

    ''' <summary>
    ''' Zooms in one level, then shows the zoom-in cursor. It does nothing at all while the control
    ''' shows the stock Hand cursor. MaxZoom caps the level: at Zoom 21 with MaxZoom 21 the level
    ''' stays 21, but the cursor is still swapped.
    ''' </summary>
    Public Sub ZoomIn(ByVal g As GMapControl)
        Try
            With g
                If .Cursor = Cursors.Hand Then
                    Exit Sub
                End If
                If (.Zoom < .MaxZoom) Then
                    .Zoom += 1
                End If
                LoadCurSor(g, "zoomin")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZoomIn")
        End Try
    End Sub

    ''' <summary>
    ''' Changes no zoom level. It only moves dragging to the right mouse button and shows the
    ''' zoom-in cursor, leaving left clicks to other handlers.
    ''' </summary>
    Public Sub ZoomInCursor(ByVal g As GMapControl)
        Try
            With g
                .DragButton = Windows.Forms.MouseButtons.Right
                LoadCurSor(g, "zoomin")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZoomInCursor")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of ZoomIn. It is skipped entirely under the Hand cursor; otherwise it zooms out one
    ''' level but never below MinZoom. With Zoom equal to MinZoom the level stays the same, yet the
    ''' zoom-out cursor is still loaded.
    ''' </summary>
    Public Sub ZoomOut(ByVal g As GMapControl)
        Try
            With g
                If .Cursor = Cursors.Hand Then
                    Exit Sub
                End If
                If (.Zoom > .MinZoom) Then
                    .Zoom -= 1
                End If
                LoadCurSor(g, "zoomout")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZoomOut")
        End Try
    End Sub

    ''' <summary>
    ''' Like ZoomInCursor: dragging moves to the right button and the zoom-out cursor appears, with
    ''' no change to the zoom level.
    ''' </summary>
    Public Sub ZoomOutCursor(ByVal g As GMapControl)
        Try
            With g
                .DragButton = Windows.Forms.MouseButtons.Right
                LoadCurSor(g, "zoomout")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ZoomOutCursor")
        End Try
    End Sub

    ''' <summary>
    ''' Loads &lt;program folder&gt;\cursor\&lt;name&gt;.cur with the name lower-cased, so "ZoomIn"
    ''' reads zoomin.cur. The new cursor is assigned before the old one is disposed, so the control
    ''' never holds a disposed cursor. If the file is missing or invalid, the Cursor constructor
    ''' throws before any assignment; the exception is logged and the previous cursor stays in
    ''' place.
    ''' </summary>
    Public Sub LoadCurSor(ByRef g As GMapControl, ByVal cursorName As String)
        Try
            With g
                Dim str As String = GetStartPath() & "\cursor\" & cursorName.ToLower & ".cur"
                Dim cur As New Cursor(str)
                Dim oldCur As Cursor = .Cursor
                .Cursor = cur
                ' The Tag keeps cursorName exactly as passed, not lower-cased, so later Tag checks
                ' see the caller's spelling.
                .Cursor.Tag = cursorName
                loadedCursors.Add(cur)
                ' HashSet.Remove returns False for cursors this method did not create, such as
                ' Cursors.Cross or Cursors.Hand, so only file-loaded cursors are disposed and
                ' shared system cursors stay usable.
                If loadedCursors.Remove(oldCur) Then
                    oldCur.Dispose()
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "LoadCurSor")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the executable's folder typed as Object; the &amp; concatenation in LoadCurSor turns
    ''' it into a string.
    ''' </summary>
    Public Function GetStartPath() As Object
        Return My.Application.Info.DirectoryPath
    End Function
#End Region
#Region "长度、面积量算"
    ''' <summary>
    ''' Switches to the stock cross cursor and writes the distance-mode tag into it. DoMapMouseClick
    ''' reads that tag and treats each later click as a measurement point.
    ''' </summary>
    Public Sub DisDistance(ByRef g As GMapControl)
        With g
            .Cursor = Cursors.Cross
            .Cursor.Tag = GetCursorTagStr(EnumCursorType.Enum_Cursor_Distance)
        End With
    End Sub
    ''' <summary>
    ''' Starts a new measurement. It empties the shared point list and the overlay's routes and
    ''' markers, moves dragging to the right button, and retags the cursor with the next-point
    ''' state. The returned label always shows zero kilometres, because no points exist yet.
    ''' </summary>
    Public Function DoDistanceCal(ByVal g As GMapControl, ByVal tmpPts As List(Of PointLatLng), ByVal lyrTemp As GMapOverlay) As String
        Dim distance As String = ""
        tmpPts.Clear()
        With lyrTemp
            .Routes.Clear()
            .Markers.Clear()
        End With
        g.DragButton = Windows.Forms.MouseButtons.Right
        g.Cursor.Tag = GetCursorTagStr(EnumCursorType.Enum_Cursor_Distance_Next)
        Return String.Format("距离:{0}KM", 0)
    End Function
    ''' <summary>
    ''' Reads the current mode from the cursor's Tag. In distance mode each click converts the pixel
    ''' under the mouse to latitude and longitude, appends it to tempPts, and redraws the whole path
    ''' as one red route through every point collected so far, with a start and an end cross marker.
    ''' The area modes are recognised but do nothing. distance is written only when the route has an
    ''' end point.
    ''' </summary>
    Public Sub DoMapMouseClick(ByVal g As GMapControl, ByVal e As MouseEventArgs, ByVal lyr As GMapOverlay, ByVal tempPts As List(Of PointLatLng), ByRef distance As String)
        Try
            Dim st As EnumCursorType = GetCursorTypeFromStr(g.Cursor.Tag)
            Select Case st
                Case EnumCursorType.Enum_Cursor_Distance
                    Try
                        ' FromLocalToLatLng uses the control's current view, so the same pixel
                        ' maps to different coordinates once the map has been panned or zoomed
                        ' between clicks.
                        Dim p As PointLatLng = g.FromLocalToLatLng(e.X, e.Y)
                        Dim r As GMapRoute
                        tempPts.Add(p)

                        With lyr
                            ' Routes and markers are cleared on every click because the route is
                            ' rebuilt from the full point list; without this, each click would
                            ' stack another copy of the path on top of the older, shorter ones.
                            .Routes.Clear()
                            .Markers.Clear()
                        End With

                        r = New GMapRoute(tempPts, "distance")
                        With r
                            .Stroke.Color = Color.Red
                            .Stroke.StartCap = Drawing2D.LineCap.Triangle
                            .Stroke.EndCap = Drawing2D.LineCap.ArrowAnchor
                        End With
                        lyr.Routes.Add(r)

                        ' GMapRoute.Distance is the route length in kilometres, summed over
                        ' consecutive points. The f2 format keeps two decimals, so 3.14159 is
                        ' shown as 3.14 in the label.
                        Dim dis As String = String.Format("距离:{0}KM", r.Distance.ToString("f2"))
                        Dim fromMarker As New Markers.GMarkerCross(r.From.Value)
                        With fromMarker
                            .ToolTipText = "起点"
                            .ToolTipMode = MarkerTooltipMode.Always
                        End With
                        ' When To is Nothing, the overlay keeps only the route: no markers are
                        ' shown and distance keeps its previous value.
                        If r.To IsNot Nothing Then
                            Dim toMarker As New Markers.GMarkerCross(r.To.Value)
                            With toMarker
                                .ToolTipText = "终点," & dis
                                .ToolTipMode = MarkerTooltipMode.Always
                            End With
                            lyr.Markers.Add(fromMarker)
                            lyr.Markers.Add(toMarker)

                            distance = dis
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "DoMapMouseClick")
                    End Try
                Case EnumCursorType.Enum_Cursor_Area

                Case EnumCursorType.Enum_Cursor_RectArea

            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DoMapMouseClick")
        End Try
    End Sub
#End Region
#Region "区域查询"

    ''' <summary>
    ''' Starts from the first point and replaces the candidate with any later point, unless the
    ''' candidate is both at or west of it (Lng not greater) and at or north of it (Lat not
    ''' smaller). For points (30, 120) then (31, 121) given as (Lat, Lng), 120 &lt;= 121 holds but
    ''' 30 &gt;= 31 fails, so the result is (31, 121). An empty list makes Item(0) throw, with no
    ''' handler here. The result is returned as Object.
    ''' </summary>
    Public Function GetLeftTopPoint(ByVal myTempPoints As List(Of PointLatLng))
        Dim pLeftTop As PointLatLng = myTempPoints.Item(0)
        Dim index As Integer = 0
        For Each p As PointLatLng In myTempPoints
            If index > 0 Then
                If (pLeftTop.Lng <= p.Lng And pLeftTop.Lat >= p.Lat) Then
                Else
                    pLeftTop = p
                End If
            End If
            index += 1
        Next
        Return pLeftTop
    End Function

    ''' <summary>
    ''' Mirror of GetLeftTopPoint: the candidate survives only while it is at or east of the point
    ''' (Lng not smaller) and at or south of it (Lat not greater). With (31, 121) then (30, 120),
    ''' 121 &gt;= 120 holds but 31 &lt;= 30 fails, so the result is (30, 120). Empty input throws
    ''' here too.
    ''' </summary>
    Public Function GetRightBottomPoint(ByVal myTempPoints As List(Of PointLatLng))
        Dim pRightBottom As PointLatLng = myTempPoints.Item(0)
        Dim index As Integer = 0
        For Each p As PointLatLng In myTempPoints
            If index > 0 Then
                If (pRightBottom.Lng >= p.Lng And pRightBottom.Lat <= p.Lat) Then
                Else
                    pRightBottom = p
                End If
            End If
            index += 1
        Next
        Return pRightBottom
    End Function
#End Region
#Region "车型"
    ''' <summary>
    ''' Returns the vehicle type's member name as Object, or Nothing when vNum is not a defined
    ''' member.
    ''' </summary>
    Public Function GetVtypeStr(ByVal vNum As EnumCarTypeCn)
        Return [Enum].GetName(GetType(EnumCarTypeCn), vNum)
    End Function

    ''' <summary>
    ''' Empty text maps to cn_customer. Other text goes through a case-insensitive Enum.Parse, so
    ''' "CN_CAR" gives cn_car. A numeric string gives that numeric value even if it is undefined,
    ''' and an unknown name throws ArgumentException to the caller. A Nothing argument fails at the
    ''' Length check.
    ''' </summary>
    Public Function GetVtypeInt(ByVal vStr As String) As EnumCarTypeCn
        If vStr.Length = 0 Then
            Return EnumCarTypeCn.cn_customer
        Else
            Return [Enum].Parse(GetType(EnumCarTypeCn), vStr, True)
        End If
    End Function

#End Region
#Region "其他"

    ''' <summary>
    ''' True only when every character passes IsNumeric, so digit strings such as "0123" pass while
    ''' signs, spaces and dots fail. An empty string has no characters to reject and returns True;
    ''' ValideIp calls this for each dot-separated piece.
    ''' </summary>
    Public Function MyIsNumberic(ByVal s As String) As Boolean
        For Each c As Char In s
            If Not IsNumeric(c) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Does nothing when either coordinate is exactly 0. When isNeedCorrect is True, coordinates go
    ''' through CorrectLngLat for the current provider before centring. The zoom is raised to 15 if
    ''' lower but never lowered. Errors are logged.
    ''' </summary>
    Public Sub MapCenter(ByVal longtitude As Double, ByVal latitude As Double, ByVal g As GMapControl, Optional ByVal isNeedCorrect As Boolean = True)
        Dim p As New PointLatLng
        Try
            If (longtitude <> 0 And latitude <> 0) Then
                If isNeedCorrect Then
                    CorrectLngLat(IsGoogleMap(g), longtitude, latitude)
                End If
                With p
                    .Lng = longtitude
                    .Lat = latitude
                End With
                With g
                    .Position = p
                    If .Zoom < 15 Then
                        .Zoom = 15
                    End If
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "MapCenter")
        End Try
    End Sub

    ''' <summary>
    ''' This overload has no exception handler and always runs the coordinates through CorrectLngLat
    ''' for the current provider. It sets Zoom to exactly the given value, so it can zoom out,
    ''' whereas the other overload only raises the zoom to 15. Points with a zero coordinate are
    ''' skipped the same way.
    ''' </summary>
    Public Sub MapCenter(ByVal longtitude As Double, ByVal latitude As Double, ByVal g As GMapControl, ByVal zoom As Single)
        Dim p As PointLatLng
        If (longtitude <> 0 And latitude <> 0) Then
            p.Lng = longtitude
            p.Lat = latitude
            CorrectLngLat(IsGoogleMap(g), p.Lng, p.Lat)
            With g
                .Position = p
                .Zoom = zoom
            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws or refreshes one vehicle's marker on ov from a position report. The colour factory is
    ''' chosen from online state, alarm flag, speed, load state and power state, and the marker is
    ''' tagged with the plate vno, so the next report for the same plate replaces it in place. A
    ''' Nothing overlay, a state combination that selects no factory, or any exception ends the call
    ''' with nothing drawn.
    ''' </summary>
    Public Sub DrawCar(ByVal sm As ClassSendMsg, ByVal vno As String, ByVal ov As GMapOverlay, ByVal alert As Boolean, ByVal g As GMapControl, ByVal trackVid As String, ByVal isVnoAlwaysDisplayed As Boolean, ByVal carType As EnumCarTypeCn, ByVal alertType As EnumGBAlarm)
        Dim posCar As New PointLatLng
        Dim cCar As Markers.GMarkerGoogle
        Try
            If (ov Is Nothing) Then
                Exit Sub
            End If
            With sm
                posCar.Lat = Convert.ToDouble(.MyRecLatitude)
                posCar.Lng = Convert.ToDouble(.MyRecLongtitude)
                ' Mod keeps the sign of the dividend: 370 becomes 10 and 720 becomes 0, while -30
                ' stays -30.
                Dim angle As Short = .MyRecAngel Mod 360
                ' Assigning to Byte checks the range, so a speed that does not fit 0 to 255
                ' throws; the handler logs it and no marker is drawn for that report.
                Dim speed As Byte = .MyRecSpeed
                ' Offline vehicles are always purple, whatever their alarm, load or power state.
                If Not .isOnline Then
                    cCar = GetPurpleCarGM(carType, posCar, angle, speed)
                Else
                    ' For an online vehicle, the alarm flag overrides all other state: the red
                    ' icon is used and animated, and the animation colour shows the alarm kind.
                    ' HEADWAY_WARNING gives blue, OVER_RED_LINE gives black, and every other alarm
                    ' gives red.
                    If alert Then
                        Dim c As Color = Color.Red
                        Select Case alertType
                            Case EnumGBAlarm.HEADWAY_WARNING
                                c = Color.Blue
                            Case EnumGBAlarm.OVER_RED_LINE
                                c = Color.Black
                            Case Else
                                c = Color.Red
                        End Select
                        cCar = GetRedCarGM(carType, posCar, angle, speed)
                        cCar.IsAnimateNow = True
                        cCar.AnimateColor = c
                    Else
                        ' With load checking on, a stopped vehicle is shown as follows. Loading
                        ' gives green. Unloading or unloaded gives brown when power is Stop and
                        ' black otherwise. Unknown or Offline gives black. A moving vehicle is
                        ' green when loading and blue otherwise. A stopped vehicle whose load
                        ' state is none of those listed matches no case, leaves cCar Nothing, and
                        ' the method returns early below.
                        If isCheckLoadOn Then '考虑到是否在现场的情况下显示车辆状态
                            If Not speed > 0 Then
                                Select Case .IsLoadOn
                                    Case EnumLoadOnState.Loading '在建灯颜色为绿色表示在装载状态
                                        cCar = GetGreenCarGM(carType, posCar, angle, speed)
                                    Case EnumLoadOnState.Unloading, EnumLoadOnState.Unloaded
                                        Select Case .IsPowerOn
                                            Case EnumIsPowerOn.Stop
                                                cCar = GetBrownCarGM(carType, posCar, angle, speed)
                                            Case Else
                                                cCar = GetBlackCarGM(carType, posCar, angle, speed)
                                        End Select

                                    Case EnumLoadOnState.Unknown, EnumLoadOnState.Offline
                                        cCar = GetBlackCarGM(carType, posCar, angle, speed)
                                End Select
                            Else
                                Select Case .IsLoadOn
                                    Case EnumLoadOnState.Loading
                                        cCar = GetGreenCarGM(carType, posCar, angle, speed)
                                    Case Else
                                        cCar = GetBlueCarGM(carType, posCar, angle, speed)
                                End Select
                            End If
                        Else
                            ' Without load checking only motion and power matter: a moving vehicle
                            ' is blue, a stopped one with power Stop is brown, and any other
                            ' stopped vehicle is black.
                            If speed > 0 Then
                                cCar = GetBlueCarGM(carType, posCar, angle, speed)
                            Else
                                Select Case .IsPowerOn
                                    Case EnumIsPowerOn.Stop
                                        cCar = GetBrownCarGM(carType, posCar, angle, speed)
                                    Case Else
                                        cCar = GetBlackCarGM(carType, posCar, angle, speed)
                                End Select
                            End If
                        End If
                    End If
                End If

                ' cCar can be Nothing here only from the stopped, load-checking branch when
                ' IsLoadOn is outside the listed cases; in that case nothing is added or replaced.
                If cCar Is Nothing Then
                    Exit Sub
                End If
                ' The plate in Tag is the key GetGMarkerIndexByTag matches on, so later calls find
                ' and overwrite this marker.
                cCar.Tag = vno
                If isVnoAlwaysDisplayed Then
                    cCar.ToolTipMode = MarkerTooltipMode.Always
                Else
                    cCar.ToolTipMode = MarkerTooltipMode.OnMouseOver
                End If
                cCar.ToolTipText = vno

                ' On the control named GMapControlTrack every vehicle is treated as tracked; on
                ' other maps only the vehicle whose plate equals trackVid is. For a tracked,
                ' non-empty plate, the map recentres when the position is outside the visible
                ' area, and the tooltip becomes the full status text with sequence number 0.
                If g.Name = "GMapControlTrack" Or trackVid = vno Then
                    If vno.Length > 0 Then
                        If Not (IsContainsPoint(g, posCar.Lat, posCar.Lng)) Then
                            MapCenter(CDec(posCar.Lng), CDec(posCar.Lat), g)
                        End If
                        cCar.ToolTipText = GetTrackInfo(sm, 0, vno)
                    End If
                End If
                ' Replacing at the same index keeps the marker's place in the collection, so the
                ' drawing order among vehicles stays the same from one report to the next. A plate
                ' not yet on the overlay is appended at the end.
                Dim index As Integer = GetGMarkerIndexByTag(vno, ov)
                If index = -1 Then
                    ov.Markers.Add(cCar)
                Else
                    ov.Markers.Item(index) = cCar
                End If

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DrawCar")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the status tooltip. Line breaks come from appending vbCrLf to the speed, time and
    ''' sequence values inside the arguments, so the text breaks after those three fields. Power and
    ''' load states appear as enum member names.
    ''' </summary>
    Public Function GetTrackInfo(ByVal sm As ClassSendMsg, ByVal trackNo As Integer, ByVal vno As String) As String
        With sm
            Return String.Format("车牌号:{0};速度:{1}时间:{2}点火状态:{3};加载状态:{4};顺序点:{5}油量:{6};里程:{7};温度:{8};高度:{9}", vno, .MyRecSpeed & vbCrLf, .MyRecDate & vbCrLf, [Enum].GetName(GetType(EnumIsPowerOn), .IsPowerOn), [Enum].GetName(GetType(EnumLoadOnState), .IsLoadOn), trackNo & vbCrLf, .Oil, .Distance, .temp, .altitude)
        End With
    End Function

    ''' <summary>
    ''' Maps each vehicle type to its green icon. Road-vehicle icons get the heading and speed,
    ''' while the motorcycle, both train types and the plane get angle 0 and speed 0. Any unlisted
    ''' type, including cn_customer, falls back to the 20gong farm-truck icon, so the result is
    ''' never Nothing. The other colour factories use the same type mapping.
    ''' </summary>
    Public Function GetGreenCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_green_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_green, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_green, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_green, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_green, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_green_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same type mapping as GetGreenCarGM with cyan icons; the fallback is the cyan 20gong icon.
    ''' </summary>
    Public Function GetCyanCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_cyan_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_cyan, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_cyan, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_cyan, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_cyan, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_cyan_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same mapping with blue icons. DrawCar uses it for moving vehicles that are not loading.
    ''' </summary>
    Public Function GetBlueCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_blue_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_blue, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_blue, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_blue, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_blue, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_blue_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same mapping with purple icons. DrawCar uses it for every offline vehicle.
    ''' </summary>
    Public Function GetPurpleCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_purple_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_purple, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_purple, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_purple, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_purple, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_purple_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same mapping with red icons, used for alarms. The motorcycle entry is the only constructor
    ''' call among all the colour factories that passes True as the last argument; every other call
    ''' passes False.
    ''' </summary>
    Public Function GetRedCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_red_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_red, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_red, pos, 0, 0, True)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_red, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_red, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_red_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same mapping with brown icons. DrawCar picks it for stopped vehicles whose power state is
    ''' Stop and that are not loading.
    ''' </summary>
    Public Function GetBrownCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType
            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_brown_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_brown, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_brown, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_brown, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_brown, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_brown_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function

    ''' <summary>
    ''' Same mapping with black icons. DrawCar uses it for stopped vehicles that are neither loading
    ''' nor powered Stop, and, with load checking on, for stopped vehicles whose load state is
    ''' Unknown or Offline.
    ''' </summary>
    Public Function GetBlackCarGM(ByVal carType As EnumCarTypeCn, ByVal pos As PointLatLng, ByVal angle As Short, ByVal speed As Short) As Markers.GMarkerGoogle
        Dim cCar As Markers.GMarkerGoogle
        Select Case carType

            Case EnumCarTypeCn.cn_20gong_farm_truck
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_black_20gong, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_bag
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.bag_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_fire_rescue
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.fire_rescue_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_land_innovation
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.land_innovation_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car_carrier
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_carrier_black, pos, angle, speed, False)

            Case EnumCarTypeCn.cn_car_transport
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_transport_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_police_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.police_car_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_car
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_black, pos, angle, speed, False)
            Case EnumCarTypeCn.cn_motorcycle
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.motor_black, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_electric_train, EnumCarTypeCn.cn_locomotive
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.train_black, pos, 0, 0, False)
            Case EnumCarTypeCn.cn_flightplane
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.flight_black, pos, 0, 0, False)
            Case Else
                cCar = New Markers.GMarkerGoogle(Markers.GMarkerGoogleType.car_black_20gong, pos, angle, speed, False)
        End Select
        Return cCar
    End Function
    ''' <summary>
    ''' Builds a replacement marker with the given icon type at the old marker's position, bearing
    ''' and speed. It keeps the old Tag and shows that Tag as a permanent tooltip. The old marker is
    ''' removed and the new one appended, so unlike in DrawCar the marker moves to the end of the
    ''' collection. If cCar is not in ov, the removal does nothing and a second marker with the same
    ''' Tag is added.
    ''' </summary>
    Public Sub DrawCarForFlash(ByVal cCar As Markers.GMarkerGoogle, ByVal ov As GMapOverlay, ByVal g As GMapControl, ByVal color As Markers.GMarkerGoogleType)
        Try
            Dim cCarTest As New Markers.GMarkerGoogle(color, cCar.Position, cCar.Bearing, cCar.Speed, False)
            cCarTest.Tag = cCar.Tag
            cCarTest.ToolTipMode = MarkerTooltipMode.Always
            cCarTest.ToolTipText = cCar.Tag
            ov.Markers.Remove(cCar) '先清除原有的车辆标示
            ov.Markers.Add(cCarTest) '将新图标添加到地图上
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DrawCarForFlash")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first non-null marker whose Tag equals tid, or -1. Tag is an
    ''' Object, so = is a late-bound comparison in which a missing Tag equals an empty string; a
    ''' marker without a Tag therefore matches tid "". Any exception is swallowed and also gives -1.
    ''' </summary>
    Public Function GetGMarkerIndexByTag(ByVal tid As String, ByVal ov As GMapOverlay) As Integer
        Try
            With ov
                For i As Integer = 0 To .Markers.Count - 1
                    If .Markers.Item(i) IsNot Nothing Then
                        If .Markers(i).Tag = tid Then
                            Return i
                        End If
                    End If
                Next
            End With
        Catch ex As Exception

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same search as GetGMarkerIndexByTag, but it returns the marker itself. It returns Nothing
    ''' when no Tag matches or an exception occurs.
    ''' </summary>
    Public Function GetGMarkerIndex(ByVal vno As String, ByVal ov As GMapOverlay) As Markers.GMarkerGoogle
        Try
            With ov
                For i As Integer = 0 To .Markers.Count - 1
                    If .Markers.Item(i) IsNot Nothing Then
                        If .Markers(i).Tag = vno Then

                            Return .Markers(i)
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' ViewArea is the rectangle of coordinates currently visible, so the answer changes with every
    ''' pan or zoom. The Single arguments keep only about seven significant digits, so fine
    ''' differences in position are lost before the test.
    ''' </summary>
    Public Function IsContainsPoint(ByVal g As GMapControl, ByVal lat As Single, ByVal lng As Single) As Boolean
        Dim f As Boolean = g.ViewArea.Contains(lat, lng)
        Return f
    End Function

    ''' <summary>
    ''' Splits the whole seconds between the two times into hours, minutes and seconds. For 3725 s:
    ''' 3725 \ 3600 = 1 hour, 3725 \ 60 - 60 = 2 minutes, and 3725 - 3600 - 120 = 5 seconds. Integer
    ''' division truncates toward zero, so an end before the start gives negative parts. The period
    ''' shows clock times only, without dates. Format argument 5 is the line break between the two
    ''' parts.
    ''' </summary>
    Public Function GetStopTimeStr(ByVal stopStartDate As DateTime, ByVal stopEndDate As DateTime)
        Dim secondStopped As Integer = DateDiff(DateInterval.Second, stopStartDate, stopEndDate)
        Dim secondStoppedStr As String
        Dim jzStopTime As Integer = secondStopped \ 3600
        Dim fzStopTime As Integer = (secondStopped \ 60) - jzStopTime * 60
        Dim mzStopTime As Integer = secondStopped - jzStopTime * 3600 - fzStopTime * 60
        secondStoppedStr = String.Format("停车时长：{0}小时{1}分钟{2}秒{5}停车时段：{3}--{4}", jzStopTime, fzStopTime, mzStopTime, stopStartDate.ToString("HH时mm分ss秒"), stopEndDate.ToString("HH时mm分ss秒"), vbCrLf)
        Return secondStoppedStr
    End Function

    ''' <summary>
    ''' Chooses a dock state from the existing panes. A pane in DockTop, DockBottom, DockLeft or
    ''' DockRight moves the choice to the next entry in that sequence (DockRight leads to Document);
    ''' a Document pane keeps Document; any other state leaves the choice alone. Only the last
    ''' recognised pane counts, so panes in DockTop then DockLeft give DockRight. With no panes the
    ''' result is DockTop.
    ''' </summary>
    Public Function GetDockState(ByVal myPanes As WeifenLuo.WinFormsUI.Docking.DockPaneCollection) As WeifenLuo.WinFormsUI.Docking.DockState
        Dim tmpDockState As WeifenLuo.WinFormsUI.Docking.DockState = WeifenLuo.WinFormsUI.Docking.DockState.DockTop
        For Each p As WeifenLuo.WinFormsUI.Docking.DockPane In myPanes
            Select Case p.DockState
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockTop
                    tmpDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockBottom
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockBottom
                    tmpDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockLeft
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockLeft
                    tmpDockState = WeifenLuo.WinFormsUI.Docking.DockState.DockRight
                Case WeifenLuo.WinFormsUI.Docking.DockState.DockRight
                    tmpDockState = WeifenLuo.WinFormsUI.Docking.DockState.Document
                Case WeifenLuo.WinFormsUI.Docking.DockState.Document
                    tmpDockState = WeifenLuo.WinFormsUI.Docking.DockState.Document
            End Select
        Next
        Return tmpDockState
    End Function
    ''' <summary>
    ''' Collects the groups of the given vehicles plus all their ancestors. The vehicles' distinct,
    ''' non-empty group names are looked up in GroupManager.GroupList. For each name, the first
    ''' group with that name and its parent chain from GetGroupBelongTo are added, unless a group
    ''' with the same groupID is already present. Names with no matching group are skipped. Any
    ''' exception is logged and the result is Nothing.
    ''' </summary>
    Public Function GetGroupInfoFromVehicleInfo(ByVal vl As List(Of ClassVehicleInfo)) As List(Of ClassGroup)
        Try
            Dim tmpGrouplist As New List(Of ClassGroup)
            Dim tmpGroupNamelist As List(Of String) = GetGroupNameListFromVehiclelist(vl, True)
            Dim gl As List(Of WindowsControlLibrary.ClassGroup) = GroupManager.GroupList
            For Each gname As String In tmpGroupNamelist
                If gname.Length <= 0 Then
                    Continue For
                End If
                Dim tmpGrouplistByGname As List(Of ClassGroup) = GetGroupListByGoupnameFromGrouplist(gl, gname)
                If tmpGrouplistByGname.Count <= 0 Then Continue For
                Dim tempGrouplist As New List(Of ClassGroup)
                ' The named group is placed ahead of its ancestors, so in the result each newly
                ' seen group comes before its parents.
                tempGrouplist.Add(tmpGrouplistByGname(0))
                GetGroupBelongTo(tmpGrouplistByGname(0), tempGrouplist, gl)
                For Each g As ClassGroup In tempGrouplist
                    If IsContaisGroupInGroupList(g, tmpGrouplist) Then
                    Else
                        tmpGrouplist.Add(g)
                    End If
                Next
            Next
            Return tmpGrouplist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromVehicleInfo")
        End Try
        Return Nothing
    End Function

    Public Function IsContaisGroupInGroupList(ByVal g As ClassGroup, ByVal gl As List(Of ClassGroup)) As Boolean
        For Each g1 As ClassGroup In gl
            If g1.groupID = g.groupID Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Appends every group whose groupID equals cg.belongto, then recurses from each one until
    ''' reaching a group whose belongto is -1, the root marker. Nothing records groups already
    ''' visited, so the belongto links in GroupList must end at -1 or at an ID with no group.
    ''' </summary>
    Public Sub GetGroupBelongTo(ByVal cg As ClassGroup, ByRef cgList As List(Of ClassGroup), ByVal gl As List(Of ClassGroup))
        Try
            Dim tmpG As List(Of ClassGroup) = GetGroupListByGoupIDFromVehiclelist(gl, cg.belongto)
            If tmpG.Count > 0 Then
                For Each g As ClassGroup In tmpG
                    cgList.Add(g)
                    If g.belongto <> -1 Then
                        GetGroupBelongTo(g, cgList, gl)
                    End If
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupBelongTo")
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth first. Nodes tagged group are always descended into, whatever their
    ''' check state. Nodes tagged vehicle count only when checked and are looked up by node Name as
    ''' terminal ID. Nodes with other tags are skipped together with their children. Results are
    ''' appended to vlTmp, so the caller must empty it first, and a terminal shown twice in the tree
    ''' is added twice.
    ''' </summary>
    Public Sub FindAllCheckedVehicle(ByVal tc As TreeNodeCollection, ByRef vlTmp As List(Of ClassVehicleInfo), ByVal vl As List(Of ClassVehicleInfo))
        Try
            For Each t As TreeNode In tc
                Select Case t.Tag
                    Case "group"
                        FindAllCheckedVehicle(t.Nodes, vlTmp, vl)
                    Case "vehicle"
                        If t.Checked Then
                            Dim vid As String = t.Name
                            Dim tmpV As ClassVehicleInfo = GetVehicleInfoInVL(vid, vl)
                            If tmpV IsNot Nothing Then
                                vlTmp.Add(tmpV)
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindAllCheckedVehicle")
        End Try
    End Sub

    ''' <summary>
    ''' Same walk as FindAllCheckedVehicle, but it ignores check boxes, so every vehicle node whose
    ''' Name matches a terminal ID in vl is collected.
    ''' </summary>
    Public Sub FindAllVehicle(ByVal tc As TreeNodeCollection, ByRef vlTmp As List(Of ClassVehicleInfo), ByVal vl As List(Of ClassVehicleInfo))
        Try
            For Each t As TreeNode In tc
                Select Case t.Tag
                    Case "group"
                        FindAllVehicle(t.Nodes, vlTmp, vl)
                    Case "vehicle"
                        Dim vid As String = t.Name
                        Dim tmpV As ClassVehicleInfo = GetVehicleInfoInVL(vid, vl)
                        If tmpV IsNot Nothing Then
                            vlTmp.Add(tmpV)
                        End If
                End Select
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindAllVehicle")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first vehicle whose TerminalID equals tid, or Nothing; when IDs repeat, the
    ''' order of vl decides which one is returned.
    ''' </summary>
    Public Function GetVehicleInfoInVL(ByVal tid As String, ByVal vl As List(Of ClassVehicleInfo)) As ClassVehicleInfo
        Try
            For Each v As ClassVehicleInfo In vl
                If v.TerminalID = tid Then
                    Return v
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoInVL")
        End Try
        Return Nothing
    End Function
    '冒泡排序，排序周期扩展信息
    Public Sub BubbleSortExtendInfoReport(ByRef drl As List(Of ClassExtendInfoReport))
        ' Sorts in place by PreExtendInfo.SystemTime, oldest first, and stops early after a pass
        ' with no swaps. Because it swaps only when a time is strictly greater, equal times keep
        ' their original order. For times 3, 1, 2, the first pass gives 1, 3, 2 and then 1, 2, 3;
        ' the second pass swaps nothing and ends the loop. Errors go only to the console, not the
        ' log.
        Try
            Dim i As Integer
            Dim tmp As New ClassExtendInfoReport
            Dim istate As Boolean
            For j As Integer = 0 To drl.Count - 2
                istate = False
                For i = 0 To drl.Count - 2
                    If drl(i).PreExtendInfo.SystemTime > drl(i + 1).PreExtendInfo.SystemTime Then
                        tmp = drl(i)
                        drl(i) = drl(i + 1)
                        drl(i + 1) = tmp
                        istate = True
                    End If
                Next
                If istate = False Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts digits and any number of dots, so "12.5", ".", "1.2.3" and the empty string all
    ''' return True, while a sign or an exponent returns False.
    ''' </summary>
    Public Function MyIsDouble(ByVal s As String) As Boolean
        For Each c As Char In s
            If Not IsNumeric(c) Then
                If c <> "." Then
                    Return False
                End If

            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Takes a FormClosing event's arguments and questions only closes started by the user. When
    ''' FrmMain.sendCmdSyn still holds queued items, answering No sets Cancel and the form stays
    ''' open. Closes for other reasons, such as system shutdown, are never blocked.
    ''' </summary>
    Public Sub HasBatchingInfo(ByVal e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            If FrmMain.sendCmdSyn.Count > 0 Then
                If MsgBox("内存中还有未发送的信息，确认是否退出！", MsgBoxStyle.YesNo, My.Resources.strAppTitle) = MsgBoxResult.No Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 for checked and 0 otherwise. An indeterminate three-state box counts as checked,
    ''' because Checked is True in that state.
    ''' </summary>
    Public Function IsCheckBoxChecked(ByVal ckb As CheckBox) As Byte
        Dim b As Byte = 0
        If ckb.Checked Then
            b = 1
        Else
            b = 0
        End If
        Return b
    End Function
    ''' <summary>
    ''' Applies the view exactly as given, with no zero check and no coordinate correction, unlike
    ''' MapCenter; InitGmap restores the saved view through it this way.
    ''' </summary>
    Public Sub SetCurrentView(ByVal lat As Single, ByVal lng As Single, ByVal zoom As Integer, ByVal gmap As GMapControl)
        With gmap
            Dim p As PointLatLng
            p.Lat = lat
            p.Lng = lng
            .Position = p
            .Zoom = zoom
        End With
    End Sub
    ''' <summary>
    ''' Prepares a map control: tiles come from server and cache with every cache enabled, markers,
    ''' polygons and routes are shown, the map pans by dragging, and the wheel zooms around the
    ''' mouse position. The provider whose DbId equals the saved setting becomes current, and
    ''' CorrectMap updates isGoogleSateMap for it. If no provider matches, both the provider and
    ''' isGoogleSateMap keep their earlier values. Finally the saved centre and zoom are restored
    ''' and the cursor is tagged for pan mode.
    ''' </summary>
    Public Sub InitGmap(ByVal map As GMapControl, ByRef isGoogleSateMap As EnumIsGoogleMap)
        Try
            With map
                .ForceDoubleBuffer = True
                .Manager.Mode = GMap.NET.AccessMode.ServerAndCache
                .Manager.UseGeocoderCache = True
                .Manager.UseMemoryCache = True
                .Manager.UsePlacemarkCache = True
                .Manager.UseRouteCache = True
                .MarkersEnabled = True
                .PolygonsEnabled = True
                .RoutesEnabled = True
                .CanDragMap = True
                .IgnoreMarkerOnMouseWheel = False
                .MouseWheelZoomType = MouseWheelZoomType.MousePositionAndCenter
                .ShowCenter = False
                .EmptyTileText = "WWW.MAPSERVICE.EXAMPLE"
                Try
                    ' The loop keeps scanning after a match. A failure here is logged on its own,
                    ' so the saved view is still restored afterwards.
                    For Each p As GMapProvider In GMap.NET.MapProviders.GMapProviders.List
                        If p.DbId = My.Settings.appCureentMap Then
                            .MapProvider = p
                            CorrectMap(map, p, isGoogleSateMap)
                        End If
                    Next
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitGmap111 " & ex.StackTrace)
                End Try
                ' MaxZoom is raised to 21 before SetCurrentView applies the saved zoom, so a saved
                ' level up to 21 is already within the limit when it is set.
                .MaxZoom = 21
            End With
            With My.Settings
                SetCurrentView(.appCurrentLa, .appCurrentLon, .appCurrentZoom, map)
            End With
            ' The pan tag sets the starting mode for tag-based checks such as DoMapMouseClick,
            ' which does nothing for clicks in modes it does not list.
            map.Cursor.Tag = GetCursorTagStr(EnumCursorType.Enum_Cursor_Pan)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitGmap222" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Classifies the current provider by the runtime type name of MapProvider. The Google
    ''' satellite, hybrid and China-satellite providers, the Bing hybrid and satellite providers,
    ''' and the Yahoo hybrid and satellite providers all give IsGoogleMap. The Baidu provider gives
    ''' IsBaiDuMap. Everything else, including the explicitly listed MapABC, ArcGIS physical and QQ
    ''' satellite providers, gives IsNotGoogleMap. Matching uses the short type name, so a subclass
    ''' with its own name falls through to IsNotGoogleMap. MapProvider must not be Nothing.
    ''' </summary>
    Public Function IsGoogleMap(ByVal gmap As GMapControl) As EnumIsGoogleMap
        Dim isGoogleSateMap As EnumIsGoogleMap = EnumIsGoogleMap.IsNotGoogleMap
        With gmap
            Dim str As String = .MapProvider.GetType().Name
            If str = GetType(GMap.NET.MapProviders.GoogleSatelliteMapProvider).Name _
            Or str = GetType(GMap.NET.MapProviders.GoogleHybridMapProvider).Name _
            Or str = GetType(GMap.NET.MapProviders.GoogleChinaSatelliteMapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsGoogleMap
            ElseIf str = GetType(GMap.NET.MapProviders.BingHybridMapProvider).Name _
            Or str = GetType(GMap.NET.MapProviders.BingSatelliteMapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsGoogleMap
            ElseIf str = GetType(GMap.NET.MapProviders.YahooHybridMapProvider).Name _
            Or str = GetType(GMap.NET.MapProviders.YahooSatelliteMapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsGoogleMap
            ElseIf str = GetType(GMap.NET.MapProviders.MapABCProvider).Name Or str = GetType(GMap.NET.MapProviders.ArcGIS_World_Physical_MapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsNotGoogleMap
            ElseIf str = GetType(GMap.NET.MapProviders.QQSateMapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsNotGoogleMap
            ElseIf str = GetType(GMap.NET.MapProviders.BaiduMapProvider).Name Then
                isGoogleSateMap = EnumIsGoogleMap.IsBaiDuMap
            Else

                isGoogleSateMap = EnumIsGoogleMap.IsNotGoogleMap
            End If
        End With
        Return isGoogleSateMap
    End Function

    ''' <summary>
    ''' Returns the index of the first non-null entry whose LnName equals lnName, or -1 when none
    ''' matches or an exception is logged.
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
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLnIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the first row whose two named cells equal the two strings, or -1. Cell values are
    ''' Objects compared late-bound, so an empty cell matches an empty search string, and And
    ''' evaluates both comparisons. An unknown column name throws; the exception is logged and the
    ''' result is -1.
    ''' </summary>
    Public Function GetDataGridViewRowIndex(ByVal dgv As DataGridView, ByVal clmName1 As String, ByVal findStr1 As String, ByVal clmName2 As String, ByVal findStr2 As String) As Integer
        Try
            For Each r As DataGridViewRow In dgv.Rows
                If r.Cells(clmName1).Value = findStr1 And r.Cells(clmName2).Value = findStr2 Then
                    Return r.Index
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDataGridViewRowIndex2")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Single-column form of the search above, with the same late-bound comparison and a -1 result
    ''' on no match or on error.
    ''' </summary>
    Public Function GetDataGridViewRowIndex(ByVal dgv As DataGridView, ByVal clmName1 As String, ByVal findStr1 As String) As Integer
        Try
            For Each r As DataGridViewRow In dgv.Rows
                If r.Cells(clmName1).Value = findStr1 Then
                    Return r.Index
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDataGridViewRowIndex2")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Collects the matching markers first and removes them in a second pass, because removing from
    ''' Markers while enumerating it would invalidate the enumerator. Every marker whose Tag equals
    ''' ptName is removed, not just the first.
    ''' </summary>
    Public Sub DeletePtFromTmpLyr(ByRef myTempPtLyr As GMapOverlay, ByVal ptName As String)
        Dim m As GMapMarker
        Try
            Dim mr As New List(Of GMapMarker)
            For Each m In myTempPtLyr.Markers
                If m.Tag = ptName Then
                    mr.Add(m)
                End If
            Next
            For Each m In mr
                myTempPtLyr.Markers.Remove(m)
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeletePtFromTmpLyr")
        End Try
    End Sub

    Public Function ValideIp(ByVal IpStr As String) As Boolean
        Dim IpArr() As String
        IpArr = IpStr.Split(".")
        For Each s As String In IpArr
            If Not MyIsNumberic(s) Then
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
    ''' Only 1 maps to True; values such as 2 or 255 map to False.
    ''' </summary>
    Public Function ConvertByteToBoolean(ByVal b As Byte) As Boolean
        If b = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the plates of vehicles whose SimNo contains simNo as an ordinal, case-sensitive
    ''' substring, each plate once. A vehicle with a Nothing SimNo throws, and the catch makes the
    ''' whole result Nothing rather than a partial list.
    ''' </summary>
    Public Function GetVNoListBySimNoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If v.SimNo.Contains(simNo) Then
                    If Not newVList.Contains(v.VehicleNO) Then
                        newVList.Add(v.VehicleNO)
                    End If
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns all plates in the order of vl. With isDistinct, each plate appears once, at its
    ''' first position. Contains scans the list, so the distinct path grows quadratically with the
    ''' number of vehicles. Any exception returns Nothing.
    ''' </summary>
    Public Function GetVNoListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.VehicleNO) Then
                        newVList.Add(v.VehicleNO)
                    End If
                Else
                    newVList.Add(v.VehicleNO)
                End If

            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same as GetVNoListFromVehiclelist, for terminal IDs.
    ''' </summary>
    Public Function GetTidListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.TerminalID) Then
                        newVList.Add(v.TerminalID)
                    End If
                Else
                    newVList.Add(v.TerminalID)
                End If


            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same for car colours; a Nothing colour is kept as an entry like any other value.
    ''' </summary>
    Public Function GetCarColorListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.CarColor) Then
                        newVList.Add(v.CarColor)
                    End If
                Else
                    newVList.Add(v.CarColor)
                End If

            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same for car models; a Nothing model is kept as an entry.
    ''' </summary>
    Public Function GetCarModelListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.CarModel) Then
                        newVList.Add(v.CarModel)
                    End If
                Else
                    newVList.Add(v.CarModel)
                End If

            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same for SIM numbers.
    ''' </summary>
    Public Function GetSimListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.SimNo) Then
                        newVList.Add(v.SimNo)
                    End If
                Else
                    newVList.Add(v.SimNo)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same for group names; GetGroupInfoFromVehicleInfo calls it with isDistinct True and skips
    ''' empty names itself.
    ''' </summary>
    Public Function GetGroupNameListFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal isDistinct As Boolean) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If isDistinct Then
                    If Not newVList.Contains(v.groupName) Then
                        newVList.Add(v.groupName)
                    End If
                Else
                    newVList.Add(v.groupName)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring match on CarModel using the simNo argument. Vehicles with no model are skipped
    ''' rather than failing, and plates are not de-duplicated, so two vehicles sharing a plate both
    ''' appear.
    ''' </summary>
    Public Function GetVNoListByCarModelFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If v.CarModel IsNot Nothing Then
                    If v.CarModel.Contains(simNo) Then

                        newVList.Add(v.VehicleNO)
                    End If
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same as the car-model search, but on CarColor.
    ''' </summary>
    Public Function GetVNoListByCarColorFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If v.CarColor IsNot Nothing Then
                    If v.CarColor.Contains(simNo) Then
                        newVList.Add(v.VehicleNO)
                    End If
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring match on the plate itself; a vehicle with a Nothing plate throws, and the result
    ''' becomes Nothing.
    ''' </summary>
    Public Function GetVNoListByVnoFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If v.VehicleNO.Contains(simNo) Then
                    newVList.Add(v.VehicleNO)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Substring match on TerminalID, returning plates; a Nothing terminal ID makes the whole
    ''' result Nothing.
    ''' </summary>
    Public Function GetVNoListByTidFromVehiclelist(ByVal vl As List(Of ClassVehicleInfo), ByVal simNo As String) As List(Of String)
        Try
            Dim newVList As New List(Of String)
            For Each v As ClassVehicleInfo In vl
                If v.TerminalID.Contains(simNo) Then
                    newVList.Add(v.VehicleNO)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact GroupName equality, returning every match in list order; GetGroupInfoFromVehicleInfo
    ''' uses only the first one.
    ''' </summary>
    Public Function GetGroupListByGoupnameFromGrouplist(ByVal gl As List(Of ClassGroup), ByVal gname As String) As List(Of ClassGroup)
        Try
            Dim newVList As New List(Of ClassGroup)
            For Each g As ClassGroup In gl
                If g.GroupName = gname Then
                    newVList.Add(g)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every group whose groupID equals belongto; GetGroupBelongTo treats more than one
    ''' match as several parents.
    ''' </summary>
    Public Function GetGroupListByGoupIDFromVehiclelist(ByVal vl As List(Of ClassGroup), ByVal belongto As Integer) As List(Of ClassGroup)
        Try
            Dim newVList As New List(Of ClassGroup)
            For Each g As ClassGroup In vl
                If g.groupID = belongto Then
                    newVList.Add(g)
                End If
            Next
            Return newVList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupListByGoupIDFromVehiclelist")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every row whose named cell equals vno, compared late-bound, so an empty cell matches
    ''' an empty vno.
    ''' </summary>
    Public Function GetDataGridViewRowListByVno(ByVal vno As String, ByVal dgv As DataGridView, ByVal colName As String) As List(Of DataGridViewRow)
        Try
            Dim newVList As New List(Of DataGridViewRow)
            For Each r As DataGridViewRow In dgv.Rows
                If r.Cells(colName).Value = vno Then
                    newVList.Add(r)
                End If
            Next
            Return newVList
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the columns in a fixed order; ColumnTemp exists only while appShowTempReport is on.
    ''' AddRowsToDataTable and SetDgvForOil test the same setting, so it must not change between
    ''' building the table and filling or styling it, or they will address a column that is not
    ''' there.
    ''' </summary>
    Public Sub InitDataTable(dt As DataTable)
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
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' ColumnName is the key the row-filling code uses; Caption holds the display text.
    ''' </summary>
    Public Function CreateTmpDtClm(ByVal columnName As String, ByVal caption As String, ByVal t As Type) As DataColumn
        Dim dc As DataColumn
        Try
            dc = New DataColumn
            With dc
                .Caption = caption
                .ColumnName = columnName
                .DataType = t
            End With
            Return dc
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateTmpDtClm")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A plain column whose CellTemplate is a button cell, so every row shows a clickable button in
    ''' this column.
    ''' </summary>
    Public Function CreateDataGridColumnCmd(ByVal colWidth As Integer, ByVal colName As String, ByVal colHeader As String) As DataGridViewColumn
        Dim dc As DataGridViewColumn
        Try
            dc = New DataGridViewColumn()
            With dc
                .Width = colWidth
                .Name = colName
                .HeaderText = colHeader
                Dim dcb As New DataGridViewButtonCell
                .CellTemplate = dcb
            End With
            Return dc
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateDataGridColumn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as CreateDataGridColumnCmd, but with text box cells.
    ''' </summary>
    Public Function CreateDataGridColumn(ByVal colWidth As Integer, ByVal colName As String, ByVal colHeader As String) As DataGridViewColumn
        Dim dc As DataGridViewColumn
        Try
            dc = New DataGridViewColumn()
            With dc
                .Width = colWidth
                .Name = colName
                .HeaderText = colHeader
                Dim dcb As New DataGridViewTextBoxCell
                .CellTemplate = dcb
            End With
            Return dc
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateDataGridColumn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills dt from the reports and collects mapped points for drawing. minMile starts at the
    ''' first report's distance in kilometres and maxMile at 0; both then follow the smallest and
    ''' largest values seen. An empty list makes extend(0) throw before the table is cleared, so the
    ''' old rows remain and only a log entry records the failure. bg must have WorkerReportsProgress
    ''' set, or ReportProgress throws and filling stops after the first row.
    ''' </summary>
    Public Sub AddRowsToDataTable(ByVal extend As List(Of WindowsControlLibrary.ClassSendMsg), ByRef minMile As Single, ByRef maxMile As Single, ByVal isGoogleSatMap As EnumIsGoogleMap, ByVal plist As List(Of PointLatLng), ByVal dt As DataTable, ByVal bg As System.ComponentModel.BackgroundWorker)
        Try
            Dim p As PointLatLng
            minMile = extend(0).Distance / 1000
            maxMile = 0
            dt.Rows.Clear()
            For i As Integer = 0 To extend.Count - 1
                Dim cExInfo As ClassSendMsg = extend(i)
                Dim newrow As DataRow = dt.NewRow
                newrow.Item("vehicleNo") = cExInfo.Vno
                ' Oil is stored as a two-decimal string in a Double column, so the DataTable
                ' converts it back and the stored value is effectively rounded to two decimals.
                newrow.Item("ColumnOil") = cExInfo.Oil.ToString("f2")
                newrow.Item("ColumnAltitude") = cExInfo.altitude
                Dim mile As Single = cExInfo.Distance / 1000
                ' Math.Round rounds the kilometres to the nearest whole number, with halves going
                ' to the even neighbour, and \ 1 keeps the value whole, so 12.5 km shows as 12.00
                ' and 13.5 km as 14.00.
                newrow.Item("ColumnDistance") = (Round(mile) \ 1).ToString("f2")
                If mile < minMile Then
                    minMile = mile
                End If
                If mile > maxMile Then
                    maxMile = mile
                End If
                If My.Settings.appShowTempReport Then
                    newrow.Item("ColumnTemp") = cExInfo.temp.ToString("f2")
                End If
                newrow.Item("currentTime") = cExInfo.SystemTime
                newrow.Item("speed") = cExInfo.MyRecSpeed
                newrow.Item("angle") = cExInfo.MyRecAngel
                Dim lng As Single = cExInfo.MyRecLongtitude
                Dim lat As Single = cExInfo.MyRecLatitude
                ' lng and lat are local copies passed to CorrectLngLat. The zero test and plist
                ' use these copies, while the lng and lat cells show the recorded values to five
                ' decimals. A zero in either copy leaves the point out of plist and leaves those
                ' cells empty.
                CorrectLngLat(isGoogleSatMap, lng, lat)
                If (lng <> 0 And lat <> 0) Then
                    p = New PointLatLng(lat, lng)
                    newrow.Item("lng") = cExInfo.MyRecLongtitude.ToString("f5")
                    newrow.Item("lat") = cExInfo.MyRecLatitude.ToString("f5")
                    plist.Add(p)
                End If

                newrow.Item("colIsValide") = cExInfo.IsPowerOn
                newrow.Item("IsValide") = True
                newrow.Item("ColumnVoltage") = cExInfo.voltage
                ' DataTable column lookup by name falls back to a case-insensitive match, so
                ' columnWeight and columnPresure find Columnweight and Columnpresure.
                newrow.Item("columnWeight") = cExInfo.weight
                newrow.Item("columnPresure") = cExInfo.presure
                dt.Rows.Add(newrow)
                ' i / extend.Count is floating division, and the product is rounded to an Integer.
                ' Row 50 of 200 reports 25, and the last of four rows reports 75, since i stops at
                ' Count - 1.
                bg.ReportProgress(i / extend.Count * 100)
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddRowsToDataTable")
        End Try
    End Sub
    ''' <summary>
    ''' A lighter overload with no mileage range, no point list and no progress reporting;
    ''' coordinates are shown to four decimals. It writes the same columns as the other overload, so
    ''' dt must come from InitDataTable with the same temperature setting.
    ''' </summary>
    Public Sub AddRowsToDataTable(ByVal extend As List(Of WindowsControlLibrary.ClassSendMsg), dt As DataTable, ByVal isGoogleSatMap As EnumIsGoogleMap)
        Try
            Dim p As PointLatLng
            dt.Rows.Clear()
            For i As Integer = 0 To extend.Count - 1
                Dim cExInfo As ClassSendMsg = extend(i)
                Dim newrow As DataRow = dt.NewRow
                newrow.Item("vehicleNo") = cExInfo.Vno
                newrow.Item("ColumnOil") = cExInfo.Oil.ToString("f2")
                newrow.Item("ColumnAltitude") = cExInfo.altitude
                Dim mile As Single = cExInfo.Distance / 1000
                newrow.Item("ColumnDistance") = (Round(mile) \ 1).ToString("f2")
                If My.Settings.appShowTempReport Then
                    newrow.Item("ColumnTemp") = cExInfo.temp.ToString("f2")
                End If
                newrow.Item("currentTime") = cExInfo.SystemTime
                newrow.Item("speed") = cExInfo.MyRecSpeed
                newrow.Item("angle") = cExInfo.MyRecAngel
                Dim lng As Single = cExInfo.MyRecLongtitude
                Dim lat As Single = cExInfo.MyRecLatitude
                CorrectLngLat(isGoogleSatMap, lng, lat)
                If (lng <> 0 And lat <> 0) Then
                    p = New PointLatLng(lat, lng)
                    newrow.Item("lng") = cExInfo.MyRecLongtitude.ToString("f4")
                    newrow.Item("lat") = cExInfo.MyRecLatitude.ToString("f4")
                End If
                newrow.Item("colIsValide") = cExInfo.IsPowerOn
                newrow.Item("IsValide") = True
                newrow.Item("ColumnVoltage") = cExInfo.voltage
                newrow.Item("Columnpresure") = cExInfo.presure
                newrow.Item("Columnweight") = cExInfo.weight
                dt.Rows.Add(newrow)
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddRowsToDataTable")
        End Try
    End Sub

    ''' <summary>
    ''' Sets widths and headers by column name on a grid bound to InitDataTable's table. A missing
    ''' column throws at its line, so the settings after it are skipped and the error is logged. The
    ''' weight and pressure columns get headers but keep their default widths.
    ''' </summary>
    Public Sub SetDgvForOil(ByVal dgv As DataGridView)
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
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetDgvForOil")
        End Try
    End Sub

    ''' <summary>
    ''' When enabled, the sign of val picks one of three configured labels: val 5 with header H
    ''' gives "H:" followed by the true label, and val 0 gives the zero label. When disabled, oriStr
    ''' is returned unchanged and the header is ignored.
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
    ''' Applies the same rules as GetAltitudeDisplay, using the voltage settings.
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
    ''' Loads the alert settings stored under the zone name, shape type and optional terminal ID
    ''' into the form. With no stored settings the form gets defaults. Circles get distance 20,
    ''' speed 80, an all-day window and zero time limits. Polygons and rectangles get the window,
    ''' speed 80, cleared zone check boxes and zero limits. Other types only clear the phone alert.
    ''' Numbers assigned to Text are converted implicitly to strings.
    ''' </summary>
    Public Sub ShowMVPPropertyByName(ByVal ptName As String, ByVal showType As EnumMapxObjectType, ByRef f As FormPLZManager, ByVal plzManager As ClassPLZManager, Optional ByVal tid As String = "")
        Try
            With f
                Dim mapr As ClassZoneAlertSet = plzManager.GetMAPByNameType(ptName, showType, tid)
                If (mapr Is Nothing) Then
                    Select Case showType
                        Case EnumMapxObjectType.circle
                            .TextBoxAlertDistance.Text = 20
                            .RichTextBoxAlertTime.Text = "00:00:01-23:59:59"
                            .TextBoxOverspeed.Text = 80
                            .TextBoxStayTimeOut.Text = 0
                            .TextBoxRunTime.Text = 0
                        Case EnumMapxObjectType.polygon, EnumMapxObjectType.rect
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
                    Exit Sub
                End If
                .StatusStripMain.Text = ptName & "找到MVP"
                .TextBoxAlertDistance.Text = mapr.Distance
                ' Stored time windows use // as the separator; replacing it with line breaks shows
                ' one window per line in the text box.
                .RichTextBoxAlertTime.Text = mapr.AlertTimeStr.ToString.Replace("//", vbCrLf)
                .TextBoxOverspeed.Text = mapr.OverSpeed
                .CheckBoxZoneIn.Checked = mapr.ZoneIn
                .CheckBoxZoneOut.Checked = mapr.ZoneOut
                .TextBoxStayTimeOut.Text = mapr.ZoneTimeOutAlert
                .CheckBoxZoneSort.Checked = mapr.IsZoneSort
                .CheckBoxShiGuQu.Checked = mapr.IsShiGUQU
                .CheckBoxIsBusStation.Checked = mapr.IsBusStation
                .TextBoxRunTime.Text = mapr.ZoneStayTime
                .CheckBoxAlertToPhone.Checked = mapr.AlertToPhone
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ShowMVPPropertyByName")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the vehicle's entry in plzManager by terminal ID and stops when there is none or the
    ''' entry has no Tid. If one of its alert sets has the requested type, ShowMVPPropertyByName
    ''' fills the form, running its own lookup by name, type and tid; otherwise the form is left as
    ''' it was.
    ''' </summary>
    Public Sub ShowVMVPPropertyByName(ByVal ptName As String, tid As String, ByVal showType As EnumMapxObjectType, ByRef f As FormPLZManager, ByVal plzManager As ClassPLZManager)
        Try
            Dim i As Integer = plzManager.IsContainsTidInVmap(tid)
            If i = -1 Then
                Exit Sub
            End If
            Dim cmc As ClassVehicleMoveAlertProperty = plzManager.GetVMALIST()(i)
            If cmc.Tid Is Nothing Then
                Exit Sub
            End If
            For Each c As ClassZoneAlertSet In cmc.MAP
                If c.Type = showType Then
                    ShowMVPPropertyByName(ptName, c.Type, f, plzManager, tid)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ShowVMVPPropertyByName")
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the alert panel by hand, row by row. The first row places label and text box pairs
    ''' left to right with 2 px gaps and 30 px text boxes. The second row shows the zone check boxes
    ''' only for rectangles and polygons, and otherwise only the phone-alert box. The alert-time
    ''' group takes the remaining height less 60 px, and its text box fills that group above the
    ''' date pickers.
    ''' </summary>
    Public Sub MyResize(ByVal f As FormPLZManager, ByVal showType As EnumMapxObjectType)
        Try
            Dim txtWidth As Integer = 30
            With f
                '设置GroupBoxAlert的高度，2014年11月9日
                .GroupBoxAlert.Height = .SplitContainer2.Panel2.Height
                Dim x As Integer = 2
                Dim y As Integer = 10
                .LabelAlertDistance.Top = y + 2
                .LabelAlertDistance.Left = x
                .TextBoxAlertDistance.Top = y - 1
                x = .LabelAlertDistance.Width + 2
                .TextBoxAlertDistance.Left = x
                .TextBoxAlertDistance.Width = txtWidth
                x += .TextBoxAlertDistance.Width + 2

                .LabelOverSpeed.Top = y + 2
                .LabelOverSpeed.Left = x
                .TextBoxOverspeed.Top = y - 1
                x += .LabelOverSpeed.Width + 2
                .TextBoxOverspeed.Left = x
                .TextBoxOverspeed.Width = txtWidth
                x += .TextBoxOverspeed.Width + 2

                .LabelStayTimeOut.Top = y + 2
                .LabelStayTimeOut.Left = x
                .TextBoxStayTimeOut.Top = y - 1
                x += .LabelStayTimeOut.Width + 2
                .TextBoxStayTimeOut.Left = x
                .TextBoxStayTimeOut.Width = txtWidth
                x += .TextBoxStayTimeOut.Width + 2

                .LabelRunTime.Top = y + 2
                .LabelRunTime.Left = x
                .TextBoxRunTime.Top = y - 1
                x += .LabelRunTime.Width + 2
                .TextBoxRunTime.Left = x
                .TextBoxRunTime.Width = txtWidth

                ' y moves down by one text box height to start the next row, and x returns to the
                ' left margin of 2.
                y += .TextBoxOverspeed.Height

                x = 2
                If showType = EnumMapxObjectType.rect Or showType = EnumMapxObjectType.polygon Then
                    .CheckBoxZoneOut.Visible = True
                    .CheckBoxZoneIn.Visible = True
                    .CheckBoxZoneSort.Visible = True
                    .CheckBoxShiGuQu.Visible = True
                    .CheckBoxIsBusStation.Visible = True

                    .CheckBoxZoneIn.Top = y + 2
                    .CheckBoxZoneIn.Left = x

                    .CheckBoxZoneOut.Top = y + 2
                    x = .CheckBoxZoneIn.Width + 2
                    .CheckBoxZoneOut.Left = x

                    .CheckBoxZoneSort.Top = y + 2
                    x += .CheckBoxZoneOut.Width + 2
                    .CheckBoxZoneSort.Left = x

                    .CheckBoxShiGuQu.Top = y + 2
                    x += .CheckBoxZoneSort.Width + 2
                    .CheckBoxShiGuQu.Left = x

                    .CheckBoxIsBusStation.Top = y + 2
                    x += .CheckBoxShiGuQu.Width + 2
                    .CheckBoxIsBusStation.Left = x

                    .CheckBoxAlertToPhone.Top = y + 2
                    x += .CheckBoxIsBusStation.Width + 2
                    .CheckBoxAlertToPhone.Left = x

                    y += .CheckBoxZoneIn.Height
                    x = 2
                Else
                    .CheckBoxZoneIn.Visible = False
                    .CheckBoxZoneOut.Visible = False
                    .CheckBoxZoneSort.Visible = False
                    .CheckBoxShiGuQu.Visible = False
                    .CheckBoxIsBusStation.Visible = False
                    .CheckBoxAlertToPhone.Top = y + 2
                    .CheckBoxAlertToPhone.Left = x
                    y += .CheckBoxAlertToPhone.Height
                    x = 2
                End If
                .GroupBoxAlertTime.Top = y
                .GroupBoxAlertTime.Left = x
                .GroupBoxAlertTime.Width = .GroupBoxAlert.Width - 4
                .GroupBoxAlertTime.Height = .GroupBoxAlert.Height - y - 60

                x = 2
                y = 10
                .RichTextBoxAlertTime.Top = y
                .RichTextBoxAlertTime.Left = x
                .RichTextBoxAlertTime.Width = .GroupBoxAlert.Width - 8
                .RichTextBoxAlertTime.Height = .GroupBoxAlertTime.Height - y - .SplitContainer3.Height - .DateTimePickerStart.Height - 36

                y += .RichTextBoxAlertTime.Height + 2

                .DateTimePickerStart.Top = y
                .DateTimePickerStart.Left = x
                Dim totalWidth As Integer = .GroupBoxAlertTime.Width - 4 - .LabelTimeEnd.Width
                ' totalWidth / 2 is floating division, and Width rounds halves to even, so a
                ' totalWidth of 277 gives 138.5 and pickers 138 px wide, leaving 1 px unused.
                .DateTimePickerStart.Width = totalWidth / 2
                x += .DateTimePickerStart.Width
                .LabelTimeEnd.Top = y + 2
                .LabelTimeEnd.Left = x
                x += .LabelTimeEnd.Width
                .DateTimePickerEnd.Top = y
                .DateTimePickerEnd.Left = x
                .DateTimePickerEnd.Width = totalWidth / 2

                With .ListViewVehiclePointList
                    If .Columns.Count > 0 Then
                        If f.GroupBoxVMS.Width > 20 Then
                            .Columns(0).Width = f.GroupBoxVMS.Width - 2
                        End If
                    End If
                End With
                .ButtonMoveOut.Width = .ButtonMoveIn.Width
                .ButtonMoveOut.Left = .ButtonMoveIn.Left
                With .SplitContainer1
                    ' When the container is taller than 125 px, the splitter is placed so the
                    ' second panel keeps about 125 px; a shorter container keeps its current
                    ' splitter. SplitContainer2 follows the same rule with 340 px.
                    If .Height > 125 Then
                        .SplitterDistance = .Height - 125
                    End If
                End With
                With .SplitContainer2
                    If .Height > 340 Then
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
                    ' The buttons and the select-all box are positioned only when the group is
                    ' taller than 50 px. The list gets the group height less 80, and the buttons
                    ' sit 45 px above the group's bottom.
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
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "myresize")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report text as a new document tab in the main dock panel, titled with the given
    ''' name plus a fixed suffix. A Nothing argument does nothing, and each call opens another tab.
    ''' </summary>
    Public Sub ShowReportTxt(ByVal f As String, title As String)
        Try
            If f IsNot Nothing Then
                Dim formRp As New FormReportTxt
                formRp.fileStr = f
                formRp.TabText = title & "报表"
                formRp.Text = title & "报表"
                With formRp
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Show(FrmMain.DockPanelMain)
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ShowReportTxt")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the name of v in enum T when v is a defined member, and otherwise the name of
    ''' defaultV, which is Nothing if defaultV is not defined either. Enum.IsDefined throws
    ''' ArgumentException when v is neither a T nor a value of T's underlying type, for example a
    ''' Long passed for an Integer-based enum.
    ''' </summary>
    Public Function GetEnum(Of T)(v As Object, defaultV As Object) As String
        If [Enum].IsDefined(GetType(T), v) Then
            Return [Enum].GetName(GetType(T), v)
        Else
            Return [Enum].GetName(GetType(T), defaultV)
        End If
    End Function
#End Region
End Module
