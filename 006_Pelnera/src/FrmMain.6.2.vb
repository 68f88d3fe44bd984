' Menu clicks here open report and management windows inside DockPanelMain, and the handlers below
' react to events from plzManagerValue, which stores points, lines and zones through its XML-file
' methods. Save and delete events clear drawing state and re-read the matching file.
' Read-completed events rebuild the manager windows' point lists and redraw on the temporary layer
' of _frmGisClientNew. They also redraw on FrmTrack's layer, but only when that form already has a
' window handle. Status text is routed by object type to one of three manager windows, and
' ClassLabelAlert only holds an enum of alert label kinds.
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET
Imports System.Net.Sockets
Imports CommonDll
Imports System.Web.HttpUtility
Imports System.Drawing.Imaging
Imports NetLibrary.Mapx
Imports NetLibrary
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports System.Data.SqlClient

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Private Delegate Sub DelegateDoRecStr(ByVal myRecStr As String)
    Private Delegate Sub DelegateInvokeClose()
    Private Delegate Sub DelegateInvokeLogin(ByVal canShowDialog As Boolean)
    Public Delegate Sub DelegateList(ByVal t As List(Of MMapPoint))
    Private Delegate Sub DelegateSendToComm(ByVal cmdStr As String)
    Private Delegate Sub DelegateShowPhoto(ByVal o As Object)
    Private Delegate Sub DelegateWriteStatus(ByVal o As Object)

