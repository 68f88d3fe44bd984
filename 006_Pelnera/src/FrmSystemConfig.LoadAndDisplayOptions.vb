' Fills the system configuration form from two stores when it loads, then writes single options
' back as the user edits them. One store is My.Settings and the other is an INI store read and
' written through iniManager. The load handler is split into independent Try blocks, so a failure
' inside one group skips only the rest of that group and every later group still runs. Most change
' handlers copy the control's value into the matching My.Settings property and call Save at once,
' so each edit is stored without a confirm step. The title and user name handlers write to the INI
' store instead.
Imports System.Windows.Forms
Imports WindowsControlLibrary.MyControls

Partial Public Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' Populates every tab of the form. In WinForms, assigning Checked or Text raises
    ''' CheckedChanged or TextChanged only when the new value differs from the current one. So when
    ''' a stored value differs from the designer default, loading also runs the save handlers below
    ''' and writes that value straight back. For the LoadOn boxes it is written back trimmed.
    ''' </summary>
    Private Sub Systemconfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Every statement in the method sits inside an inner Try that catches Exception and does
        ' nothing with it, so this outer handler only sees something that escapes those blocks.
        Try

            ' First group: display refresh, filter count, photo popup, screenshot, call number,
            ' alert image, emergency phone and service address. If one assignment throws, the
            ' assignments after it in this block are skipped, and those controls keep their
            ' designer values.
            Try
                '界面刷新
                Me.CheckBoxCloseTipBaloon.Checked = My.Settings.appCloseTipsBaloon
                Me.MaskedTextBoxSingleDisplayTime.Text = My.Settings.appSingleRefreshTime
                Me.MaskedTextBoxTotalRefreshTime.Text = My.Settings.appTotalRefreshTime

                '屏蔽数据
                Me.MaskedTextBoxFilterCount.Text = My.Settings.appFilterCount

                '照片弹出
                Me.CheckBoxIsPopupPhoto.Checked = My.Settings.appIsPopupPhoto

                '自动截图
                Me.MaskedTextBoxAutoTakeScreen.Text = (My.Settings.appAutoTakeScreenInterval)
                Me.CheckBoxAutoTakeScreen.Checked = (My.Settings.appAutoTakeScreen)

                Me.TextBox3GCall.Text = My.Settings.app3GCall

                '自动存图
                Me.CheckBoxAutoSaveAlertImage.Checked = My.Settings.autoSaveAlertImage
                '紧急联系电话
                Me.MaskedTextBoxEmergencyPhone.Text = My.Settings.appEmergencyPhone
                '服务器地址
                Me.TextBoxServiceAddr.Text = My.Settings.appServiceAddr

            Catch ex As Exception
            End Try

            Try
                ' Copies the five stored voltage parsing settings onto the voltage user control:
                ' header, enable flag, and the true, false and zero values.
                With UserControlUserConfigVoltage

                    .userConfigFalse = My.Settings.appUserConfigVoltageFalse
                    .UserConfigHeader = My.Settings.appUserConfigVoltageHeader
                    .UserConfigIsEnable = My.Settings.appUserConfigVoltageEnable
                    .userConfigTrue = My.Settings.appUserConfigVoltageTrue
                    .userConfigZero = My.Settings.appUserConfigVoltageZero
                End With

                ' This checkbox sits inside the voltage block, so an exception from the voltage
                ' control above leaves it unset.
                CheckBoxIsPopupEmergyAlert.Checked = My.Settings.appIsPopupEmergencyAlert

            Catch ex As Exception
            End Try

            Try
                ' Same five-property pattern as the voltage control, fed from the altitude
                ' settings.
                With UserControlUserConfigAltitude
                    .userConfigFalse = My.Settings.appUserConfigAltitudeFalse
                    .UserConfigHeader = My.Settings.appUserConfigAltitudeHeader
                    .UserConfigIsEnable = My.Settings.appUserConfigAltitudeEnabled
                    .userConfigTrue = My.Settings.appUserConfigAltitudeTrue
                    .userConfigZero = My.Settings.appUserConfigAltitudeZero
                End With
            Catch ex As Exception
            End Try

            Try
                ' This block mixes the INI store and My.Settings. Filling TextBoxUserName here
                ' raises TextBoxUserName_TextChanged, which writes the value back to the same
                ' appCopyRight key.
                Me.TextBoxUserName.Text = iniManager.ReadIniValue(ClassIniManager.EnumINI.appCopyRight)
                '服务器地址
                Me.UserControlIPAddr1.IP = iniManager.ReadIniValue(ClassIniManager.EnumINI.serverIP)
                '服务器端口
                Me.txtServerConfigPort.Text = iniManager.ReadIniValue(ClassIniManager.EnumINI.serverPort)

                '程序标题
                Me.TextBoxAppTitle.Text = Functions.GetDisplayTitle

                '警报中心
                Me.CheckBoxAlertCenter.Checked = My.Settings.appAlertCenter

                ' Still in the INI block, so a failed INI read above leaves this and the alert
                ' center checkbox at their designer values.
                Me.CheckBoxIsCheckLoadon.Checked = My.Settings.appIsCheckLoadOn

            Catch ex As Exception
            End Try

            Try

                With My.Settings
                    ' The three interval radio buttons are assigned in this order. If they share a
                    ' container and more than one setting is True, WinForms leaves only the last
                    ' one checked.
                    Me.RadioButtonIntervalDisplayBoolean.Checked = .appIntervalBoolean
                    Me.RadioButtonIntervalDisplayOri.Checked = .appIntervalOri
                    Me.RadioButtonIntervalDisable.Checked = .appIntervalDisable

                    Me.CheckBoxExtendReportTemp.Checked = .appShowTempReport
                End With

            Catch ex As Exception
            End Try

            Try

                ' Pushes column visibility flags onto the monitor display control. From
                ' appColumnOilShow downward, each control property is fed from a setting whose
                ' name starts with appcol rather than appColumn.
                With UserControlDisplayMonitor1
                    .appcolAngleShow = My.Settings.appcolAngleShow
                    .appColAreaNameShow = My.Settings.appColAreaNameShow
                    .appcolIntervalShow = My.Settings.appcolIntervalShow
                    .appcolIsOnlineShow = My.Settings.appcolIsOnlineShow
                    .appcolIsValideShow = My.Settings.appcolIsValideShow
                    .appcolLatitudeShow = My.Settings.appcolLatitudeShow
                    .appcolLongtitudeShow = My.Settings.appcolLongtitudeShow

                    .appColumnIsLoadOnShow = My.Settings.appColumnIsLoadOnShow
                    .appColumnMemoShow = My.Settings.appColumnMemoShow
                    .appColumnTerminalIDShow = My.Settings.appColumnTerminalIDShow

                    .appColumnOilShow = My.Settings.appcolOilShow
                    .appColumnDistanceShow = My.Settings.appcolDistanceShow
                    .appColumnTempShow = My.Settings.appcolTempShow
                    .appColumnAltitudeShow = My.Settings.appcolAltitudeShow
                    .appColumnVolShow = My.Settings.appcolVoltageShow
                    .appColumnWeightShow = My.Settings.appcolWeightShow
                    .appColumnPresureShow = My.Settings.appcolPresureShow
                End With

            Catch ex As Exception
            End Try


            '常规-》油耗报告改为按自然日显示
            Try

                ' The oil report option and the four LoadOn parsing texts (header, true, false,
                ' stop) share one block, so a failure here also leaves those text boxes unfilled.
                Me.CheckBoxNormalOilReportByTime.Checked = My.Settings.appNormalOilReportByTime

                'LoadOn设置和解析
                '头
                Me.TextBoxLoadOnHeader.Text = My.Settings.appLoadOnHeader
                ' When these assignments raise TextChanged, the handlers below store the trimmed
                ' text. A stored " ON " therefore comes back as "ON" after the next load.
                Me.TextBoxLoadOnTrue.Text = My.Settings.appLoadOnTrue
                Me.TextBoxLoadOnFalse.Text = My.Settings.appLoadOnFalse
                Me.TextBoxLoadOnStOP.Text = My.Settings.appLoadOnStop
            Catch ex As Exception
            End Try

            '系统-》其他
            Try
                ' The "other" system options: clear on exit, oil percent, check all and daily
                ' report.
                Me.CheckBoxExitClr.Checked = My.Settings.appExitClrObj

                Me.CheckBoxOilPercent.Checked = My.Settings.appOilPercent

                '快速设防显示全部
                Me.CheckBoxShowCheckAll.Checked = My.Settings.appShowCheckAll

                Me.CheckBoxShowDailyReport.Checked = My.Settings.appShowDailyReport

            Catch ex As Exception
            End Try

            '警报管理
            Try
                ' The four alert display checkboxes. Each has its own CheckedChanged handler that
                ' saves immediately.
                Me.CheckBoxEmergentAlert.Checked = My.Settings.appDisplayEmergent
                Me.CheckBoxGateWayAlert.Checked = My.Settings.appDisplayGateway
                Me.CheckBoxPowerCutAlert.Checked = My.Settings.appDisplayPowerCut
                Me.CheckBoxOverSpeedAlert.Checked = My.Settings.appDisplayOverspeed


                '监控工具窗显示默认否
                Me.CheckBoxMonitorTool.Checked = My.Settings.appMonitorTool
                ' Shares a block with the alert checkboxes above, so an earlier failure there
                ' leaves the vehicle tree option unset.
                Me.CheckBoxVehicleTree.Checked = My.Settings.appVehicleTree
            Catch ex As Exception
            End Try

            '音频设置
            Try
                With Me.UserControlSoundPlayerOnline

                    ' Each sound player gets a sound, converted with CType to EnumALertSoundType,
                    ' and an alert type from settings. All six players are in one Try, so an
                    ' exception on one player skips every player after it.
                    .SetAlertSound(CType(My.Settings.appOnLineWave, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appOnline)
                End With
                With Me.UserControlSoundPlayerOffLine
                    .SetAlertSound(CType(My.Settings.appOfflineWave, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appOffline)
                End With
                With Me.UserControlSoundPlayerEmergency
                    .SetAlertSound(CType(My.Settings.appEmergentWav, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appEmergent)
                End With
                With Me.UserControlSoundPlayerMoving
                    .SetAlertSound(CType(My.Settings.appMovingWave, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appMoving)
                End With
                With Me.UserControlSoundPlayerPowerCut
                    .SetAlertSound(CType(My.Settings.appPowerCutWave, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appPowerCut)
                End With
                With Me.UserControlSoundPlayerOverSpeed
                    .SetAlertSound(CType(My.Settings.appOverspeedWave, WindowsControlLibrary.EnumALertSoundType))
                    .SetAlertType(My.Settings.appOverspeed)
                End With
            Catch ex As Exception
            End Try

            Try
                ' The popup and zero refresh options. Their handlers further down save each change
                ' immediately.
                Me.CheckBoxAlertPop.Checked = My.Settings.appChkAlertPop
                Me.CheckBoxMsgPop.Checked = My.Settings.appChkRecMsgPop
                Me.CheckBoxOfflinePop.Checked = My.Settings.appChkOfflinePop
                Me.CheckBoxZeroRefresh.Checked = My.Settings.appZeroRefresh

            Catch ex As Exception
            End Try

            '应用-》监控
            Try
                ' The monitor options: vehicle number display and oil correction.
                Me.CheckBoxIsVnoAlwaysDisplayed.Checked = My.Settings.appIsVnoAlwaysDisplayed

                Me.CheckBoxOilCorrect.Checked = My.Settings.appOilCorrect

            Catch ex As Exception

            End Try

            Try
                ' Loads four threshold gates from the INI store. An empty value falls back to a
                ' default. Otherwise CUShort converts the text, rounding fractions to even (for
                ' example "12.5" gives 12) and throwing on text that isn't numeric or lies outside
                ' 0 to 65535. A throw skips the remaining gates, which keep their existing values.
                With UserControlOilSpeedGateMain

                    '任何时间的油量增加量上限
                    Dim key As String = String.Empty
                    ' Both ReadIniValue results and the fallbacks feed the gate properties of
                    ' UserControlOilSpeedGateMain. Key is reused for each lookup in turn.
                    key = iniManager.ReadIniValue(ClassIniManager.EnumINI.oilAddValue)
                    If key.Length = 0 Then
                        .OilAddGate = 10
                    Else
                        .OilAddGate = CUShort(key)
                    End If
                    '如果 key 长度为 0，使用默认值 10，否则使用用户读取到的 key 参数值
                    key = iniManager.ReadIniValue(ClassIniManager.EnumINI.oilSubValue)
                    If key.Length = 0 Then
                        ' Default for the oil decrease gate when the INI value is empty.
                        .OilSubGate = 10
                    Else

                        .OilSubGate = CUShort(key)
                    End If
                    '如果 key 长度为 0，使用默认值 80，否则使用用户读取到的 key 参数值
                    key = iniManager.ReadIniValue(ClassIniManager.EnumINI.overSpeedValue)
                    If key.Length = 0 Then
                        ' Over-speed gate default when the INI entry is empty.
                        .OverSpeedGate = 80
                    Else

                        .OverSpeedGate = CUShort(key)
                    End If
                    '如果 key 长度为 0，使用默认值 10，否则使用用户读取到的 key 参数值
                    key = iniManager.ReadIniValue(ClassIniManager.EnumINI.lowSpeedValue)
                    If key.Length = 0 Then
                        ' Low-speed gate default when the INI entry is empty.
                        .LowSpeedGate = 10
                    Else

                        .LowSpeedGate = CUShort(key)
                    End If
                End With

            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Records an escaped exception at Critical level through the application log. The form
            ' stays open with whatever was filled before the failure.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Systemconfig_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the vehicle number display option as soon as it is toggled. This also runs during load
    ''' when the stored value differs from the designer default.
    ''' </summary>
    Private Sub CheckBoxIsVnoAlwaysDisplayed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxIsVnoAlwaysDisplayed.CheckedChanged
        My.Settings.appIsVnoAlwaysDisplayed = Me.CheckBoxIsVnoAlwaysDisplayed.Checked
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Saves the alert center option immediately on each toggle.
    ''' </summary>
    Private Sub CheckBoxAlertCenter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAlertCenter.CheckedChanged
        My.Settings.appAlertCenter = Me.CheckBoxAlertCenter.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes the title to the INI appDisplayTitle entry on every keystroke. Load fills this box
    ''' from Functions.GetDisplayTitle rather than from this key. The Save call persists any pending
    ''' My.Settings changes.
    ''' </summary>
    Private Sub TextBoxAppTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAppTitle.TextChanged
        iniManager.WriteIni(ClassIniManager.EnumINI.appDisplayTitle, Me.TextBoxAppTitle.Text)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes to the INI appCopyRight entry on every keystroke. My.Settings is not saved here
    ''' because nothing in it changes.
    ''' </summary>
    Private Sub TextBoxUserName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxUserName.TextChanged
        iniManager.WriteIni(ClassIniManager.EnumINI.appCopyRight, Me.TextBoxUserName.Text)
    End Sub


    ''' <summary>
    ''' Each handler from here down mirrors one checkbox into one My.Settings property and saves at
    ''' once. Load reads each of these back from the same property.
    ''' </summary>
    Private Sub CheckBoxZeroRefresh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxZeroRefresh.CheckedChanged
        My.Settings.appZeroRefresh = CheckBoxZeroRefresh.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxOfflinePop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOfflinePop.CheckedChanged
        My.Settings.appChkOfflinePop = CheckBoxOfflinePop.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The alert popup option pairs with appChkAlertPop, which load reads in the popup block.
    ''' </summary>
    Private Sub CheckBoxAlertPop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAlertPop.CheckedChanged
        My.Settings.appChkAlertPop = CheckBoxAlertPop.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The checkbox name and the setting name differ here: CheckBoxMsgPop maps to appChkRecMsgPop.
    ''' </summary>
    Private Sub CheckBoxMsgPop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMsgPop.CheckedChanged
        My.Settings.appChkRecMsgPop = CheckBoxMsgPop.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Stores whether the monitor tool window is shown.
    ''' </summary>
    Private Sub CheckBoxMonitorTool_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMonitorTool.CheckedChanged
        My.Settings.appMonitorTool = CheckBoxMonitorTool.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxVehicleTree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVehicleTree.CheckedChanged
        My.Settings.appVehicleTree = CheckBoxVehicleTree.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The four alert display handlers share one pattern; each one writes a single appDisplay
    ''' setting.
    ''' </summary>
    Private Sub CheckBoxEmergentAlert_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEmergentAlert.CheckedChanged
        My.Settings.appDisplayEmergent = CheckBoxEmergentAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxOverSpeedAlert_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxOverSpeedAlert.CheckedChanged
        My.Settings.appDisplayOverspeed = CheckBoxOverSpeedAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxPowerCutAlert_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxPowerCutAlert.CheckedChanged
        My.Settings.appDisplayPowerCut = CheckBoxPowerCutAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxGateWayAlert_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxGateWayAlert.CheckedChanged
        My.Settings.appDisplayGateway = CheckBoxGateWayAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxShowDailyReport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxShowDailyReport.CheckedChanged
        My.Settings.appShowDailyReport = CheckBoxShowDailyReport.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Stores the "show all" option for quick arming.
    ''' </summary>
    Private Sub CheckBoxShowCheckAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxShowCheckAll.CheckedChanged
        My.Settings.appShowCheckAll = CheckBoxShowCheckAll.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxOilPercent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxOilPercent.CheckedChanged
        My.Settings.appOilPercent = CheckBoxOilPercent.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The checkbox is named ExitClr but the setting it saves is appExitClrObj.
    ''' </summary>
    Private Sub CheckBoxExitClr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxExitClr.CheckedChanged
        My.Settings.appExitClrObj = CheckBoxExitClr.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Stores the trimmed text and saves on every keystroke. Typed leading or trailing spaces stay
    ''' in the box but not in settings, so they disappear after the next load.
    ''' </summary>
    Private Sub TextBoxLoadOnHeader_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLoadOnHeader.TextChanged
        My.Settings.appLoadOnHeader = Trim(Me.TextBoxLoadOnHeader.Text)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Same trim-and-save pattern for the LoadOn true value.
    ''' </summary>
    Private Sub TextBoxLoadOnTrue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLoadOnTrue.TextChanged
        My.Settings.appLoadOnTrue = Trim(Me.TextBoxLoadOnTrue.Text)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Same trim-and-save pattern for the LoadOn false value.
    ''' </summary>
    Private Sub TextBoxLoadOnFalse_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLoadOnFalse.TextChanged
        My.Settings.appLoadOnFalse = Trim(Me.TextBoxLoadOnFalse.Text)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Same trim-and-save pattern for the LoadOn stop value, stored in appLoadOnStop.
    ''' </summary>
    Private Sub TextBoxLoadOnStOP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLoadOnStOP.TextChanged
        My.Settings.appLoadOnStop = Trim(Me.TextBoxLoadOnStOP.Text)
        My.Settings.Save()
    End Sub


End Class
