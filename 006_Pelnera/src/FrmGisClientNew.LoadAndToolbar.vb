' Sets up and tears down the main map-monitoring form, and handles its map toolbar and menus. At
' load it turns settings into timers, grid columns and a strip of alert labels. It then starts the
' GMap control and creates the distance, temporary, search and animation overlays that the later
' tools use. The line, point and zone tools share the temporary overlay and the name, width and
' colour fields, and each ends by switching the map's cursor mode. The vehicle grid is saved to
' lastPosFile when the MDI parent closes, and that same file is passed to
' monitorManager.ReadAllLastPos at the next load.
Imports System.IO
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary.Functions
Imports WindowsControlLibrary
Imports System.Web
Imports Newtonsoft.Json
Imports WindowsControlLibrary.GaoDe
Imports System.Diagnostics
Imports System.Timers
Imports System.Collections.Generic
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports GMap.NET
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Pelnera.PublicClass
Imports WindowsControlLibrary.Mapx
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class FrmGisClientNew
    Inherits DockContent

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on its SelectedIndexChanged handler can bind;
    ''' at load its text is set to the name of the active map provider.
    ''' </summary>
    Private WithEvents ComboBoxItemMapSelect As ComboBox



    ''' <summary>
    ''' 批量提交
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub FrmGisClientNew_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Only a closing MDI parent saves positions and disposes the map. A user close is
            ' cancelled, so the docked form cannot be closed by itself and keeps its state.
            Select Case e.CloseReason
                Case CloseReason.MdiFormClosing
                    'closing all mdi forms?


                    If My.Computer.FileSystem.FileExists(lastPosFile) Then
                        ' Either way the file ends up holding only the grid as it is now, since
                        ' WriteLastPos writes it with append off.
                        My.Computer.FileSystem.DeleteFile(lastPosFile)
                        WriteLastPos()
                    Else
                        WriteLastPos()
                    End If

                    ' The map control is disposed only on this path, after the grid has been
                    ' saved.
                    GMapMain.Dispose()
                Case CloseReason.UserClosing

                    'close button clicked?
                    e.Cancel = True 'disable close function

                Case Else
                    'see other values up here for more stuff.
                    'closing this dialog?
                    'closing parent form ?
                    'closing windows?
                    'etc  
            End Select
        Catch ex As Exception
            ' Any failure here is logged, and the close goes on with whatever e.Cancel holds at
            ' that point.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmGisClientNew_FormClosing")
        End Try
    End Sub

    ''' <summary>
    ''' Flattens DataGridViewDisp into one text file: the cell values of a row each end with ",",
    ''' and each row ends with ";". For a row with cells "A123" and "30" this gives "A123,30,;". A
    ''' cell whose value is Nothing adds nothing, not even its comma.
    ''' </summary>
    Public Sub WriteLastPos()
        Try
            Dim lastPos As String = String.Empty
            For Each drv As DataGridViewRow In DataGridViewDisp.Rows

                For Each cell As DataGridViewCell In drv.Cells
                    If cell.Value IsNot Nothing Then
                        ' The cell value is converted to String by assignment, so non-string
                        ' values go through VB's conversion rules.
                        Dim vStr As String = cell.Value
                        ' ASCII commas and semicolons inside a value are swapped for their
                        ' full-width forms, so they cannot be taken for the field or row
                        ' separators.
                        vStr = vStr.Replace(",", "，")
                        vStr = vStr.Replace(";", "；")
                        lastPos &= vStr & ","
                    End If
                Next
                lastPos &= ";"

            Next
            ' With append False the file is replaced, not added to.
            My.Computer.FileSystem.WriteAllText(lastPosFile, lastPos, False)
        Catch ex As Exception
            SystemLogWrite(ex.Message & "WriteLastPos")

        End Try
    End Sub


    ''' <summary>
    ''' 初始化声音报警 图标
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub InitAlertLable()
        ' Lays the eight alert labels side by side on one row at y = 0, each lwidth pixels wide.
        ' With lwidth = 60 the left edges fall at 0, 60, 120 … 420, so the strip is 480 pixels
        ' wide. The panel they go into at load sizes itself to fit them.
        Try
            Dim lwidth As Integer = 60 '标签宽度
            Dim x As Integer
            Dim y As Integer = 00

            x = 0
            ' Each label gets its own colour and icon from the project resources, and FormatLable
            ' places it at the current x.
            FormatLable(LabelCutOff, x, y, Color.Red, lwidth, My.Resources.断电报警)

            x = x + lwidth
            FormatLable(LabelLongTimeStop, x, y, Color.Blue, lwidth, My.Resources.超时驾驶报警)

            x = x + lwidth
            FormatLable(LabelLowSpeed, x, y, Color.Brown, lwidth, My.Resources.怠速报警)

            x = x + lwidth
            FormatLable(LabelOverSpeed, x, y, Color.Green, lwidth, My.Resources.超速报警)


            x = x + lwidth
            FormatLable(LabelPathAway, x, y, Color.Cyan, lwidth, My.Resources.路线偏离报警)

            x = x + lwidth
            FormatLable(LabelPilaojiashi, x, y, Color.Black, lwidth, My.Resources.疲劳驾驶报警)

            x = x + lwidth
            FormatLable(LabelZoneIn, x, y, Color.Gray, lwidth, My.Resources.入区域报警)

            x = x + lwidth
            FormatLable(LabelZoneOut, x, y, Color.DarkCyan, lwidth, My.Resources.出区域报警)

        Catch ex As Exception
            SystemLogWrite("InitAlertLable" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 格式化每个标签 
    ''' </summary>
    ''' <param name="lb"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="color"></param>
    ''' <param name="lwidth"></param>
    ''' <remarks></remarks>
    Public Sub FormatLable(ByVal lb As Label, ByVal x As Integer, ByVal y As Integer, ByVal color As Color, ByVal lwidth As Integer, ByVal img As Image)
        ' Sets a label's starting text (preLabel followed by "无"), its icon, fixed size, font,
        ' colour and position, and attaches a balloon tooltip.
        Try
            With lb
                .Text = preLabel & "无"
                .Image = img

                .TextAlign = ContentAlignment.MiddleRight
                .ImageAlign = ContentAlignment.MiddleLeft

                ' AutoSize is turned off so that the fixed lwidth × 20 size holds and the x steps
                ' in InitAlertLable line up.
                .AutoSize = False
                .Size = New Size(lwidth, 20)
                .Font = New Font("宋体", 10, System.Drawing.FontStyle.Underline)
                .ForeColor = color
                .Location = New Point(x, y)

                ' A new ToolTip is created on every call. Its title and its text both come from
                ' ModuleLabelAlert.GetLabelAlertTips for this label.
                Dim tip As New ToolTip
                With tip
                    .ToolTipTitle = ModuleLabelAlert.GetLabelAlertTips(lb)
                    .ToolTipIcon = ToolTipIcon.Info
                    .UseFading = True
                    .UseAnimation = True
                    .IsBalloon = True
                    .SetToolTip(lb, ModuleLabelAlert.GetLabelAlertTips(lb))
                End With
            End With

        Catch ex As Exception
            SystemLogWrite("FormatLable" & ex.Message)
        End Try
    End Sub

    Private Sub FrmGisClientNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' The batch refresher is built from the two refresh-time settings before anything else
            ' reads it.
            BatchRecRefresh = New ClassBatchRecRefresh(My.Settings.appSingleRefreshTime, My.Settings.appTotalRefreshTime)
            CheckBoxShowPopupPhoto.Checked = My.Settings.appIsPopupPhoto

            With autoTakeScreen
                ' The setting is in minutes and the timer wants milliseconds: 5 minutes gives 5 ×
                ' 60 × 1000 = 300000. The timer is only started when automatic screenshots are
                ' enabled.
                .Interval = My.Settings.appAutoTakeScreenInterval * 60 * 1000
                If My.Settings.appAutoTakeScreen Then
                    .Start()
                End If
            End With

            With TimerForAlert
                ' The alert timer runs every 10 seconds from load onwards.
                .Interval = 10000
                .Start()
            End With

            ' The alert-point toolbar button is usable only when the logged-in user has BatchAlert
            ' rights.
            Me.ToolStripButtonAlertPoint.Enabled = FrmMain.UserInfo.BatchAlert
            advString = My.Settings.appAdvStr
            timerScroll.Start()
            With Me.ToolStripDropDownButtonMessage
                .TextAlign = ContentAlignment.MiddleRight
                ' Graphics from the status strip measure the width in pixels of one "A" in the
                ' message button's font, and the result is kept in messageStep.
                Dim g As Graphics = StatusStrip1.CreateGraphics
                messageStep = g.MeasureString("A", .Font).Width
            End With

            With DataGridViewDisp
                .Columns("colInterval").HeaderText = My.Settings.appIntervalHeader
            End With

            ' Reads back the file that WriteLastPos saved when the MDI parent last closed.
            monitorManager.ReadAllLastPos(lastPosFile)

            ' The labels must be positioned by InitAlertLable before they are added to the panel
            ' below.
            InitAlertLable()
            With pAlertPanel
                ' The panel starts at 1 × 1 and, with AutoSize on, grows to fit the eight labels.
                .Height = 1
                .Width = 1
                .AutoSize = True
                .BackColor = Color.LightBlue
                .ForeColor = Color.LightBlue
                .Controls.Add(LabelCutOff)
                .Controls.Add(LabelLongTimeStop)
                .Controls.Add(LabelLowSpeed)
                .Controls.Add(LabelOverSpeed)
                .Controls.Add(LabelPathAway)
                .Controls.Add(LabelPilaojiashi)
                .Controls.Add(LabelZoneIn)
                .Controls.Add(LabelZoneOut)
            End With
            GroupBoxMonitor.Controls.Add(pAlertPanel)

            'GridSettings
            With DataGridViewDisp
                ' Each grid column's visibility comes from its own boolean setting.
                .Columns("colAngle").Visible = My.Settings.appcolAngleShow
                .Columns("ColAreaName").Visible = My.Settings.appColAreaNameShow
                .Columns("colInterval").Visible = My.Settings.appcolIntervalShow
                .Columns("colIsOnline").Visible = My.Settings.appcolIsOnlineShow
                .Columns("colIsValide").Visible = My.Settings.appcolIsValideShow
                .Columns("colLatitude").Visible = My.Settings.appcolLatitudeShow
                .Columns("colLongtitude").Visible = My.Settings.appcolLongtitudeShow
                .Columns("ColumnIsLoadOn").Visible = My.Settings.appColumnIsLoadOnShow
                .Columns("ColumnOther").Visible = My.Settings.appColumnOtherShow
                .Columns("ColumnTerminalID").Visible = My.Settings.appColumnTerminalIDShow
            End With

            LabelVehicle.Text = [Enum].GetName(GetType(ComboxDisplayTypeCn), ComboxDisplayTypeCn.车牌号)
            oilPercent = My.Settings.appOilPercent
            DataGridViewDisp.Columns("ColumnIsLoadOn").HeaderText = My.Settings.appLoadOnHeader

            Me.showDailyReport = My.Settings.appShowDailyReport
            showDetails = My.Settings.appShowDetails


            ' Map set-up has its own Try, so a failure in InitGmap or ConnectForAddr is logged and
            ' the rest of the load still runs.
            Try
                InitGmap(GMapMain, isGoogleSateMap)
                ' The map selector shows the name of the provider that InitGmap chose.
                Me.ComboBoxItemMapSelect.Text = Me.GMapMain.MapProvider.Name

                ConnectForAddr()
            Catch ex As Exception
                SystemLogWrite(ex.Message)
            End Try


            advString = My.Settings.appAdvStr


            Me.Text = GetDisplayTitle()

            Me.DataGridViewDisp.TopLeftHeaderCell.Value = "序号"

            'ColorSetting
            DataGridViewDisp.ForeColor = System.Drawing.Color.Black
            DataGridViewAlertMsg.ForeColor = System.Drawing.Color.Black
            DataGridViewBaoYang.ForeColor = System.Drawing.Color.Black
            DataGridViewCmdLogList.ForeColor = System.Drawing.Color.Black
            DataGridViewDriverWorkLog.ForeColor = System.Drawing.Color.Black
            DataGridViewFocusOne.ForeColor = System.Drawing.Color.Black
            DataGridViewMsgList.ForeColor = System.Drawing.Color.Black
            DataGridViewOffline.ForeColor = System.Drawing.Color.Black
            DataGridViewOfflineReport.ForeColor = System.Drawing.Color.Black
            DataGridViewSystemLog.ForeColor = System.Drawing.Color.Black

            ' vArray is emptied before the overlays are created.
            vArray.Clear()

            ' The overlays are created only after InitGmap has prepared GMapMain. lyrTemp holds
            ' distance measurements, myTempPointLyr holds drawn objects, searchLyr holds search
            ' results, and lyrMyLayer holds the markers that RemoveMarker looks up.
            CreateDistanceLyr(GMapMain, lyrTemp)
            CreateTempLyr(GMapMain, myTempPointLyr)

            CreateSearchLyr(GMapMain, searchLyr)
            CreateAnimationLyr(GMapMain, lyrMyLayer)

            Me.ViewListInit()
            Me.GMapMain.Cursor = Cursors.Arrow
            Me.GMapMain.CursorBefore = Cursors.Arrow
            ' The address-tips client is built from the key stored in the INI file.
            gaodeAddrManager = New ClassGaoDeTipsApi(iniManager.ReadIniValue(ClassIniManager.EnumINI.appGaodeKey))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GISClientNewLoad")
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the saved-view list from viewListFile, which holds entries "name,zoom,x,y"
    ''' separated by ";". For "Home,12,116.4,39.9;" the split gives "Home,12,116.4,39.9" and then an
    ''' empty entry; the first becomes a view, and the empty one ends the sub.
    ''' </summary>
    Public Sub ViewListInit()
        Try
            ' The combo box is cleared first, but viewList is cleared only once the file has
            ' turned out to hold text. When the file is missing or empty, viewList keeps its old
            ' items.
            Me.ComboBoxViewList.Items.Clear()
            If My.Computer.FileSystem.FileExists(viewListFile) Then
                Dim str As String = My.Computer.FileSystem.ReadAllText(viewListFile)
                If str.Length = 0 Then Exit Sub
                Dim strs() As String = str.Split(";"c)
                If strs.Length = 0 Then Exit Sub
                Me.viewList.Clear()
                For Each item As String In strs
                    Dim elements() As String = item.Split(","c)
                    ' Reading stops at the first entry whose name is empty, so no later entries
                    ' are read.
                    If elements.Length = 0 Then Exit Sub
                    If elements(0).Length = 0 Then Exit Sub
                    Dim v As New ViewList
                    With v
                        .ViewName = elements(0)
                        ' The numbers are parsed with provider, not the current culture. An entry
                        ' with fewer than four fields raises an exception, which is logged, and
                        ' the views added before it are kept.
                        .Zoom = Convert.ToDouble(elements(1), provider)
                        .X = Convert.ToDouble(elements(2), provider)
                        .Y = Convert.ToDouble(elements(3), provider)

                        viewList.Add(v)

                        ' A duplicate name is added to viewList again but shows only once in the
                        ' combo box.
                        If Not Me.ComboBoxViewList.Items.Contains(.ViewName) Then
                            Me.ComboBoxViewList.Items.Add(.ViewName)
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ViewListInit")
        End Try

    End Sub

    Private Sub ToolStripButtonZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomIn.Click
        ZoomInCursor(Me.GMapMain)
    End Sub

    Private Sub ToolStripButtonZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomOut.Click
        ZoomOutCursor(Me.GMapMain)
    End Sub

    Private Sub ToolStripButtonPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPan.Click
        Pan(Me.GMapMain)
    End Sub


    Private Sub ToolStripButtonArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonArrow.Click
        Arrow()
    End Sub
    Public Sub Arrow()
        ' Only switches the map's cursor mode back to plain arrow.
        ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.Arrow)
    End Sub

    Private Sub ToolStripButtonAddLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddLine.Click
        AddLine()
    End Sub

    ''' <summary>
    ''' Makes sure the temporary overlay exists, asks for a line name, width and colour, and on OK
    ''' stores them in shared fields and switches the map to AddLine mode. Cancelling leaves the
    ''' cursor mode as it was.
    ''' </summary>
    Public Sub AddLine()
        Try
            CreateTempLyr(GMapMain, myTempPointLyr)

            Dim d As New DialogSelectColorWidth
            Dim dr As DialogResult

            dr = d.ShowDialog()
            If dr = DialogResult.OK Then
                ' These three fields are also filled by the zone tool, so the most recent dialog
                ' decides what they hold.
                myAddLineName = d.LineName
                myAddLineWith = d.UWidth
                myAddLineColor = d.UColor

                ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.AddLine)
                Exit Sub
            Else
                Exit Sub
            End If

            ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.None)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddLine")
        End Try
    End Sub

    Private Sub ToolStripButtonAddPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddPoint.Click
        AddPoint()
    End Sub
    ''' <summary>
    ''' Asks for a place name and switches to AddPoint mode only if the name is not blank. InputBox
    ''' returns an empty string on cancel, so cancel and blank input both leave before the mode
    ''' changes.
    ''' </summary>
    Public Sub AddPoint()
        Try
            CreateTempLyr(GMapMain, myTempPointLyr)
            ' The place name is kept in myAddLineName, the same field the line and zone tools use.
            myAddLineName = InputBox("请输入地名", "", "")

            If Trim(myAddLineName).Length = 0 Then
                Exit Sub
            End If

            ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.AddPoint)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddPoint")
        End Try

    End Sub


    ''' <summary>
    ''' Sets AddCustom mode straight away, with no prompt, after making sure the temporary overlay
    ''' exists.
    ''' </summary>
    Public Sub AddInfoPoint()

        Try
            CreateTempLyr(GMapMain, myTempPointLyr)

            ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.AddCustom)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddInfoPoint")
        End Try


    End Sub

    Private Sub ToolStripButtonDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDistance.Click
        Distance()
    End Sub

    ''' <summary>测距: the last measured line and its length are cleared, and the next click starts a new line.</summary>
    Public Sub Distance()
        ' The status bar shows the text that DoDistanceCal returns for the points in tempPts on
        ' the distance overlay that was created at load.
        ToolStripStatusLabelDistance.Text = DoDistanceCal(GMapMain, tempPts, lyrTemp)
        DisDistance(GMapMain)
    End Sub

    Private Sub ToolStripButtonLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddText()
    End Sub

    Public Sub AddText()
    End Sub

    Private Sub ToolStripButtonLayerControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowMapDialog()
    End Sub

    Public Sub ShowMapDialog()

    End Sub

    Private Sub ToolStripButtonExportMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonExportMap.Click
        ExportMap()
    End Sub

    Public Sub ExportMap()
        Try
            ' The image is captured before the save dialog opens, so it shows the map as it was
            ' when the button was clicked. Cancel leaves without writing a file.
            Dim img As Image = GMapMain.ToImage
            SaveFileDialog.AddExtension = True
            SaveFileDialog.DefaultExt = "*.png"
            SaveFileDialog.Filter = "PNG文件|*.PNG"
            If SaveFileDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
            Dim fn As String = SaveFileDialog.FileName
            img.Save(fn)


        Catch ex As Exception
            SystemLogWrite(ex.Message & "ExportMap")
        End Try
    End Sub

    Private Sub ToolStripButtonPrintMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrintMap.Click
        PrintMap()
    End Sub

    ''' <summary>
    ''' Saves the map as a bitmap in the temp folder and opens it with the program Windows
    ''' associates with .bmp files.
    ''' </summary>
    Public Sub PrintMap()
        Try

            With My.Computer.FileSystem
                ' The file name is a timestamp to the second, so two clicks within the same second
                ' use the same file name.
                Dim bmp As String = IO.Path.Combine(.SpecialDirectories.Temp, Now.ToString("yyyyMMddHHmmss") & ".bmp")
                GMapMain.ToImage.Save(bmp)
                Process.Start(bmp)
            End With

        Catch ex As Exception
            ' Unlike the other tools, an error here is shown to the user rather than written to
            ' the log.
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetDisplayTitle)
        End Try
    End Sub

    Private Sub ToolStripButtonSelectTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelectTool.Click
        SelectTool()
    End Sub


    ''' <summary>
    ''' Only makes sure the temporary overlay exists and does not change the cursor mode.
    ''' </summary>
    Public Sub SelectTool()
        CreateTempLyr(GMapMain, myTempPointLyr)
    End Sub


    ''' <summary>
    ''' Passes a vehicle's data to the open single-vehicle window whose Tag equals its vehicle
    ''' number. Only the first matching window gets it, and nothing happens when none matches.
    ''' </summary>
    Public Sub DoSingleMonitor(ByVal v As ClassVehicleInfo, ByVal sm As ClassSendMsg)
        Try
            For Each a As FormSingleMonitor In singleMonitorId
                If a.Tag = v.VehicleNO Then
                    a.DoRecStr(v, sm)
                    Exit For
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DoSingleMonitor")
        End Try

    End Sub

    Public Sub RemoveMarker(ByVal vno As String)
        Try
            ' Looks the vehicle's marker up in the animation overlay and removes it if one is
            ' found; an unknown vehicle number changes nothing.
            Dim mkGoogle As GMarkerGoogle = Functions.GetGMarkerIndex(vno, lyrMyLayer)
            If mkGoogle IsNot Nothing Then
                lyrMyLayer.Markers.Remove(mkGoogle)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveMarker")
        End Try

    End Sub