#Region "初始化自己"

    ''' <summary>
    ''' Opens the window only if its handle has not been created yet. ShowHint is set before Show so
    ''' it docks as a document tab. A second click while it is open does nothing, not even bring it
    ''' forward. Exceptions are logged as Critical and not rethrown, as in every handler here.
    ''' </summary>
    Private Sub 区域报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 区域报警ToolStripMenuItem.Click
        Try
            With FormAlertReport
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document : .Show(DockPanelMain)
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "区域报警ToolStripMenuItem_Click")
        End Try
    End Sub


    ''' <summary>
    ''' Same open-once pattern as the alert report, docked as a document tab.
    ''' </summary>
    Private Sub ToolStripMenuItemSortTable_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSortTable.Click
        Try
            With FormSortTable
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document : .Show(DockPanelMain)
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemSortTable_Click")
        End Try
    End Sub
    ''' <summary>
    ''' The message always goes to the system log first. It is then mirrored to the status label of
    ''' the manager window for its type: 聚焦text goes to LnManager, 图片 to PntManager, and 聚焦图片 to
    ''' ZoneManager. Any other type is only logged. The Created check keeps the status strip of a
    ''' window that does not exist yet from being touched.
    ''' </summary>
    Public Sub WritePLZLog(ByVal s As String, ByVal type As EnumMapxObjectType)
        _frmGisClientNew.SystemLogWrite(s)
        Select Case type
            Case EnumMapxObjectType.聚焦text
                With LnManager
                    If .Created Then .ToolStripStatusLabel.Text = s
                End With

            Case EnumMapxObjectType.图片
                With PntManager
                    If .Created Then .ToolStripStatusLabel.Text = s
                End With
            Case EnumMapxObjectType.聚焦图片
                With ZoneManager
                    If .Created Then .ToolStripStatusLabel.Text = s
                End With
        End Select
    End Sub

    ''' <summary>
    ''' s has no As clause, so it is Object and is passed to the command log unchanged.
    ''' </summary>
    Public Sub WriteLog(ByVal s)
        _frmGisClientNew.CmdLogWrite(s)
    End Sub

  
    Private Sub 图片统计ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 图片统计ToolStripMenuItem.Click
        Try
            With FormPhotoReport
                ' Unlike the other reports, this one docks as an auto-hide panel on the right edge
                ' instead of a document tab.
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.DockRightAutoHide : .Show(DockPanelMain)

            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "图片统计ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMultiReport.Click
        Try
            With FormMutiReport
                ' These two controls are made visible before the handle check, so they are set on
                ' every click, even when the report is already open.
                .ButtonDownLoad.Visible = True
                .UserControlDateTimePickerExtendReport.Visible = True
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document : .Show(DockPanelMain)
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItem5_Click")
        End Try
    End Sub

    Private Sub 司机管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 司机管理ToolStripMenuItem.Click
        Try
            With FormDriverManager
                ' Shown modally, so the main form is blocked until the driver window closes.
                .ShowDialog()
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "司机管理ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub ToolStripMenuItem5_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Try
            With FormVehicleDistanceReport
                ' Same open-once pattern, docked as a document tab.
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document : .Show(DockPanelMain)
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItem5_Click_1")
        End Try
    End Sub

    Private Sub ToolStripMenuItemTransData_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemTransData.Click
        Try

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemTransData_Click")
        End Try
    End Sub

    Private Sub LED管理ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "LED管理ToolStripMenuItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The object is looked up by name in the table that matches its type, and its XML node is
    ''' removed. If the lookup returns Nothing, the file is left alone, but map markers with that
    ''' name are still removed below.
    ''' </summary>
    Private Sub plzManagerValue_DeletePLZ(sender As Object, plzName As String, showType As EnumMapxObjectType) Handles plzManagerValue.DeletePLZ
        Try
            Select Case showType

                Case EnumMapxObjectType.图片
                    Dim mmp = GetPointByName(plzName)
                    If mmp IsNot Nothing Then plzManagerValue.DeletePntXmlNodeFromFile(mmp)

                Case EnumMapxObjectType.聚焦text
                    Dim mml = GetLineByName(plzName)
                    If mml IsNot Nothing Then plzManagerValue.DeleteLnXmlNodeFromFile(mml, EnumMapxObjectType.聚焦text)
                Case EnumMapxObjectType.聚焦图片
                    Dim mml = GetZoneByName(plzName)
                    If mml IsNot Nothing Then plzManagerValue.DeleteLnXmlNodeFromFile(mml, EnumMapxObjectType.聚焦图片)
            End Select

            With _frmGisClientNew

                ' Removal from the main map layer happens for every type. The track layer is
                ' cleaned only when FrmTrack has a handle, because its layer is not touched
                ' otherwise.
                Functions.DeletePtFromTmpLyr(.myTempPointLyr, plzName)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    Functions.DeletePtFromTmpLyr(.myTempPointLyr, plzName)
                End If
            End With


        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_DeletePLZ")
        End Try
    End Sub
    ''' <summary>
    ''' Once a deletion is confirmed, the file of the same kind is re-read, so the lists and map are
    ''' rebuilt from the file rather than patched in place.
    ''' </summary>
    Private Sub plzManagerValue_deletePLZFromXmlOk(sender As Object, plzName As String, showType As EnumMapxObjectType) Handles plzManagerValue.deletePLZFromXmlOk
        Try
            Select Case showType
                Case EnumMapxObjectType.聚焦text
                    plzManagerValue.ReadLnXmlFile(EnumMapxObjectType.聚焦text)
                Case EnumMapxObjectType.图片
                    plzManagerValue.ReadPntXmlFile()
                Case EnumMapxObjectType.聚焦图片
                    plzManagerValue.ReadLnXmlFile(EnumMapxObjectType.聚焦图片)
            End Select
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_deletePLZFromXmlOk")
        End Try
    End Sub
    ''' <summary>
    ''' Each line or zone becomes one MMapPoint entry for the list views, carrying its name, sn,
    ''' csn, visibility, colour, width and type. For example, a zone with 4 vertices gives a single
    ''' entry placed at its first vertex.
    ''' </summary>
    Private Sub plzManagerValue_readLnsFromXmlOk(sender As Object, lns As List(Of MMLine), showType As EnumMapxObjectType) Handles plzManagerValue.readLnsFromXmlOk
        Try
            Dim ptList As New List(Of MMapPoint)

            For Each mml In lns
                If mml.pts.Length > 0 Then
                    Dim mmp = mml.pts(0)
                    Dim mmpTemp As New MMapPoint(mmp.X, mmp.Y)

                    mmpTemp.PtName = mml.infoName
                    mmpTemp.LineSn = mml.sn
                    mmpTemp.csn = mml.csn
                    mmpTemp.IsVisible = mml.isVisible
                    mmpTemp.LineColor = mml.lineColor
                    mmpTemp.LineColorInt = mml.LineColorInt
                    mmpTemp.LineWidth = mml.lineWidth
                    mmpTemp.PointType = mml.lineType
                    ptList.Add(mmpTemp)
                Else
                    Dim mmp As New MMapPoint
                    mmp.PtName = mml.infoName
                    mmp.LineSn = mml.sn
                    mmp.csn = mml.csn
                    mmp.IsVisible = mml.isVisible
                    mmp.LineColor = mml.lineColor
                    mmp.LineColorInt = mml.LineColorInt
                    mmp.LineWidth = mml.lineWidth
                    mmp.PointType = mml.lineType
                    ptList.Add(mmp)
                End If
            Next

            With FormPLZManager
                ' The list view is cleared before Pts is assigned, so entries are not duplicated.
                ' This only happens if the manager window has been created.
                If .IsHandleCreated Then
                    .ListViewPointList.Items.Clear()
                    .Pts = ptList
                End If

            End With
            ' Only the line and zone managers take the summary list; point data is handled by
            ' DrawPntsForPlz instead.
            Select Case showType
                Case EnumMapxObjectType.聚焦text
                    LnManager.Pts = ptList
                Case EnumMapxObjectType.聚焦图片
                    ZoneManager.Pts = ptList
            End Select

            Select Case showType
                Case EnumMapxObjectType.聚焦text
                    ' All routes are cleared before the loop re-adds them, so repeated reads do
                    ' not stack duplicate routes on the layers.
                    _frmGisClientNew.myTempPointLyr.Routes.Clear()
                    With FrmTrack
                        If .IsHandleCreated Then
                            .myTempPointLyr.Routes.Clear()
                        End If
                    End With
                    For Each mml In lns

                        _frmGisClientNew.myTempPointLyr.Routes.Add(ConvertMLine2GRoute(mml))

                        With FrmTrack
                            If .IsHandleCreated Then
                                ' ConvertMLine2GRoute is called once per layer instead of sharing
                                ' one result between the two maps.
                                .myTempPointLyr.Routes.Add(ConvertMLine2GRoute(mml))
                            End If
                        End With
                    Next
                Case EnumMapxObjectType.聚焦图片
                    ' Polygons are built once and the same list is handed to both layers' drawing
                    ' calls.
                    Dim shps As New List(Of GMapPolygon)
                    For Each mml In lns
                        shps.Add(ConvertMLine2GPolygon(mml))
                    Next
                    With _frmGisClientNew
                        DrawRegionListOnLyr(.myTempPointLyr, shps)
                    End With

                    With FrmTrack
                        If .IsHandleCreated Then
                            DrawRegionListOnLyr(.myTempPointLyr, shps)
                        End If
                    End With

            End Select

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_readLnsFromXmlOk")
        End Try
    End Sub


    Private Sub plzManagerValue_readPntsFromXMLOK(sender As Object, ptsList As List(Of MMapPoint)) Handles plzManagerValue.readPntsFromXMLOK
        DrawPntsForPlz(ptsList, False)
    End Sub

    ''' <summary>
    ''' With isOnlyAdd False, the given list replaces the current points. With True, it is appended
    ''' to PntManager.Pts, which is referenced rather than copied, so the existing list grows in
    ''' place. For example, 3 stored points plus 1 new one leaves that same list holding 4. If Pts
    ''' is Nothing, a fresh list is used instead.
    ''' </summary>
    Public Sub DrawPntsForPlz(ptsList As List(Of MMapPoint), isOnlyAdd As Boolean)
        Try
            With FormPLZManager
                Dim tempPList As New List(Of MMapPoint)
                If Not isOnlyAdd Then
                    tempPList = ptsList
                Else
                    If PntManager.Pts IsNot Nothing Then
                        tempPList = PntManager.Pts
                    End If
                    tempPList.AddRange(ptsList)
                End If

                If .IsHandleCreated Then
                    .ListViewPointList.Items.Clear()
                    .Pts = tempPList
                End If
                PntManager.Pts = tempPList
            End With

            With _frmGisClientNew
                ' Only the passed points are drawn, not the merged list, and isOnlyAdd tells the
                ' layer routine whether to keep what is already drawn.
                DrawPTListOnLyr(.myTempPointLyr, ptsList, isOnlyAdd)
            End With

            With FrmTrack
                If .IsHandleCreated Then
                    DrawPTListOnLyr(.myTempPointLyr, ptsList, isOnlyAdd)
                End If
            End With

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DrawPntsForPlz")
        End Try
    End Sub

    ''' <summary>
    ''' After a batch of lines is saved, the in-progress click points on both maps are cleared and
    ''' the cursor tag is reset to the default type, which ends drawing mode. The saved file is then
    ''' re-read.
    ''' </summary>
    Private Sub plzManagerValue_SaveLineListToXmlFileOK(sender As Object, type As EnumMapxObjectType) Handles plzManagerValue.SaveLineListToXmlFileOK
        Try
            With _frmGisClientNew
                .MMapPoints.Clear()
                .GMapMain.Cursor.Tag = ModulePublicFunction.GetCursorTagStr(EnumCursorType.默认)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    .MMapPoints.Clear()
                    .GMapControlTrack.Cursor.Tag = ModulePublicFunction.GetCursorTagStr(EnumCursorType.默认)
                End If
            End With
            plzManagerValue.ReadLnXmlFile(type)
            Select Case type

                Case EnumMapxObjectType.聚焦text


                Case EnumMapxObjectType.聚焦图片


            End Select
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_SaveLineToXmlFileOK")
        End Try
    End Sub


    ''' <summary>
    ''' Same reset-then-reload sequence as the list save, for a single saved line.
    ''' </summary>
    Private Sub plzManagerValue_SaveLineToXmlFileOK(sender As Object, type As EnumMapxObjectType) Handles plzManagerValue.SaveLineToXmlFileOK
        Try
            With _frmGisClientNew
                .MMapPoints.Clear()
                .GMapMain.Cursor.Tag = ModulePublicFunction.GetCursorTagStr(EnumCursorType.默认)
            End With
            With FrmTrack
                If .IsHandleCreated Then
                    .MMapPoints.Clear()
                    .GMapControlTrack.Cursor.Tag = ModulePublicFunction.GetCursorTagStr(EnumCursorType.默认)
                End If
            End With
            plzManagerValue.ReadLnXmlFile(type)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_SaveLineToXmlFileOK")
        End Try
    End Sub

    Private Sub plzManagerValue_savePntListOk(sender As Object) Handles plzManagerValue.savePntListOk
        ' After a list save the whole point file is re-read, unlike a single-point save, which
        ' only appends.
        plzManager().ReadPntXmlFile()
    End Sub

    ''' <summary>
    ''' sender is treated as the saved MMapPoint and is drawn in append mode without re-reading the
    ''' file. A sender of any other type fails on Add and is logged.
    ''' </summary>
    Private Sub plzManagerValue_savePntOk(sender As Object) Handles plzManagerValue.savePntOk
        Try
            Dim mmList As New List(Of MMapPoint)
            mmList.Add(sender)
            DrawPntsForPlz(mmList, True)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "plzManagerValue_savePntOk")
        End Try
    End Sub
    Private Sub ToolStripMenuItemOneKeyNavi_Click(sender As Object, e As EventArgs)
        _frmGisClientNew.OneKeyNavi()
    End Sub

    ''' <summary>
    ''' Top menu items switch to black text on hover and back to white on leave. The handlers that
    ''' follow repeat this for the other menus.
    ''' </summary>
    Private Sub mnuMainSystemManager_MouseEnter(sender As Object, e As EventArgs) Handles mnuMainSystemManager.MouseEnter
        mnuMainSystemManager.ForeColor = Color.Black
    End Sub

    Private Sub mnuMainSystemManager_MouseLeave(sender As Object, e As EventArgs) Handles mnuMainSystemManager.MouseLeave
        mnuMainSystemManager.ForeColor = Color.White
    End Sub


    Private Sub mnuMainWindowList_Click(sender As Object, e As EventArgs) Handles mnuMainWindowList.Click

    End Sub

    Private Sub mnuMainWindowList_MouseEnter(sender As Object, e As EventArgs) Handles mnuMainWindowList.MouseEnter
        mnuMainWindowList.ForeColor = Color.Black
    End Sub

    Private Sub mnuMainWindowList_MouseLeave(sender As Object, e As EventArgs) Handles mnuMainWindowList.MouseLeave
        mnuMainWindowList.ForeColor = Color.White
    End Sub

    Private Sub mnuMainTool_Click(sender As Object, e As EventArgs) Handles mnuMainTool.Click

    End Sub

    Private Sub mnuMainTool_MouseEnter(sender As Object, e As EventArgs) Handles mnuMainTool.MouseEnter
        mnuMainTool.ForeColor = Color.Black
    End Sub

    Private Sub mnuMainTool_MouseLeave(sender As Object, e As EventArgs) Handles mnuMainTool.MouseLeave
        mnuMainTool.ForeColor = Color.White
    End Sub

    Private Sub ToolStripMenuItemReport_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemReport.Click

    End Sub

    Private Sub ToolStripMenuItemReport_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripMenuItemReport.MouseEnter
        ToolStripMenuItemReport.ForeColor = Color.Black
    End Sub

    Private Sub ToolStripMenuItemReport_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripMenuItemReport.MouseLeave
        ToolStripMenuItemReport.ForeColor = Color.White
    End Sub

    Private Sub ToolStripMenuItemCommonCmd_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemCommonCmd.Click

    End Sub

    Private Sub ToolStripMenuItemCommonCmd_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripMenuItemCommonCmd.MouseEnter
        ToolStripMenuItemCommonCmd.ForeColor = Color.Black
    End Sub

    Private Sub ToolStripMenuItemCommonCmd_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripMenuItemCommonCmd.MouseLeave
        ToolStripMenuItemCommonCmd.ForeColor = Color.White
    End Sub

    Private Sub ToolStripMenuItemMap_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMap.Click

    End Sub

    Private Sub ToolStripMenuItemMap_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripMenuItemMap.MouseEnter
        ToolStripMenuItemMap.ForeColor = Color.Black
    End Sub

    Private Sub ToolStripMenuItemMap_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripMenuItemMap.MouseLeave
        ToolStripMenuItemMap.ForeColor = Color.White
    End Sub

    Private Sub 打开窗口ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开窗口ToolStripMenuItem.Click

    End Sub

    Private Sub 打开窗口ToolStripMenuItem_MouseEnter(sender As Object, e As EventArgs) Handles 打开窗口ToolStripMenuItem.MouseEnter
        打开窗口ToolStripMenuItem.ForeColor = Color.Black
    End Sub

    Private Sub 打开窗口ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles 打开窗口ToolStripMenuItem.MouseLeave
        打开窗口ToolStripMenuItem.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' BatchEndServeDate runs over vehiclelist and returns a count. The result window is shown,
    ''' owned by this form and non-modal, only when that count is positive; otherwise it is never
    ''' displayed.
    ''' </summary>
    Private Sub ToolStripMenuItemEndServeDate_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEndServeDate.Click
        Try
            Dim frmTmp As New FormEndServiceList
            With frmTmp
                Dim rc = .BatchEndServeDate(vehiclelist)
                If rc > 0 Then
                    .Show(Me)
                End If
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemEndServeDate_Click")
        End Try
    End Sub

    Private Sub 详细信息报表ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 详细信息报表ToolStripMenuItem.Click
        Try
            With FormMultiDetailsReport
                ' Same open-once pattern, docked as a document tab.
                If Not .IsHandleCreated Then .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document : .Show(DockPanelMain)
            End With
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "详细信息报表ToolStripMenuItem_Click")
        End Try
    End Sub
#End Region


End Class
Public Class ClassLabelAlert
    ''' <summary>
    ''' The members take the values 0 to 7 in declaration order, from LabelCutOff through
    ''' LabelZoneOut, so any stored or compared integer depends on this order.
    ''' </summary>
    Public Enum LabelAlertType
        LabelCutOff
        LabelLongTimeStop
        LabelLowSpeed
        LabelOverSpeed
        LabelPathAway
        LabelPilaojiashi
        LabelZoneIn
        LabelZoneOut
    End Enum


End Class
