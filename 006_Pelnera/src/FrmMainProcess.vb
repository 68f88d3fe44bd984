' Reacts to the main docking window's menus and to events raised by the photo, data and place
' manager objects. The report menu handlers show their window in DockPanelMain only while its
' handle has not yet been created, and the driver manager opens as a modal dialog instead. Events
' that may arrive off the UI thread are moved onto it with BeginInvoke, or are handed to the
' thread pool, before any control is touched. Point, line and region edits run in a loop: the save
' and delete completion handlers call plzManagerValue's read methods, and the read completion
' handlers rebuild the manager lists and redraw the temporary layers on the main map and, when its
' window exists, on the track map. Download progress is shown in one FrmProcessInfo window, which
' is hidden between uses and not closed.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports GMap.NET.WindowsForms
Imports System.Threading
Imports Newtonsoft.Json
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent


    ''' <summary>
    ''' Writes a progress line for each received photo packet, but only while ShowPhotoDetails is
    ''' on. The vehicle number is used when the terminal id matches an entry in vehiclelist, and the
    ''' raw tid is used otherwise. For example, camera 2 and packet 5 for a known vehicle give its
    ''' VehicleNO followed by camera 2 and packet 5 in the message. The event can be raised off the
    ''' UI thread, so the log write is queued with BeginInvoke in that case and runs directly
    ''' otherwise.
    ''' </summary>
    Private Sub photoManager_RecProcess(ByVal camera As Integer, ByVal packet As Integer, ByVal tid As String, ByVal photodata As Array) Handles photoManager.RecProcess
        Try
            If ShowPhotoDetails = True Then
                Dim vehicleInfo As ClassVehicleInfo = GetVehicleInfoByTId(tid, vehiclelist)
                Dim str As String = String.Format("正在接收{0}摄像头{1}的第{2}包", If(vehicleInfo Is Nothing, tid, vehicleInfo.VehicleNO), camera, packet)
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New DelegateShowPhoto(AddressOf WriteLog), New Object() {str})
                Else
                    WriteLog(str)
                End If
            End If
        Catch ex As Exception
            ' Failures are logged and never passed back to photoManager, so one bad packet message
            ' does not stop later packets from being reported.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "photoManager_RecProcess")
        End Try

    End Sub
    ''' <summary>
    ''' Takes Object so it can be the target of the BeginInvoke call above, which delivers the
    ''' message as the single element of an object array. CStr then turns it back into the string
    ''' for the command log.
    ''' </summary>
    Public Sub WriteLog(ByVal s As Object)
        FrmGisClientNew.CmdLogWrite(CStr(s))
    End Sub
    ''' <summary>
    ''' Opens the photo statistics window docked on the right. The IsHandleCreated test means a
    ''' click on a window that is already open does nothing.
    ''' </summary>
    Private Sub 图片统计ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 图片统计ToolStripMenuItem.Click
        Try
            With FormPhotoReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.DockRight
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "图片统计ToolStripMenuItem_Click")
        End Try
    End Sub


    Private Sub ToolStripMenuItemMultiReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMultiReport.Click
        Try
            With FormMutiReport
                ' These two controls are made visible on every click, even when the window is
                ' already open and the Show step below is skipped.
                .ButtonDownLoad.Visible = True
                .UserControlDateTimePickerExtendReport.Visible = True
                If Not .IsHandleCreated Then
                    ' Unlike the photo report, this window opens as a document tab rather than as
                    ' a side panel.
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemMultiReport_Click")
        End Try
    End Sub


    Private Sub ToolStripMenuItemZoneAlertReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoneAlertReport.Click
        Try
            With FormZoneAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemZoneAlertReport_Click")
        End Try
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so this handler does not return until the driver manager window is
    ''' closed.
    ''' </summary>
    Private Sub 司机管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 司机管理ToolStripMenuItem.Click
        Try
            With FormDriverManager
                .ShowDialog()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "司机管理ToolStripMenuItem_Click")
        End Try
    End Sub



    Private Sub ToolStripMenuItemLiuLiangJi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLiuLiangJi.Click
        Try
            With FormLiuLiangJi

                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemLiuLiangJi_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same open-once pattern as the other report menus and docks the distance report
    ''' as a document tab.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Try
            With FormVehicleDistanceReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItem5_Click_1")
        End Try

    End Sub

    Private Sub ToolStripMenuItemTransData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTransData.Click
        Try
            With FormTransData
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemTransData_Click")
        End Try

    End Sub

    Private Sub dataManager_RecHeart(ByVal sender As Object, ByVal cmdstr As String, ByVal srcTcp As Object) Handles dataManager.RecHeart


    End Sub

    Private Sub dataManager_RecLedData(ByVal sender As Object, ByVal transInfo As StruLedTransInfo, ByVal srcTcp As Object) Handles dataManager.RecLedData
        DoLedData(transInfo, srcTcp)


    End Sub
    ''' <summary>
    ''' Packs both arguments into one object array so they can travel through a delegate that takes
    ''' a single object. BeginInvoke spreads its argument array over the target's parameters, so ps
    ''' is wrapped in an outer one-element array and arrives intact as o.
    ''' </summary>
    Public Sub DoLedData(ByVal transInfo As StruLedTransInfo, ByVal srcTcp As Object)
        Dim ps As Object = New Object() {transInfo, srcTcp}
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Functions.DelegateInvokeObject(AddressOf DoLedDataInvoke), New Object() {ps})
        Else
            ' When already on the UI thread the packed array is passed straight through, so
            ' DoLedDataInvoke receives the same shape on both paths.
            DoLedDataInvoke(ps)
        End If
    End Sub
    ''' <summary>
    ''' Receives the two-element array built by DoLedData: element 0 is the StruLedTransInfo and
    ''' element 1 is the source connection.
    ''' </summary>
    Public Sub DoLedDataInvoke(ByVal o As Object)
        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "dataManager_RecLedData")
        End Try
    End Sub
    Private Sub dataManager_RecNormalCmd(ByVal sender As Object, ByVal myRecStr As String, ByVal srcTcp As Object) Handles dataManager.RecNormalCmd
        Try
            ' Each command is handled on a thread-pool thread, so the receive thread is not
            ' held up. Commands can therefore be processed at the same time and finish in any
            ' order, and DoRecStrThread must not touch controls directly.
            ThreadPool.QueueUserWorkItem(AddressOf DoRecStrThread, myRecStr)


        Catch ex As Exception
            ' This Try covers only the queuing of the work item, so an exception thrown later
            ' inside DoRecStrThread on the pool thread is not caught or logged here.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "dataManager_RecNormalCmd")
        End Try

    End Sub

    ''' <summary>
    ''' Photo packets are dropped until login has succeeded, and a Nothing result is skipped. Every
    ''' accepted packet is added to photoManager with its terminal, camera, photo and packet
    ''' numbers, its position and speed, and the fixed tags image, JPEG and timed action.
    ''' </summary>
    Private Sub dataManager_RecPhotoData(ByVal sender As Object, ByVal cr As ClassPhotoReturn, ByVal oridata As Byte(), ByVal srcTcp As Object) Handles dataManager.RecPhotoData
        Try
            If Not loginOk Then Exit Sub
            If Not cr Is Nothing Then
                photoManager.Add(cr.Terminalid, cr.CameraNo, cr.PhotoNum, cr.PackNo, cr.PackData, EmptyFlag.Photo, cr.SystemTime, cr.Lng, cr.Lat, cr.Speed, GBPlatform.EnumGBMultiMediaType.Image, GBPlatform.EnumGBMultiMediaFormatCode.JPEG, GBPlatform.EnumGBMutiMediaEventCode.TimedAction)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "dataManager_RecPhotoData")
        End Try
    End Sub

    Private Sub dataManager_RecRemainData(ByVal sender As Object, ByVal data() As Byte) Handles dataManager.RecRemainData

    End Sub


    Private Sub LED管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LED管理ToolStripMenuItem_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Removes a named point, line or region from its stored file and then from the temporary map
    ''' layers. The lookup and the delete call depend on showType. Regions come back from
    ''' GetZoneByName as MMLine and use the same delete method as lines, marked with the region
    ''' type.
    ''' </summary>
    Private Sub plzManagerValue_DeletePLZ(ByVal sender As Object, ByVal plzName As String, ByVal showType As Mapx.EnumMapxObjectType) Handles plzManagerValue.DeletePLZ
        Try

            Select Case showType
                Case Mapx.EnumMapxObjectType.miObjectPoint
                    Dim mapPoi As MMapPoint = GetPointByName(plzName)
                    ' If no object with that name is found, nothing is removed from the file, but
                    ' the name is still removed from the map layers below.
                    If Not mapPoi Is Nothing Then
                        plzManagerValue.DeletePntXmlNodeFromFile(mapPoi)
                    End If
                Case Mapx.EnumMapxObjectType.miObjectLine
                    Dim mapLine As MMLine = GetLineByName(plzName)
                    If Not mapLine Is Nothing Then
                        plzManagerValue.DeleteLnXmlNodeFromFile(mapLine, Mapx.EnumMapxObjectType.miObjectLine)
                    End If
                Case Mapx.EnumMapxObjectType.miObjectRegion
                    Dim mapLine As MMLine = GetZoneByName(plzName)
                    If Not mapLine Is Nothing Then
                        plzManagerValue.DeleteLnXmlNodeFromFile(mapLine, Mapx.EnumMapxObjectType.miObjectRegion)
                    End If
            End Select

            ' The main map layer is always cleaned, while the track map is cleaned only when its
            ' window has been created, because its layer is used only in that case.
            With FrmGisClientNew
                DeletePtFromTmpLyr(.myTempPointLyr, plzName)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    DeletePtFromTmpLyr(.myTempPointLyr, plzName)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_DeletePLZ")
        End Try
    End Sub

    ''' <summary>
    ''' After a delete has been written to file, re-reads the file for the deleted object's type so
    ''' the lists and layers are rebuilt from the entries that remain. Types other than these three
    ''' trigger no reload.
    ''' </summary>
    Private Sub plzManagerValue_deletePLZFromXmlOk(ByVal sender As Object, ByVal plzName As String, ByVal showType As Mapx.EnumMapxObjectType) Handles plzManagerValue.deletePLZFromXmlOk
        Try
            Select Case showType
                Case Mapx.EnumMapxObjectType.miObjectLine
                    plzManagerValue.ReadLnXmlFile(Mapx.EnumMapxObjectType.miObjectLine)
                Case Mapx.EnumMapxObjectType.miObjectPoint
                    plzManagerValue.ReadPntXmlFile()
                Case Mapx.EnumMapxObjectType.miObjectRegion
                    plzManagerValue.ReadLnXmlFile(Mapx.EnumMapxObjectType.miObjectRegion)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_deletePLZFromXmlOk")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the line or region list from what was read. Each MMLine becomes one MMapPoint for
    ''' the manager list, placed on its first vertex and carrying its name, serial numbers,
    ''' visibility, colour, width and type. For example, two lines whose first vertices are (x1,y1)
    ''' and (x2,y2) give two list points at those positions.
    ''' </summary>
    Private Sub plzManagerValue_readLnsFromXmlOk(ByVal sender As Object, ByVal lns As System.Collections.Generic.List(Of Mapx.MMLine), ByVal showType As Mapx.EnumMapxObjectType) Handles plzManagerValue.readLnsFromXmlOk
        Try
            '绘制点
            Dim ptlist As New List(Of MMapPoint)
            For Each L_ln As MMLine In lns
                If L_ln.pts.Length > 0 Then
                    Dim l_pt = L_ln.pts(0)
                    Dim pt As New MMapPoint(l_pt.X, l_pt.Y)
                    pt.PtName = L_ln.infoName
                    pt.LineSn = L_ln.sn
                    pt.csn = L_ln.csn
                    pt.IsVisible = L_ln.isVisible
                    pt.LineColor = L_ln.lineColor
                    pt.LineColorInt = L_ln.LineColorInt
                    pt.LineWidth = L_ln.lineWidth
                    pt.PointType = L_ln.lineType
                    ptlist.Add(pt)
                Else
                    Dim pt As New MMapPoint
                    pt.PtName = L_ln.infoName
                    pt.LineSn = L_ln.sn
                    pt.csn = L_ln.csn
                    pt.IsVisible = L_ln.isVisible
                    pt.LineColor = L_ln.lineColor
                    pt.LineColorInt = L_ln.LineColorInt
                    pt.LineWidth = L_ln.lineWidth
                    pt.PointType = L_ln.lineType
                    ptlist.Add(pt)
                End If

            Next

            ' The point list window is refreshed only when it is open. Its items are cleared first
            ' so that setting Pts does not leave old rows beside the new ones.
            With FormPLZManager
                If .IsHandleCreated Then
                    .ListViewPointList.Items.Clear()
                    .Pts = ptlist
                End If

            End With
            With Me
                ' The same point list goes to LnManager for lines and to ZoneManager for regions,
                ' so each manager holds only its own type.
                Select Case showType

                    Case Mapx.EnumMapxObjectType.miObjectLine

                        Me.LnManager.Pts = ptlist

                    Case Mapx.EnumMapxObjectType.miObjectRegion

                        Me.ZoneManager.Pts = ptlist


                End Select
            End With
            Select Case showType
                Case Mapx.EnumMapxObjectType.miObjectLine
                    ' For lines, the routes on both maps are cleared first and then one route is
                    ' added per line, so the layers end up with exactly the lines that were read.
                    ' Conversion is called once for each map.
                    FrmGisClientNew.myTempPointLyr.Routes.Clear()
                    With FrmTrack
                        If .IsHandleCreated Then
                            .myTempPointLyr.Routes.Clear()
                        End If

                    End With
                    For Each l_ln As MMLine In lns

                        FrmGisClientNew.myTempPointLyr.Routes.Add(ModuleMM2GMAP.ConvertMLine2GRoute(l_ln))
                        With FrmTrack
                            If .IsHandleCreated Then
                                .myTempPointLyr.Routes.Add(ModuleMM2GMAP.ConvertMLine2GRoute(l_ln))
                            End If

                        End With
                    Next
                Case Mapx.EnumMapxObjectType.miObjectRegion
                    ' For regions, a polygon list is built per map and passed to
                    ' DrawRegionListOnLyr. The track map gets its own list, built only when its
                    ' window exists.
                    Dim ptlist1 As New List(Of GMap.NET.WindowsForms.GMapPolygon)
                    For Each l_ln As MMLine In lns
                        ptlist1.Add(ModuleMM2GMAP.ConvertMLine2GPolygon(l_ln))
                    Next

                    With FrmGisClientNew
                        ModuleMM2GMAP.DrawRegionListOnLyr(.myTempPointLyr, ptlist1)
                    End With

                    With FrmTrack
                        If .IsHandleCreated Then
                            Dim ptlist2 As New List(Of GMap.NET.WindowsForms.GMapPolygon)
                            For Each l_ln As MMLine In lns
                                ptlist2.Add(ModuleMM2GMAP.ConvertMLine2GPolygon(l_ln))
                            Next
                            ModuleMM2GMAP.DrawRegionListOnLyr(.myTempPointLyr, ptlist2)
                        End If

                    End With

            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_readLnsFromXmlOk")
        End Try
    End Sub

    Private Sub plzManagerValue_readPntsFromXMLOK(ByVal sender As Object, ByVal ptsList As System.Collections.Generic.List(Of NetLibrary.Mapx.MMapPoint)) Handles plzManagerValue.readPntsFromXMLOK
        DrawPntsForPlz(ptsList, False)


    End Sub


    ''' <summary>
    ''' Updates the point lists and map layers for places. With isOnlyAdd False, ptsList replaces
    ''' everything, and the same list object becomes PntManager.Pts. With isOnlyAdd True, ptsList is
    ''' appended to the current PntManager.Pts, or to a new list if that is Nothing. For example, 5
    ''' stored points plus 1 saved point give 6 in the manager list.
    ''' </summary>
    Public Sub DrawPntsForPlz(ByVal ptsList As List(Of MMapPoint), ByVal isOnlyAdd As Boolean)
        Try
            With FormPLZManager
                Dim pts As New List(Of MMapPoint)
                If Not isOnlyAdd Then
                    pts = ptsList
                Else
                    If PntManager.Pts IsNot Nothing Then
                        ' pts is the same list object as PntManager.Pts here, so AddRange changes
                        ' PntManager's list directly rather than a copy.
                        pts = PntManager.Pts
                    End If
                    pts.AddRange(ptsList)
                End If
                If .IsHandleCreated Then
                    .ListViewPointList.Items.Clear()
                    .Pts = pts
                End If
                PntManager.Pts = pts
            End With
            With FrmGisClientNew
                ' The layers receive only ptsList together with the isOnlyAdd flag, not the merged
                ' list, so in add mode only the new points are passed for drawing.
                ModuleMM2GMAP.DrawPTListOnLyr(.myTempPointLyr, ptsList, isOnlyAdd)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    ModuleMM2GMAP.DrawPTListOnLyr(.myTempPointLyr, ptsList, isOnlyAdd)
                End If

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DrawPntsForPlz")
        End Try

    End Sub

    ''' <summary>
    ''' Runs after a list of lines or regions has been saved. On each map it clears the points
    ''' collected while drawing and resets the cursor tag to the default, so the next click starts
    ''' fresh rather than extending the shape just saved. It then re-reads the saved type so the
    ''' lists and layers show the stored result.
    ''' </summary>
    Private Sub plzManagerValue_SaveLineListToXmlFileOK(ByVal sender As Object, ByVal type As Mapx.EnumMapxObjectType) Handles plzManagerValue.SaveLineListToXmlFileOK
        Try
            With FrmGisClientNew
                .MMapPoints.Clear()
                .GMapMain.Cursor.Tag = GetCursorTagStr(EnumCursorType.Default)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    .MMapPoints.Clear()
                    .GMapControlTrack.Cursor.Tag = GetCursorTagStr(EnumCursorType.Default)
                End If
            End With
            plzManagerValue.ReadLnXmlFile(type)
            Select Case type
                Case Mapx.EnumMapxObjectType.miObjectLine

                Case Mapx.EnumMapxObjectType.miObjectRegion

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_SaveLineToXmlFileOK")
        End Try
    End Sub

    ''' <summary>
    ''' Same reset and reload as the list save above, run after a single line or region is saved.
    ''' </summary>
    Private Sub plzManagerValue_SaveLineToXmlFileOK(ByVal sender As Object, ByVal type As Mapx.EnumMapxObjectType) Handles plzManagerValue.SaveLineToXmlFileOK
        Try
            With FrmGisClientNew
                .MMapPoints.Clear()
                .GMapMain.Cursor.Tag = GetCursorTagStr(EnumCursorType.Default)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    .MMapPoints.Clear()
                    .GMapControlTrack.Cursor.Tag = GetCursorTagStr(EnumCursorType.Default)
                End If
            End With
            plzManagerValue.ReadLnXmlFile(type)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_SaveLineToXmlFileOK")
        End Try
    End Sub

    ''' <summary>
    ''' After a whole point list is saved, the point file is re-read in full rather than appended,
    ''' unlike the single-point save below.
    ''' </summary>
    Private Sub plzManagerValue_savePntListOk(ByVal sender As Object) Handles plzManagerValue.savePntListOk
        Me.plzManager().ReadPntXmlFile()
    End Sub


    ''' <summary>
    ''' The saved point arrives as sender. Adding it to a list of MMapPoint converts it at run time,
    ''' so a sender of another type throws, and that exception is logged below.
    ''' </summary>
    Private Sub plzManagerValue_savePntOk(ByVal sender As Object) Handles plzManagerValue.savePntOk
        Try
            Dim plist As New List(Of MMapPoint)
            plist.Add(sender)
            ' isOnlyAdd True appends this one point to the existing lists and passes only it to
            ' the layers, which avoids reloading the point file.
            DrawPntsForPlz(plist, True)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "plzManagerValue_savePntOk")
        End Try
    End Sub

    ''' <summary>
    ''' Shows a status message in the progress window, creating it on first use. Once the window
    ''' exists, later calls only change the label and make it visible again if StopDownloadStatus
    ''' hid it.
    ''' </summary>
    Public Sub ShowDownloadStatus(ByVal s As String)
        Try

            With FrmProcessInfo
                If .IsHandleCreated Then
                    .LabelProcessInfo.Text = s
                    If Not .Visible Then
                        .Visible = True
                    End If
                Else
                    ' On first use the window is shown owned by this form and StartProcess is
                    ' called before the text is set. This branch runs only while no handle exists,
                    ' so StartProcess is not repeated on later calls.
                    .Show(Me)
                    .StartProcess()
                    .LabelProcessInfo.Text = s

                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ShowDownloadStatus")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the window instead of closing it, so its handle survives and the next
    ''' ShowDownloadStatus reuses it through the first branch.
    ''' </summary>
    Public Sub StopDownloadStatus()
        Try
            With FrmProcessInfo
                .Hide()
            End With

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The one-key navigation itself is carried out by FrmGisClientNew. This handler only forwards
    ''' the click.
    ''' </summary>
    Private Sub ToolStripMenuItemOneKeyNavi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOneKeyNavi.Click

        FrmGisClientNew.OneKeyNavi()

    End Sub
    ''' <summary>
    ''' Top menu items turn black while the mouse is over them and white when it leaves. Each
    ''' MouseEnter and MouseLeave pair below applies the same rule to one item.
    ''' </summary>
    Private Sub mnuMainSystemManager_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainSystemManager.MouseEnter
        mnuMainSystemManager.ForeColor = Color.Black
    End Sub

    Private Sub mnuMainSystemManager_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainSystemManager.MouseLeave
        mnuMainSystemManager.ForeColor = Color.White
    End Sub

    Private Sub mnuMainWindowList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainWindowList.Click

    End Sub

    Private Sub mnuMainWindowList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainWindowList.MouseEnter
        mnuMainWindowList.ForeColor = Color.Black

    End Sub

    Private Sub mnuMainWindowList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainWindowList.MouseLeave
        mnuMainWindowList.ForeColor = Color.White
    End Sub

    Private Sub mnuMainTool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainTool.Click

    End Sub

    Private Sub mnuMainTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainTool.MouseEnter
        mnuMainTool.ForeColor = Color.Black
    End Sub

    Private Sub mnuMainTool_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainTool.MouseLeave
        mnuMainTool.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' The camera command menu item uses the same black-on-hover, white-on-leave pair.
    ''' </summary>
    Private Sub 摄像头命令ToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 摄像头命令ToolStripMenuItem.MouseEnter
        摄像头命令ToolStripMenuItem.ForeColor = Color.Black

    End Sub

    Private Sub 摄像头命令ToolStripMenuItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles 摄像头命令ToolStripMenuItem.MouseLeave
        摄像头命令ToolStripMenuItem.ForeColor = Color.White
    End Sub

    Private Sub 摄像头命令ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 摄像头命令ToolStripMenuItem.Click

    End Sub

    Private Sub ToolStripMenuItemReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemReport.Click

    End Sub

    ''' <summary>
    ''' The report menu item uses the same hover colour pair.
    ''' </summary>
    Private Sub ToolStripMenuItemReport_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemReport.MouseEnter
        ToolStripMenuItemReport.ForeColor = Color.Black
    End Sub

    Private Sub ToolStripMenuItemReport_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemReport.MouseLeave
        ToolStripMenuItemReport.ForeColor = Color.White
    End Sub

    Private Sub ToolStripMenuItemCommonCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCommonCmd.Click

    End Sub

    ''' <summary>
    ''' The common command menu item uses the same hover colour pair.
    ''' </summary>
    Private Sub ToolStripMenuItemCommonCmd_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCommonCmd.MouseEnter
        ToolStripMenuItemCommonCmd.ForeColor = Color.Black

    End Sub

    Private Sub ToolStripMenuItemCommonCmd_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCommonCmd.MouseLeave
        ToolStripMenuItemCommonCmd.ForeColor = Color.White

    End Sub

    Private Sub ToolStripMenuItemMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMap.Click

    End Sub

    ''' <summary>
    ''' The map menu item uses the same hover colour pair.
    ''' </summary>
    Private Sub ToolStripMenuItemMap_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMap.MouseEnter
        ToolStripMenuItemMap.ForeColor = Color.Black
    End Sub

    Private Sub ToolStripMenuItemMap_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMap.MouseLeave
        ToolStripMenuItemMap.ForeColor = Color.White
    End Sub

    Private Sub 打开窗口ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开窗口ToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Turns the open-window menu item black on hover, matching the other top menu items.
    ''' </summary>
    Private Sub 打开窗口ToolStripMenuItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles 打开窗口ToolStripMenuItem.MouseEnter
        打开窗口ToolStripMenuItem.ForeColor = Color.Black

    End Sub

End Class