#Region "地图切换"

    Private Sub 平面ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 平面ToolStripMenuItem.Click
        ' Each menu item passes a provider and its name to Functions.ResetMap together with
        ' isGoogleSateMap.
        Functions.ResetMap("QQMap", GMapProviders.QQMap, Me.GMapMain, isGoogleSateMap)
    End Sub

    Private Sub 地形图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 地形图ToolStripMenuItem.Click
        Functions.ResetMap("QQTerrainMap", GMapProviders.QQTerrainMap, Me.GMapMain, isGoogleSateMap)
    End Sub

    Private Sub 道路图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 道路图ToolStripMenuItem.Click
        Functions.ResetMap("TianDiTuMap", GMapProviders.TianDiTuMap, Me.GMapMain, isGoogleSateMap)
    End Sub

    Private Sub 卫星图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 卫星图ToolStripMenuItem.Click
        Functions.ResetMap("TianDiTuSateMap", GMapProviders.TianDiTuSateMap, Me.GMapMain, isGoogleSateMap)
    End Sub

    ''' <summary>The map chosen by its provider's name.</summary>
    Private Sub ComboBoxItemMapSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxItemMapSelect.SelectedIndexChanged
        ' Scans all known providers for the one whose name equals the combo text. When no name
        ' matches, the map stays as it is.
        For Each p As GMapProvider In GMapProviders.List
            If p.Name = ComboBoxItemMapSelect.Text Then
                Functions.ResetMap(p.Name, p, Me.GMapMain, isGoogleSateMap)
                Exit For
            End If
        Next
    End Sub

    Private Sub 清除地图缓存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清除地图缓存ToolStripMenuItem.Click
        Try
            ' Deletes tiles cached before now, with no type given, and then reloads the map so the
            ' tiles are fetched again. The number of deleted tiles is logged.
            Dim count As Integer = GMapMain.Manager.PrimaryCache.DeleteOlderThan(Now, Nothing)
            GMapMain.ReloadMap()
            SystemLogWrite("清除地图缓存:" & count)
        Catch ex As Exception
            SystemLogWrite("清除地图缓存:" & ex.Message)
        End Try
    End Sub
#End Region

#Region "地图工具"

    ''' <summary>The map fills the screen: the main window loses its frame and is maximised, or gets them back.</summary>
    Private Sub ToolStripButtonFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFullScreen.Click
        ' The main window's border style is the state flag here: None means full screen is on, so
        ' a click restores the sizable frame and normal size.
        With FrmMain
            If .FormBorderStyle = FormBorderStyle.None Then
                .FormBorderStyle = FormBorderStyle.Sizable
                .WindowState = FormWindowState.Normal
            Else
                .FormBorderStyle = FormBorderStyle.None
                .WindowState = FormWindowState.Maximized
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemSearchVehicle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSearchVehicle.Click
        ' Both search items share SearchRect and differ only in the cursor mode they ask for.
        SearchRect(EnumCursorType.SearchRect)
    End Sub

    Private Sub ToolStripMenuItemPassHere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPassHere.Click
        SearchRect(EnumCursorType.SearchPasshere)
    End Sub

    ''' <summary>
    ''' Works like AddLine, but on OK it switches to AddZone mode. Cancel leaves before any field or
    ''' mode changes.
    ''' </summary>
    Private Sub ToolStripButtonAddZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddZone.Click
        Try
            CreateTempLyr(GMapMain, myTempPointLyr)
            Dim d As New DialogSelectColorWidth
            If d.ShowDialog() <> DialogResult.OK Then Exit Sub
            myAddLineName = d.LineName
            myAddLineWith = d.UWidth
            myAddLineColor = d.UColor
            ModuleCursor.SetCursor(Me.GMapMain, EnumCursorType.AddZone)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddZone")
        End Try
    End Sub

    ''' <summary>Hides every line of the map's own layer, or shows them again.</summary>
    Private Sub ToolStripButtonHideLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHideLine.Click
        ' The button's Checked state is toggled by hand and means "hidden". The first click checks
        ' it and hides the lines, and the next click shows them again.
        ToolStripButtonHideLine.Checked = Not ToolStripButtonHideLine.Checked
        SetRoutesVisible(Not ToolStripButtonHideLine.Checked)
    End Sub

    Private Sub ToolStripButtonHideRegion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHideRegion.Click
        ToolStripButtonHideRegion.Checked = Not ToolStripButtonHideRegion.Checked
        SetPolygonsVisible(Not ToolStripButtonHideRegion.Checked)
    End Sub

    Private Sub ToolStripMenuItemDisplayAllRoute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDisplayAllRoute.Click
        SetRoutesVisible(True)
    End Sub

    Private Sub ToolStripMenuItemHideAllRouts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideAllRouts.Click
        SetRoutesVisible(False)
    End Sub

    Private Sub ToolStripMenuItemDisplayAllRegion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDisplayAllRegion.Click
        SetPolygonsVisible(True)
    End Sub

    Private Sub ToolStripMenuItemHideAllRegions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideAllRegions.Click
        SetPolygonsVisible(False)
    End Sub

    Private Sub ToolStripMenuItemDisplayAllPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDisplayAllPoint.Click
        SetMarkersVisible(True)
    End Sub

    Private Sub ToolStripMenuItemHideAllPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideAllPoints.Click
        SetMarkersVisible(False)
    End Sub

    ''' <summary>
    ''' These three helpers act only on the temporary overlay and do nothing before it has been
    ''' created.
    ''' </summary>
    Private Sub SetRoutesVisible(ByVal visible As Boolean)
        If myTempPointLyr Is Nothing Then Exit Sub
        For Each r As GMapRoute In myTempPointLyr.Routes
            r.IsVisible = visible
        Next
    End Sub

    Private Sub SetPolygonsVisible(ByVal visible As Boolean)
        If myTempPointLyr Is Nothing Then Exit Sub
        For Each p As GMapPolygon In myTempPointLyr.Polygons
            p.IsVisible = visible
        Next
    End Sub

    Private Sub SetMarkersVisible(ByVal visible As Boolean)
        If myTempPointLyr Is Nothing Then Exit Sub
        For Each m As GMapMarker In myTempPointLyr.Markers
            m.IsVisible = visible
        Next
    End Sub

    Private Sub ToolStripMenuItemHidePoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHidePoint.Click
        ' Hides the object under the mouse only when it is a marker; lines and zones are left
        ' alone.
        If TypeOf currentEnterObject Is GMapMarker Then CType(currentEnterObject, GMapMarker).IsVisible = False
    End Sub

    ''' <summary>Takes the point, line or zone under the mouse off the map.</summary>
    Private Sub ToolStripMenuItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDelete.Click
        ' currentEnterObject is tested against each map-object type and removed from the matching
        ' collection. It is then cleared, so a second click has nothing to delete.
        If myTempPointLyr Is Nothing OrElse currentEnterObject Is Nothing Then Exit Sub
        If TypeOf currentEnterObject Is GMapMarker Then myTempPointLyr.Markers.Remove(CType(currentEnterObject, GMapMarker))
        If TypeOf currentEnterObject Is GMapRoute Then myTempPointLyr.Routes.Remove(CType(currentEnterObject, GMapRoute))
        If TypeOf currentEnterObject Is GMapPolygon Then myTempPointLyr.Polygons.Remove(CType(currentEnterObject, GMapPolygon))
        currentEnterObject = Nothing
    End Sub

    ''' <summary>Marks the places of the listed alerts on the map, or takes the marks away.</summary>
    Private Sub ToolStripButtonAlertPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAlertPoint.Click
        CreateTempLyr(GMapMain, myTempPointLyr)
        ' Works as a toggle through the "alertPoint" tag. If any tagged marks exist, removing them
        ' is the whole action. Otherwise one red mark is added per alert row. CStr of a missing
        ' tag gives an empty string, so untagged markers are never removed here.
        Dim marks As List(Of GMapMarker) = myTempPointLyr.Markers.Where(Function(m) CStr(m.Tag) = "alertPoint").ToList()
        For Each m As GMapMarker In marks
            myTempPointLyr.Markers.Remove(m)
        Next
        If marks.Count > 0 Then Exit Sub
        For Each r As DataGridViewRow In DataGridViewAlertMsg.Rows
            Dim lng As Double, lat As Double
            ' Column 3 holds the longitude and column 4 the latitude. Rows where either does not
            ' parse are skipped. With three valid rows, the first click adds three marks and the
            ' second removes them.
            If Double.TryParse(CStr(r.Cells(3).Value), lng) AndAlso Double.TryParse(CStr(r.Cells(4).Value), lat) Then
                Dim m As New GMarkerGoogle(New PointLatLng(lat, lng), GMarkerGoogleType.red_small)
                ' The tooltip joins the first two cells of the row.
                m.ToolTipText = r.Cells(0).Value & " " & r.Cells(1).Value
                m.Tag = "alertPoint"
                myTempPointLyr.Markers.Add(m)
            End If
        Next
    End Sub

    ''' <summary>Searches the place typed in the search box, as Enter in it does.</summary>
    Private Sub ButtonItemSearchPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSearchPoint.Click
        ' Calls the search box's KeyDown handler directly with a made-up Enter key, so both paths
        ' run the same search.
        ToolStripTextBoxSearch_KeyDown(ToolStripTextBoxSearch, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>Centres the map on the position typed in (定位), marks it and asks its address on the address link.</summary>
    Private Sub ButtonManualSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonManualSearch.Click
        Dim lng As Double, lat As Double
        ' Both fields must parse as numbers in the current culture, with longitude within ±180 and
        ' latitude within ±90; anything else shows an error and stops.
        If Not Double.TryParse(Trim(TextBoxLng.Text), lng) OrElse Not Double.TryParse(Trim(TextBoxLat.Text), lat) OrElse Math.Abs(lng) > 180 OrElse Math.Abs(lat) > 90 Then
            MsgBox("经纬度错误", MsgBoxStyle.Critical, GetDisplayTitle())
            Exit Sub
        End If
        ' Shows the position to five decimals, longitude first: 116.39 and 39.9 give
        ' "116.39000,39.90000".
        LabelRetAddr.Text = String.Format("{0:f5},{1:f5}", lng, lat)
        ' PointLatLng takes latitude first, the reverse of the label's order. The label text and
        ' the point are passed together as one object array.
        CreateSearchAddr(New Object() {LabelRetAddr.Text, New PointLatLng(lat, lng)})
        ' The address request is tagged as a manual fix, with -1 as its last argument.
        AskAddr(lng, lat, EnumAddrReqCmdSrc.手动定位, -1)
    End Sub
#End Region
End Class
