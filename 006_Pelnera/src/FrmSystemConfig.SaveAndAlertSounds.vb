' Copies the system configuration dialog's controls into My.Settings and an INI file when the save
' button is clicked, and then closes the dialog. The save runs as a chain of Try blocks, so a
' failure in one group of settings does not stop the groups that follow. A final My.Settings.Save
' persists every assignment that did not save itself. Separately, many CheckedChanged, TextChanged
' and sound-player events write their own setting and call Save immediately. Those values are
' therefore stored as the user edits them, whether or not the save button is ever clicked.
Imports Pelnera.LanguageTool
Imports WindowsControlLibrary

Partial Public Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

#Region "监控页面设置"
    '''<summary>
    '''Save Monitor Settings
    ''' </summary>
    Private Sub ButtonMonitorDisplayOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveConfig.Click
        ' Anything that escapes the inner blocks is logged as Critical with this handler's name.
        ' In practice that means the final Save or Close, and when it happens the dialog stays
        ' open.
        Try
            ' Every My.Settings group down to the display-column group shares this one silent
            ' Catch. If any line throws, all later groups in this block are skipped. Groups that
            ' already called Save stay saved, and values already assigned in memory are still
            ' written by the Save near the end.
            Try
                '提示框
                With My.Settings
                    .appCloseTipsBaloon = CheckBoxCloseTipBaloon.Checked

                    '监控刷新设置
                    If IsNumeric(MaskedTextBoxSingleDisplayTime.Text) Then .appSingleRefreshTime = CInt(MaskedTextBoxSingleDisplayTime.Text)
                    If IsNumeric(MaskedTextBoxTotalRefreshTime.Text) Then .appTotalRefreshTime = CInt(MaskedTextBoxTotalRefreshTime.Text)

                    '报警设置
                    .appIsPopupPhoto = CheckBoxIsPopupPhoto.Checked '弹出图像
                    .appIsPopupEmergencyAlert = CheckBoxIsPopupEmergyAlert.Checked   '弹出紧急报警界面
                    ' Trimmed, so leading or trailing spaces typed in the box are not stored.
                    .app3GCall = Trim(TextBox3GCall.Text) '3G 呼叫
                    .autoSaveAlertImage = CheckBoxAutoSaveAlertImage.Checked '自动保存图片
                    ' As with the refresh times, a count that is empty or not a number keeps its
                    ' saved value, so the remaining sections of this block are still saved.
                    If IsNumeric(MaskedTextBoxFilterCount.Text) Then .appFilterCount = CInt(MaskedTextBoxFilterCount.Text)
                    ' Stored as the box returns it, without the Trim applied to the neighbouring
                    ' text fields.
                    .appEmergencyPhone = MaskedTextBoxEmergencyPhone.Text
                    .appServiceAddr = Trim(TextBoxServiceAddr.Text) '客服电话

                    .Save()
                End With


                '电压设置
                With UserControlUserConfigVoltage

                    ' The five voltage values come straight from the user control's properties.
                    ' Nothing is checked here before they are stored.
                    My.Settings.appUserConfigVoltageFalse = .userConfigFalse
                    My.Settings.appUserConfigVoltageHeader = .UserConfigHeader
                    My.Settings.appUserConfigVoltageEnable = .UserConfigIsEnable
                    My.Settings.appUserConfigVoltageTrue = .userConfigTrue
                    My.Settings.appUserConfigVoltageZero = .userConfigZero

                    My.Settings.Save()
                End With

                '海拔设置
                With UserControlUserConfigAltitude
                    My.Settings.appUserConfigAltitudeFalse = .userConfigFalse
                    My.Settings.appUserConfigAltitudeHeader = .UserConfigHeader
                    My.Settings.appUserConfigAltitudeEnabled = .UserConfigIsEnable
                    My.Settings.appUserConfigAltitudeTrue = .userConfigTrue
                    My.Settings.appUserConfigAltitudeZero = .userConfigZero

                    My.Settings.Save()
                End With

                '间隔显示
                With My.Settings
                    ' Each flag mirrors only its own radio button, so this code does not force
                    ' exactly one of the three to be True. The CheckedChanged handlers further
                    ' down have already stored the same flags as the user clicked. This repeats
                    ' them from the final button states.
                    If RadioButtonIntervalDisplayBoolean.Checked Then       '间隔布尔值
                        .appIntervalBoolean = True
                    Else
                        .appIntervalBoolean = False
                    End If

                    If RadioButtonIntervalDisplayOri.Checked Then       '间隔原始值
                        .appIntervalOri = True
                    Else
                        .appIntervalOri = False
                    End If

                    If RadioButtonIntervalDisable.Checked Then     '不显示间隔
                        .appIntervalDisable = True
                    Else
                        .appIntervalDisable = False
                    End If

                    .Save()
                End With

                '状态显示
                With My.Settings
                    ' Status-display texts are trimmed before they are stored. An empty box stores
                    ' an empty string.
                    .appLoadOnHeader = Trim(TextBoxLoadOnHeader.Text)
                    .appLoadOnTrue = Trim(TextBoxLoadOnTrue.Text)
                    .appLoadOnFalse = Trim(TextBoxLoadOnFalse.Text)
                    .appLoadOnStop = Trim(TextBoxLoadOnStOP.Text)
                    .Save()
                End With

                '系统消息弹窗配置
                With My.Settings
                    ' Popup switches for alert, offline and message notifications, one flag per
                    ' CheckBox.
                    .appChkAlertPop = CheckBoxAlertPop.Checked          '警报
                    .appChkOfflinePop = CheckBoxOfflinePop.Checked      '离线
                    .appChkRecMsgPop = CheckBoxMsgPop.Checked           '信息
                    .Save()
                End With

                '监控主报警页面
                With My.Settings
                    ' Controls which alert categories appear on the main monitoring alert page.
                    .appDisplayEmergent = CheckBoxEmergentAlert.Checked               '紧急报警
                    .appDisplayGateway = CheckBoxGateWayAlert.Checked                    '入出界
                    .appDisplayOverspeed = CheckBoxOverSpeedAlert.Checked                 '超速报警
                    .appDisplayPowerCut = CheckBoxPowerCutAlert.Checked                  '断电 
                    .Save()
                End With

                '监控显示列设置
                With UserControlDisplayMonitor1
                    ' This group has no Save of its own and relies on My.Settings.Save near the
                    ' end of the handler. The setting names and the control's property names are
                    ' paired by hand and differ from 123 onward. A new column needs both sides
                    ' matched here.
                    My.Settings.appcolAngleShow = .appcolAngleShow '方向
                    My.Settings.appColAreaNameShow = .appColAreaNameShow '车籍地
                    My.Settings.appcolIntervalShow = .appcolIntervalShow '时间间隔
                    My.Settings.appcolIsOnlineShow = .appcolIsOnlineShow '在线状态
                    My.Settings.appcolIsValideShow = .appcolIsValideShow '数据有效性
                    My.Settings.appcolLatitudeShow = .appcolLatitudeShow '纬度
                    My.Settings.appcolLongtitudeShow = .appcolLongtitudeShow '经度
                    My.Settings.appColumnIsLoadOnShow = .appColumnIsLoadOnShow 'ACC/门点
                    My.Settings.appColumnMemoShow = .appColumnMemoShow '备注
                    My.Settings.appColumnTerminalIDShow = .appColumnTerminalIDShow '定位器编号

                    My.Settings.appcolAltitudeShow = .appColumnAltitudeShow '海拔
                    My.Settings.appcolDistanceShow = .appColumnDistanceShow '累计里程
                    My.Settings.appcolVoltageShow = .appColumnVolShow '电压
                    My.Settings.appcolTempShow = .appColumnTempShow '温度
                    My.Settings.appcolOilShow = .appColumnOilShow '油量
                    My.Settings.appcolPresureShow = .appColumnPresureShow  '气压
                    My.Settings.appcolWeightShow = .appColumnWeightShow '重量
                End With

            Catch ex As Exception

            End Try

            ' Kept in its own Try so it is assigned even when the block above failed. It is
            ' persisted only by the Save near the end of the handler.
            Try
                With My.Settings
                    .appIsCheckLoadOn = CheckBoxIsCheckLoadon.Checked
                End With
            Catch ex As Exception

            End Try

            ' Server address and port go to the INI file through iniManager, not to My.Settings. A
            ' failure is logged under the tag btnServerConfigOk_Click, so search the log for that
            ' name.
            Try

                'save server ip
                iniManager.WriteIni(ClassIniManager.EnumINI.serverIP, UserControlIPAddr1.IP)
                ' The port is trimmed but not checked to be numeric before it is written.
                iniManager.WriteIni(ClassIniManager.EnumINI.serverPort, Trim(txtServerConfigPort.Text))

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "btnServerConfigOk_Click")

            End Try


            '保存油量阀值设置
            Try
                ' The four speed and oil gate values from the user control are written to the INI
                ' file. Errors here are swallowed without logging.
                With UserControlOilSpeedGateMain
                    iniManager.WriteIni(ClassIniManager.EnumINI.lowSpeedValue, .LowSpeedGate)
                    iniManager.WriteIni(ClassIniManager.EnumINI.overSpeedValue, .OverSpeedGate)
                    iniManager.WriteIni(ClassIniManager.EnumINI.oilAddValue, .OilAddGate)
                    iniManager.WriteIni(ClassIniManager.EnumINI.oilSubValue, .OilSubGate)
                End With
            Catch ex As Exception

            End Try

            ' Persists the assignments that had no Save of their own: the column flags,
            ' appIsCheckLoadOn, and anything assigned before a failed group.
            My.Settings.Save()

            ' Reached only if the Save above did not throw, because every earlier group catches
            ' its own exceptions.
            Me.Close()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonMonitorDisplayOK_Click")

        End Try
    End Sub

    ''' <summary>
    ''' Like the other change handlers below, this saves at once on every toggle. Closing the dialog
    ''' without the save button does not undo it.
    ''' </summary>
    Private Sub CheckBoxOilCorrect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxOilCorrect.CheckedChanged
        With My.Settings
            .appOilCorrect = CheckBoxOilCorrect.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Saved on each toggle, independent of the save button.
    ''' </summary>
    Private Sub CheckBoxNormalOilReportByTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxNormalOilReportByTime.CheckedChanged
        With My.Settings
            .appNormalOilReportByTime = CheckBoxNormalOilReportByTime.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Switching between radio buttons raises CheckedChanged on both the button losing the check
    ''' and the one gaining it. Each switch therefore rewrites and saves two of the three interval
    ''' flags.
    ''' </summary>
    Private Sub RadioButtonIntervalDisable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntervalDisable.CheckedChanged
        With My.Settings
            .appIntervalDisable = RadioButtonIntervalDisable.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern as the disable flag: stored and saved on each check change.
    ''' </summary>
    Private Sub RadioButtonIntervalDisplayOri_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntervalDisplayOri.CheckedChanged
        With My.Settings
            .appIntervalOri = RadioButtonIntervalDisplayOri.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern: stored and saved on each check change.
    ''' </summary>
    Private Sub RadioButtonIntervalDisplayBoolean_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntervalDisplayBoolean.CheckedChanged
        With My.Settings
            .appIntervalBoolean = RadioButtonIntervalDisplayBoolean.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Saves on every keystroke. Typing "ab" saves "a" and then "ab", and trailing spaces are
    ''' trimmed each time.
    ''' </summary>
    Private Sub TextBoxInterval_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxInterval.TextChanged
        With My.Settings
            .appIntervalHeader = Trim(TextBoxInterval.Text)
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Saved on each toggle, independent of the save button.
    ''' </summary>
    Private Sub CheckBoxExtendReportTemp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxExtendReportTemp.CheckedChanged
        With My.Settings
            .appShowTempReport = CheckBoxExtendReportTemp.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Each sound player raises two events: the chosen sound and the chosen alert type. Each is
    ''' stored in its own setting per category (emergency, offline, online, moving, overspeed, power
    ''' cut) and saved immediately.
    ''' </summary>
    Private Sub UserControlSoundPlayerEmergency_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerEmergency.AlertSoundSelected
        With My.Settings
            .appEmergentWav = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' The alert-type enum is stored as received, with no mapping.
    ''' </summary>
    Private Sub UserControlSoundPlayerEmergency_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerEmergency.AlertTypeSelected
        With My.Settings
            .appEmergent = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Offline sound choice, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOffLine_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerOffLine.AlertSoundSelected
        With My.Settings
            .appOfflineWave = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Offline alert type, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOffLine_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerOffLine.AlertTypeSelected
        With My.Settings
            .appOffline = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Online sound choice, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOnline_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerOnline.AlertSoundSelected
        With My.Settings
            .appOnLineWave = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Online alert type, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOnline_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerOnline.AlertTypeSelected
        With My.Settings
            .appOnline = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Moving sound choice, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerMoving_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerMoving.AlertSoundSelected
        With My.Settings
            .appMovingWave = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Moving alert type, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerMoving_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerMoving.AlertTypeSelected
        With My.Settings
            .appMoving = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Overspeed sound choice, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOverSpeed_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerOverSpeed.AlertSoundSelected
        With My.Settings
            .appOverspeedWave = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Overspeed alert type, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerOverSpeed_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerOverSpeed.AlertTypeSelected
        With My.Settings
            .appOverspeed = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Power-cut sound choice, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerPowerCut_AlertSoundSelected(ByVal sender As System.Object, ByVal ass As WindowsControlLibrary.EnumALertSoundType) Handles UserControlSoundPlayerPowerCut.AlertSoundSelected
        With My.Settings
            .appPowerCutWave = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Power-cut alert type, saved at once.
    ''' </summary>
    Private Sub UserControlSoundPlayerPowerCut_AlertTypeSelected(ByVal sender As System.Object, ByVal at As WindowsControlLibrary.EnumGBAlarm) Handles UserControlSoundPlayerPowerCut.AlertTypeSelected
        With My.Settings
            .appPowerCut = at
            .Save()
        End With
    End Sub

    Private Sub TabControlSystemConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControlSystemConfig.Click

    End Sub

#End Region

    ''' <summary>
    ''' Saved on each toggle, independent of the save button.
    ''' </summary>
    Private Sub CheckBoxAutoTakeScreen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAutoTakeScreen.CheckedChanged
        With My.Settings
            .appAutoTakeScreen = CheckBoxAutoTakeScreen.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' MaskInputRejected fires only when the mask refuses a character, and the box has no mask, so
    ''' the interval is saved as its text changes.
    ''' </summary>
    Private Sub MaskedTextBoxAutoTakeScreen_MaskInputRejected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxAutoTakeScreen.MaskInputRejected, MaskedTextBoxAutoTakeScreen.TextChanged
        ' Text that is not a number, empty text too, is not stored.
        If IsNumeric(MaskedTextBoxAutoTakeScreen.Text) Then
            With My.Settings
                ' CInt rounds fractional text half to even, so "2.5" stores 2. Nothing here
                ' catches the exception CInt raises for text beyond Integer range.
                .appAutoTakeScreenInterval = CInt(MaskedTextBoxAutoTakeScreen.Text)
                .Save()
            End With
        End If
    End Sub

End Class
