Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Convert
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary
Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking
Imports MQTTnet
Imports Serilog

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent
    Private Sub FrmGisClientNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            BatchRecRefresh = New ClassBatchRecRefresh(My.Settings.appSingleRefreshTime, My.Settings.appTotalRefreshTime)
            Me.CheckBoxShowPopupPhoto.Checked = My.Settings.appIsPopupPhoto

            With Me.autoTakeScreen
                ' The setting is in minutes: 5 gives 300000 ms. The value must be at least 1, or
                ' the Interval setter throws and the outer Catch skips the rest of the load.
                .Interval = My.Settings.appAutoTakeScreenInterval * 60 * 1000
                If My.Settings.appAutoTakeScreen Then
                    .Start()
                End If
            End With

            With Me.TimerForAlert
                ' Alert check every 10 seconds.
                .Interval = 10000
                .Start()
            End With

            ' The button follows the user's BatchAlert permission.
            Me.ToolStripButtonAlertPoint.Enabled = UserInfo.BatchAlert
            advString = My.Settings.appAdvStr

            With Me.ToolStripDropDownButtonMessage
                .TextAlign = ContentAlignment.MiddleRight
                Dim g As Graphics = Me.StatusStrip1.CreateGraphics
                ' Holds the pixel width of one character in the status strip font.
                messageStep = g.MeasureString("A", .Font).Width
            End With

            Me.DataGridViewDisp.Columns("colInterval").HeaderText = My.Settings.appIntervalHeader
            monitorManager.ReadAllLastPos(lastPosFile)

            InitAlertLable()

            ' A 1x1 size with AutoSize lets the panel grow to fit the alert labels added below.
            With Me.pAlertPanel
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

            Me.GroupBoxMonitor.Controls.Add(pAlertPanel)

            With Me.DataGridViewDisp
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

            Me.LabelVehicle.Text = [Enum].GetName(GetType(PublicClass.ComboxDisplayTypeCn), PublicClass.ComboxDisplayTypeCn.车牌号)
            oilPercent = My.Settings.appOilPercent
            Me.DataGridViewDisp.Columns("ColumnIsLoadOn").HeaderText = My.Settings.appLoadOnHeader

            showDailyReport = My.Settings.appShowDailyReport
            showDetails = My.Settings.appShowDetails

            ' A map failure is only logged here, so the grid and layers are still set up.
            Try
                InitGmap(GMapMain, isGoogleSateMap)
                Me.ComboBoxItemMapSelect.Text = GMapMain.MapProvider.Name
            Catch ex As Exception
                SystemLogWrite(ex.Message)
            End Try

            advString = My.Settings.appAdvStr
            Me.Text = appDisplayTitle
            Me.DataGridViewDisp.TopLeftHeaderCell.Value = "序号"
            Me.DataGridViewDisp.ForeColor = Color.Black
            Me.DataGridViewAlertMsg.ForeColor = Color.Black
            Me.DataGridViewBaoYang.ForeColor = Color.Black
            Me.DataGridViewCmdLogList.ForeColor = Color.Black
            Me.DataGridViewDriverWorkLog.ForeColor = Color.Black
            Me.DataGridViewFocusOne.ForeColor = Color.Black
            Me.DataGridViewMsgList.ForeColor = Color.Black
            Me.DataGridViewOffline.ForeColor = Color.Black
            Me.DataGridViewOfflineReport.ForeColor = Color.Black
            Me.DataGridViewSystemLog.ForeColor = Color.Black
            Call vArray.Clear()
            ''--------------------创建Gmap临时图层------------------------------
            CreateDistanceLyr(GMapMain, lyrTemp)

            ' The working layers need GMapMain initialised first.
            CreateTempLyr(GMapMain, myTempPointLyr)

            CreateSearchLyr(GMapMain, searchLyr)

            CreateAnimationLyr(GMapMain, lyrMyLayer)

            ViewListInit()

            ' Both cursors are set so the saved previous cursor matches the current one.
            GMapMain.Cursor = Cursors.Arrow
            GMapMain.CursorBefore = Cursors.Arrow

            gaodeAddrManager = New NetLibrary.GaoDe.ClassGaoDeTipsApi(appGaodeKey)

        Catch ex As Exception
            ' Any failure above is logged as Critical and skips the remaining load steps.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GISClientNewLoad")
        End Try
    End Sub

    Public Sub ViewListInit()
        Try
            Me.ComboBoxViewList.Items.Clear()

            If My.Computer.FileSystem.FileExists(viewListFile) Then

                Dim t As String = My.Computer.FileSystem.ReadAllText(viewListFile)

                If t.Length = 0 Then
                    Exit Sub
                End If

                Dim v() As String = t.Split(";")

                If v.Length = 0 Then
                    Exit Sub
                End If
                ' viewList is cleared only once the file has content. A missing or empty file
                ' clears the combo but keeps the old views.
                viewList.Clear()
                For Each [each] As String In v
                    Dim s() As String = [each].Split(",")

                    If s.Length = 0 Then
                        Exit Sub
                    End If

                    ' An empty name ends the whole read. A trailing ";" makes an empty last entry
                    ' that stops the loop this way. Entries before it are kept.
                    If s(0).Length = 0 Then
                        Exit Sub
                    End If

                    Dim temp As New PublicClass.ViewList
                    With temp
                        .ViewName = s(0)
                        ' The format is "name,zoom,x,y" with entries separated by ";", for example
                        ' "A,12,1.5,2.5". Parsing uses provider, not the current culture. A
                        ' missing field throws, and the views read so far stay in viewList.
                        .Zoom = Convert.ToDouble(s(1), provider)
                        .X = Convert.ToDouble(s(2), provider)
                        .Y = Convert.ToDouble(s(3), provider)
                        viewList.Add(temp)
                        ' A duplicate name adds a second viewList entry but only one combo item.
                        If Not Me.ComboBoxViewList.Items.Contains(.ViewName) Then
                            Me.ComboBoxViewList.Items.Add(.ViewName)
                        End If
                    End With
                Next



            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ViewListInit")
        End Try
    End Sub

    Private Sub ToolStripButtonZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomIn.Click
        ZoomInCursor(GMapMain)
    End Sub

    Private Sub ToolStripButtonZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomOut.Click
        ZoomOutCursor(GMapMain)
    End Sub

    Private Sub ToolStripButtonPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPan.Click
        Pan(GMapMain)
    End Sub

    Private Sub ToolStripButtonArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonArrow.Click
        Arrow()
    End Sub

    Public Sub Arrow()
        SetCursor(GMapMain, EnumCursorType.Arrow)
    End Sub

    Private Sub ToolStripButtonAddLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddLine.Click
        AddLine()
    End Sub

    Public Sub AddLine()
        Try
            Call CreateTempLyr(GMapMain, myTempPointLyr)
            Dim f As New DialogSelectColorWidth
            Dim dr As DialogResult = f.ShowDialog()
            ' The line name, width and colour are stored only on OK.
            If dr = DialogResult.OK Then
                myAddLineName = f.LineName
                myAddLineWith = f.UWidth
                myAddLineColor = f.UColor
                SetCursor(GMapMain, EnumCursorType.LineDraw)
            Else
                Exit Sub
            End If
            SetCursor(GMapMain, EnumCursorType.Normal)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddLine")
        End Try
    End Sub

    Private Sub ToolStripButtonAddPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAddPoint.Click
        AddPoint()
    End Sub

    Public Sub AddPoint()
        Try
            Call CreateTempLyr(GMapMain, myTempPointLyr)
            myAddLineName = InputBox("请输入地名")
            ' InputBox returns an empty string on Cancel, so Cancel and a blank name both leave
            ' the cursor unchanged.
            If Trim(myAddLineName).Length = 0 Then
                Exit Sub
            End If
            SetCursor(GMapMain, EnumCursorType.Star)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddPoint")
        End Try
    End Sub

    Public Sub AddInfoPoint()
        Try
            Call CreateTempLyr(GMapMain, myTempPointLyr)
            SetCursor(GMapMain, EnumCursorType.Information)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddInfoPoint")
        End Try
    End Sub

    Private Sub ToolStripButtonDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDistance.Click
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
            Dim bmap As System.Drawing.Image
            Dim sfile As String
            bmap = GMapMain.ToImage
            With SaveFileDialog
                .AddExtension = True
                .DefaultExt = "*.png"
                .Filter = "PNG文件|*.PNG"
            End With
            ' The image is captured before the dialog. Cancel discards it without saving.
            If SaveFileDialog.ShowDialog = DialogResult.Cancel Then Exit Sub
            sfile = SaveFileDialog.FileName
            bmap.Save(sfile)
        Catch ex As Exception
            SystemLogWrite(ex.Message & "ExportMap")
        End Try
    End Sub

    Private Sub ToolStripButtonPrintMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrintMap.Click
        PrintMap()
    End Sub

    Public Sub PrintMap()
        Try
            Dim tempfile As String
            With My.Computer.FileSystem
                ' The timestamp gives a new file per second. Two prints in the same second reuse
                ' the name.
                tempfile = .SpecialDirectories.Temp & Now.ToString("yyyyMMddHHmmss") & ".bmp"
                GMapMain.ToImage.Save(tempfile)
                ' Opens the image with the program associated with .bmp files.
                System.Diagnostics.Process.Start(tempfile)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub

    Private Sub ToolStripButtonSelectTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSelectTool.Click
        SelectTool()
    End Sub

    Public Sub SelectTool()
        CreateTempLyr(GMapMain, myTempPointLyr)
    End Sub

    Public Sub DoSingleMonitor(v As ClassVehicleInfo, sm As ClassSendMsg)
        Try
            ' The monitor window is matched on Tag against VehicleNO, and only the first match
            ' receives the message.
            For Each temp As FormSingleMonitor In singleMonitorId
                If temp.Tag = v.VehicleNO Then
                    temp.DoRecStr(v, sm)
                    Exit For
                End If
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "DoSingleMonitor")
        End Try
    End Sub


    Public Sub RemoveMarker(vno As String)
        Try
            ' An unknown vehicle number is ignored.
            Dim gm As GMap.NET.WindowsForms.Markers.GMarkerGoogle = GetGMarkerIndex(vno, lyrMyLayer)
            If gm Is Nothing Then
                Exit Sub
            End If
            lyrMyLayer.Markers.Remove(gm)

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveMarker")
        End Try
    End Sub

    ''' <summary>
    ''' The oilPercent parameter shadows the field of the same name. The shown caller passes the
    ''' field.
    ''' </summary>
    Public Function GetExtendDisplay(sm As ClassSendMsg, oilPercent As Boolean, vi As ClassVehicleInfo) As String
        Try
            ' CLng rounds the distance before the integer division, so metres become whole
            ' kilometres: 12345 gives 12.
            Dim MyRecDistance As ULong = CLng(sm.Distance) \ 1000
            ' If altitude is fractional, the \ operator first rounds it to a whole number (ties to
            ' even, 12.5 becomes 12) and does not truncate.
            Dim MyRecAltitude As Integer = sm.altitude \ 1

            ' Int floors toward negative infinity, so 23.456 gives 23.45 but -3.456 gives -3.46.
            Dim myRectemp As Double = Int(sm.temp * 100) / 100
            ' The voltage is read as a fraction and shown as a percent with two decimals: 0.8765
            ' gives 87.65.
            Dim myRecVoltage As Double = Int(sm.voltage * 10000) / 100
            Dim MyRecOil As Double
            If oilPercent Then
                MyRecOil = Int(sm.Oil * 10000) / 100
            Else
                If IsNumeric(sm.Oil) Then
                    ' Without percent mode, the oil fraction is multiplied by the tank size: 0.5
                    ' with fullCostOil 60 gives 30.00 litres. A non-numeric value leaves it at 0.
                    MyRecOil = CDbl((sm.Oil * CSng(vi.fullCostOil)).ToString("f2"))
                End If

            End If

            Dim sShow As String = String.Empty
            If colDistanceEnable Then
                sShow = sShow & String.Format("里程:{0}KM ", MyRecDistance)
            End If
            If colOilEnable Then
                If oilPercent Then
                    sShow = sShow & String.Format("油量:{0}% ", MyRecOil.ToString("f2")) + vbCrLf
                Else
                    sShow = sShow & String.Format("油量:{0}升 ", MyRecOil.ToString("f2")) + vbCrLf
                End If
            End If

            If colAltitudeEnable Then
                sShow = sShow & Functions.GetAltitudeDisplay(String.Format("海拔:{0}米 ", MyRecAltitude), MyRecAltitude, True, appUserConfigAltitudeEnabled, appUserConfigAltitudeTrueStr, appUserConfigAltitudeZeroStr, appUserConfigAltitudeFalseStr, appUserConfigAltitudeHeaderStr)
            End If
            If colTempEnable Then
                sShow = sShow & String.Format("温度:{0}度 ", myRectemp.ToString("f2"))
            End If

            If colVoltageEnable Then
                sShow = sShow & Functions.GetVoltageDisplay(String.Format("电量:{0}% ", myRecVoltage.ToString("f2")), myRecVoltage, True, appUserConfigVoltageEnable, appUserConfigVoltageTrue, appUserConfigVoltageZero, appUserConfigVoltageFalse, appUserConfigVoltageHeader) + vbCrLf
            End If

            If colPresureEnable Then
                sShow = sShow & String.Format(" 压力:{0}", sm.presure)
            End If

            If colWeightEnable Then
                sShow = sShow & String.Format(" 重量:{0}", sm.weight)
            End If

            ' Acceleration is appended on every call, whatever the column flags say.
            sShow = sShow & String.Format("纵向加速度:{0}G 横向加速度:{1}G 垂直加速度:{2}G", sm.AccX.ToString("f2"), sm.AccY.ToString("f2"), sm.AccZ.ToString("f2"))

            sShow = sShow & "点火：" + vbCrLf
            ' The "previous" ignition state is shown as the opposite of the current one.
            sShow = sShow & String.Format("上次{0}{1}秒", IIf(sm.IsPowerOn = EnumIsPowerOn.ON, EnumIsPowerOn.off, EnumIsPowerOn.ON), ConvertSecondToHourStr(sm.LastAccStateTime)) + vbCrLf
            sShow = sShow & String.Format("本次{0}{1}秒", sm.IsPowerOn, ConvertSecondToHourStr(sm.CurAccStateTime)) + vbCrLf
            sShow = sShow & appLoadOnHeader & ":" + vbCrLf
            sShow = sShow & String.Format("上次{0}{1}秒", sm.LastLoadOnState, ConvertSecondToHourStr(sm.LastAccStateTime)) + vbCrLf
            sShow = sShow & String.Format("本次{0}{1}秒", sm.IsLoadOn, ConvertSecondToHourStr(sm.CurAccStateTime)) + vbCrLf
            ' Data usage is divided by 1024 with one decimal: 2048 gives 2.0K.
            sShow = sShow & String.Format("本月流量：{0}K", (sm.DataUsage / 1024).ToString("f1"))
            Return sShow
        Catch ex As Exception
            ' On any failure the extended text comes back empty and the row is still written.
            Return String.Empty
        End Try
    End Function

    Public Sub DataGridDispAddDoInvoke(o As Object)
        Try

            ' The argument is an array packed for Invoke: index 0 is the vehicle info, index 1 is
            ' the message.
            Dim sm As ClassSendMsg = o(1)
            Dim vi As ClassVehicleInfo = o(0)
            Dim fangxiang = GetFangXiang(sm.MyRecAngel)
            Dim validestr = GetValideStr(sm.IsValideGpsInfo)
            Dim isonlinestr = "在线"
            ' DateDiff with DateInterval.Minute counts minute boundaries crossed, not elapsed
            ' minutes: 10:00:59 to 10:11:00 counts 11, so the vehicle shows offline.
            If DateDiff(DateInterval.Minute, sm.MyRecDate, Now) > 10 Then
                isonlinestr = "离线"
            End If
            Dim amperestr = Functions.GetLoadOnStr(sm.IsLoadOn, appLoadOnFalseStr, appLoadOnTrueStr, appLoadOnStopStr)
            Dim powerstr = Functions.GetPowerOnStr(sm.IsPowerOn)
            Dim intervalstr As String = String.Empty

            ' The interval flags are applied in order, and each later one overwrites the earlier
            ' ones. appIntervalOri wins over appIntervalDisable, which wins over
            ' appIntervalBoolean. Only 1 maps to "是".
            If appIntervalBoolean Then
                Select Case sm.MyRecInterval
                    Case 1
                        intervalstr = "是"
                    Case 0
                        intervalstr = "否"
                    Case Else
                        intervalstr = "否"
                End Select
            End If

            If appIntervalDisable Then
                intervalstr = ReturnInterval(vi.VehicleNO)
            End If
            If appIntervalOri Then
                intervalstr = sm.MyRecInterval
            End If

            Dim r As Integer
            Dim dgv As WindowsControlLibrary.MyControls.YDataGridView = DataGridViewDisp
            ' Rows are looked up by TerminalID, and a negative result means no row.
            r = dataGridDispManager.GetRowNum(vi.TerminalID)

            Dim vNo As String = sm.Tag

            If r >= 0 Then
                Dim row As DataGridViewRow = DataGridViewDisp.Rows.Item(r)

                If appZeroRefresh Then

                ElseIf sm.MyRecSpeed > 0 Then

                ElseIf vNo.Length < 5 Then

                End If

                If Not showDailyReport Then

                    Dim eDisplay As String = String.Empty
                    eDisplay = GetExtendDisplay(sm, oilPercent, vi)

                    ' For 其他 and 固定, a 0,0 fix is replaced by the coordinates already in the row.
                    ' sm is changed in place, so the caller sees the substituted values. 未定位 and
                    ' 已定位 keep what was received.
                    Select Case sm.IsValideGpsInfo
                        Case EnumIsValideGps.未定位
                        Case EnumIsValideGps.其他
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                        Case EnumIsValideGps.已定位
                        Case EnumIsValideGps.固定
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                    End Select

                    SetRowValues(row, True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, eDisplay,
                                 sm.weight, Nothing, Nothing)
                Else

                    Select Case sm.IsValideGpsInfo
                        Case EnumIsValideGps.未定位
                        Case EnumIsValideGps.其他
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                        Case EnumIsValideGps.已定位
                        Case EnumIsValideGps.固定
                            If sm.MyRecLongtitude = 0 And sm.MyRecLatitude = 0 Then
                                sm.MyRecLongtitude = row.Cells("colLongtitude").Value
                                sm.MyRecLatitude = row.Cells("colLatitude").Value
                            End If
                    End Select

                    ' In daily report mode the extended text is left empty.
                    SetRowValues(row, True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, "", sm.weight, Nothing, Nothing)
                End If

            Else
                SetRowValues(dgv.Rows(r), True, vi.groupName, vi.VehicleNO, sm.MyRecSpeed, sm.MyRecLongtitude, sm.MyRecLatitude, fangxiang, vNo, intervalstr, sm.MyRecDate, validestr, isonlinestr, amperestr, powerstr, "", sm.weight, Nothing, Nothing)
            End If
            fangxiang = Nothing
            validestr = Nothing
            isonlinestr = Nothing
            amperestr = Nothing
            powerstr = Nothing
            intervalstr = Nothing
            dgv = Nothing
        Catch ex As Exception
            SystemLogWrite("表增加错误:" & ex.Message)
        End Try
    End Sub



End Class
