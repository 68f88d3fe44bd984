' Handlers on the system configuration form that store the user's choices in My.Settings, and some
' of them in an INI file through FrmMain.iniManager. Most check boxes, radio buttons, text boxes
' and sound-picker events write their own value and call Save straight away, so the change
' persists even if the form is closed without the save button. The save button handler copies
' everything else, including values from several embedded user controls, in grouped steps that
' each sit in their own Try block. It then writes the server and speed/oil thresholds to the INI
' file, saves once more and closes the form. The sound-picker handlers also copy the chosen value
' into a same-named variable outside My.Settings, so running code sees it without rereading
' settings.
Imports CommonDll
Imports WindowsControlLibrary

Partial Public Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' Saved only here on each toggle; the save button handler never writes appOilPercent, so this
    ''' is the only path that persists it.
    ''' </summary>
    Private Sub CheckBoxOilPercent_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOilPercent.CheckedChanged
        My.Settings.appOilPercent = CheckBoxOilPercent.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxExitClr_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxExitClr.CheckedChanged
        My.Settings.appExitClrObj = CheckBoxExitClr.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' TextChanged fires on every keystroke, so each typed character triggers a Save. Trim keeps
    ''' leading and trailing spaces out of the stored value, and the save button writes the same
    ''' four trimmed values again.
    ''' </summary>
    Private Sub TextBoxCfgHeader_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLoadOnHeader.TextChanged
        My.Settings.appLoadOnHeader = Trim(TextBoxLoadOnHeader.Text)
        My.Settings.Save()
    End Sub

    Private Sub TextBoxCfgTrue_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLoadOnTrue.TextChanged
        My.Settings.appLoadOnTrue = Trim(TextBoxLoadOnTrue.Text)
        My.Settings.Save()
    End Sub

    Private Sub TextBoxCfgFalse_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLoadOnFalse.TextChanged
        My.Settings.appLoadOnFalse = Trim(TextBoxLoadOnFalse.Text)
        My.Settings.Save()
    End Sub

    Private Sub TextBoxLoadOnStOP_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLoadOnStOP.TextChanged
        My.Settings.appLoadOnStop = Trim(TextBoxLoadOnStOP.Text)
        My.Settings.Save()
    End Sub

    '监控设置窗体相关控件
    ''' <summary>
    ''' 确定按钮单击事件
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    Private Sub ButtonMonitorDisplayOK_Click(sender As Object, e As EventArgs) Handles ButtonSaveConfig.Click
        ' The outer Try only sees failures that escape the inner blocks, in practice from the
        ' final Save or Close. When that happens the error is logged and the form stays open.
        Try
            ' Any exception while copying values jumps to the bare Catch below and silently skips
            ' the rest of this block. Groups already saved stay saved, and the checkbox and INI
            ' steps after it still run.
            Try
                With My.Settings

                    .appSearchMinVehicleCount = Me.MaskedTextBoxSearchMinVehicleCount.Text
                    .appSearchRadiusMin = Me.MaskedTextBoxSearchMinRadius.Text
                    .appSearchRadiusMax = Me.MaskedTextBoxSearchMaxRadius.Text
                    .appDomain = Trim(Me.TextBoxDomain.Text)
                    ' Keeps the serverUrl variable in step with the new domain, so code that reads
                    ' it uses the trimmed domain without reloading settings.
                    serverUrl = .appDomain
                    ' The path comes from the text box, which YnButtonOpenVoiceBoxWav_Click fills;
                    ' choosing a file there is only stored once this button is pressed.
                    .appVoiceBoxWavPath = Me.TextBoxVoiceBoxWavePath.Text
                    .appCloseTipsBaloon = Me.CheckBoxCloseTipBaloon.Checked
                    .appSingleRefreshTime = Me.MaskedTextBoxSingleDisplayTime.Text
                    .appTotalRefreshTime = Me.MaskedTextBoxTotalRefreshTime.Text
                    .appIsPopupPhoto = Me.CheckBoxIsPopupPhoto.Checked
                    .appIsPopupEmergencyAlert = Me.CheckBoxIsPopupEmergyAlert.Checked
                    .app3GCall = Trim(Me.TextBox3GCall.Text)
                    .autoSaveAlertImage = Me.CheckBoxAutoSaveAlertImage.Checked
                    .appFilterCount = Me.MaskedTextBoxFilterCount.Text
                    .appEmergencyPhone = Me.MaskedTextBoxEmergencyPhone.Text
                    .appServiceAddr = Trim(Me.TextBoxServiceAddr.Text)
                    ' Mirrors the balloon-tip choice into isCloseNotify right after it is set, so
                    ' both hold the same value before the Save below.
                    isCloseNotify = .appCloseTipsBaloon

                    ' Each group saves on its own, so a failure in a later group cannot undo
                    ' values stored here.
                    .Save()

                End With

                ' Copies the false, header, enable, true and zero values exposed by the voltage
                ' user control.
                With UserControlUserConfigVoltage

                    My.Settings.appUserConfigVoltageFalse = .userConfigFalse
                    My.Settings.appUserConfigVoltageHeader = .UserConfigHeader
                    My.Settings.appUserConfigVoltageEnable = .UserConfigIsEnable
                    My.Settings.appUserConfigVoltageTrue = .userConfigTrue
                    My.Settings.appUserConfigVoltageZero = .userConfigZero
                    My.Settings.Save()

                End With

                ' Same five values as the voltage block, from the altitude control. The enable
                ' setting here is named appUserConfigAltitudeEnabled, not ...Enable.
                With UserControlUserConfigAltitude

                    My.Settings.appUserConfigAltitudeFalse = .userConfigFalse
                    My.Settings.appUserConfigAltitudeHeader = .UserConfigHeader
                    My.Settings.appUserConfigAltitudeEnabled = .UserConfigIsEnable
                    My.Settings.appUserConfigAltitudeTrue = .userConfigTrue
                    My.Settings.appUserConfigAltitudeZero = .userConfigZero
                    My.Settings.Save()

                End With

                ' Each flag copies the Checked state of its own radio button. The three
                ' CheckedChanged handlers further down already save the same values as the buttons
                ' change, so this step writes them again.
                With My.Settings
                    If RadioButtonIntervalDisplayBoolean.Checked Then

                        .appIntervalBoolean = True
                    Else
                        .appIntervalBoolean = False
                    End If

                    If RadioButtonIntervalDisplayOri.Checked Then

                        .appIntervalOri = True
                    Else
                        .appIntervalOri = False
                    End If

                    If RadioButtonIntervalDisable.Checked Then

                        .appIntervalDisable = True
                    Else
                        .appIntervalDisable = False
                    End If

                    .Save()

                End With

                ' Repeats what the four TextChanged handlers at the top already saved, using the
                ' same trimmed text.
                With My.Settings

                    .appLoadOnHeader = Trim(TextBoxLoadOnHeader.Text)
                    .appLoadOnTrue = Trim(TextBoxLoadOnTrue.Text)
                    .appLoadOnFalse = Trim(TextBoxLoadOnFalse.Text)
                    .appLoadOnStop = Trim(TextBoxLoadOnStOP.Text)
                    .Save()

                End With

                With My.Settings
                    .appChkAlertPop = CheckBoxAlertPop.Checked
                    .appChkOfflinePop = CheckBoxOfflinePop.Checked
                    .appChkRecMsgPop = CheckBoxMsgPop.Checked
                    .Save()

                End With

                With My.Settings
                    .appDisplayEmergent = CheckBoxEmergentAlert.Checked
                    .appDisplayGateway = CheckBoxGateWayAlert.Checked
                    .appDisplayOverspeed = CheckBoxOverSpeedAlert.Checked
                    .appDisplayPowerCut = CheckBoxPowerCutAlert.Checked
                    .Save()

                End With

                ' Copies column-visibility flags from the monitor display control. Several names
                ' differ between the control and the setting; for example .appColumnVolShow goes
                ' to appcolVoltageShow. This block has no Save of its own and relies on the Save
                ' near the end.
                With UserControlDisplayMonitor1
                    ''监控视图设置
                    My.Settings.appcolAngleShow = .appcolAngleShow
                    My.Settings.appColAreaNameShow = .appColAreaNameShow
                    My.Settings.appcolIntervalShow = .appcolIntervalShow
                    My.Settings.appcolIsOnlineShow = .appcolIsOnlineShow
                    My.Settings.appcolIsValideShow = .appcolIsValideShow
                    My.Settings.appcolLatitudeShow = .appcolLatitudeShow
                    My.Settings.appcolLongtitudeShow = .appcolLongtitudeShow
                    My.Settings.appColumnIsLoadOnShow = .appColumnIsLoadOnShow
                    My.Settings.appColumnMemoShow = .appColumnMemoShow
                    My.Settings.appColumnTerminalIDShow = .appColumnTerminalIDShow
                    My.Settings.appcolAltitudeShow = .appColumnAltitudeShow
                    My.Settings.appcolDistanceShow = .appColumnDistanceShow
                    My.Settings.appcolVoltageShow = .appColumnVolShow
                    My.Settings.appcolTempShow = .appColumnTempShow
                    My.Settings.appcolOilShow = .appColumnOilShow
                    My.Settings.appcolPresureShow = .appColumnPresureShow
                    My.Settings.appcolWeightShow = .appColumnWeightShow
                End With

            Catch

            End Try
            ' Kept in its own Try so that it is still stored when the block above failed partway.
            ' It is also persisted only by the final Save.
            Try
                With My.Settings
                    .appIsCheckLoadOn = CheckBoxIsCheckLoadon.Checked
                End With
            Catch

            End Try

            ' Writes the server IP and the trimmed port text to the INI file. A failure is logged
            ' as Critical under the label btnServerConfigOk_Click, and the method carries on.
            Try
                '监控配置
                FrmMain.iniManager.WriteIni(EnumINI.serverIP, UserControlIPAddr1.IP, "")
                FrmMain.iniManager.WriteIni(EnumINI.serverPort, Trim(Me.txtServerConfigPort.Text), "")
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "btnServerConfigOk_Click")
            End Try

            '速度油量
            Try
                ' Writes the four thresholds from the oil/speed control to their INI keys, each
                ' with an empty third argument. Any failure here is swallowed without logging.
                With UserControlOilSpeedGateMain

                    FrmMain.iniManager.WriteIni(EnumINI.lowSpeedValue, .LowSpeedGate, "") '速度下限
                    FrmMain.iniManager.WriteIni(EnumINI.overSpeedValue, .OverSpeedGate, "") '速度上限
                    FrmMain.iniManager.WriteIni(EnumINI.oilAddValue, .OilAddGate, "") '油量上浮
                    FrmMain.iniManager.WriteIni(EnumINI.oilSubValue, .OilSubGate, "") '油量下浮
                End With
            Catch

            End Try

            ' This Save is what persists the column flags and appIsCheckLoadOn, which no earlier
            ' step saved.
            My.Settings.Save()

            ' Reached whenever nothing escaped to the outer Catch, even if an inner block failed
            ' silently.
            Me.Close()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonMonitorDisplayOK_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Saved immediately on each toggle; the save button never writes appOilCorrect.
    ''' </summary>
    Private Sub CheckBoxOilCorrect_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOilCorrect.CheckedChanged
        With My.Settings
            .appOilCorrect = CheckBoxOilCorrect.Checked
            .Save()
        End With
    End Sub

    Private Sub CheckBoxNormalOilReportByTime_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNormalOilReportByTime.CheckedChanged
        With My.Settings
            .appNormalOilReportByTime = CheckBoxNormalOilReportByTime.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Switching between the interval radio buttons raises CheckedChanged on both the button being
    ''' cleared and the one being set. So one click runs two of these handlers, each saving its own
    ''' flag.
    ''' </summary>
    Private Sub RadioButtonDisable_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntervalDisable.CheckedChanged
        With My.Settings
            .appIntervalDisable = RadioButtonIntervalDisable.Checked
            .Save()
        End With
    End Sub

    Private Sub RadioButtonDisplayOri_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntervalDisplayOri.CheckedChanged
        With My.Settings
            .appIntervalOri = RadioButtonIntervalDisplayOri.Checked
            .Save()
        End With
    End Sub

    Private Sub RadioButtonDisplayBoolean_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntervalDisplayBoolean.CheckedChanged
        With My.Settings
            .appIntervalBoolean = RadioButtonIntervalDisplayBoolean.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Stored per keystroke only here; the save button does not write appIntervalHeader.
    ''' </summary>
    Private Sub TextBoxInterval_TextChanged(sender As Object, e As EventArgs) Handles TextBoxInterval.TextChanged
        With My.Settings

            .appIntervalHeader = Trim(TextBoxInterval.Text)
            .Save()
        End With
    End Sub

    Private Sub CheckBoxExtendReportTemp_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxExtendReportTemp.CheckedChanged
        With My.Settings
            .appShowTempReport = CheckBoxExtendReportTemp.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Each sound-picker event stores the choice twice: in My.Settings for persistence and in a
    ''' same-named variable outside it, so alert code sees the new sound at once. The same pattern
    ''' repeats for every alert kind below.
    ''' </summary>
    Private Sub UserControlSoundPlayerEmergency_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerEmergency.AlertSoundSelected
        With My.Settings
            .appEmergentWav = ass
            appEmergentWav = ass
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Stores which alarm type the emergency player is bound to, in both places, before saving.
    ''' </summary>
    Private Sub UserControlSoundPlayerEmergency_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerEmergency.AlertTypeSelected
        With My.Settings
            .appEmergent = at
            appEmergent = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same two-place store for the offline alert sound.
    ''' </summary>
    Private Sub UserControlSoundPlayerOffLine_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerOffLine.AlertSoundSelected
        With My.Settings
            .appOfflineWave = ass
            appOfflineWave = ass
            .Save()
        End With
    End Sub

    Private Sub UserControlSoundPlayerOffLine_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerOffLine.AlertTypeSelected
        With My.Settings
            .appOffline = at
            appOffline = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern for the online alert sound; the setting is appOnLineWave and the type is
    ''' appOnline.
    ''' </summary>
    Private Sub UserControlSoundPlayerOnline_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerOnline.AlertSoundSelected
        With My.Settings
            .appOnLineWave = ass
            appOnLineWave = ass
            .Save()
        End With
    End Sub

    Private Sub UserControlSoundPlayerOnline_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerOnline.AlertTypeSelected
        With My.Settings
            .appOnline = at
            appOnline = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern for the moving alert.
    ''' </summary>
    Private Sub UserControlSoundPlayerMoving_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerMoving.AlertSoundSelected
        With My.Settings
            .appMovingWave = ass
            appMovingWave = ass
            .Save()
        End With
    End Sub

    Private Sub UserControlSoundPlayerMoving_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerMoving.AlertTypeSelected
        With My.Settings
            .appMoving = at
            appMoving = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern for the overspeed alert.
    ''' </summary>
    Private Sub UserControlSoundPlayerOverSpeed_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerOverSpeed.AlertSoundSelected
        With My.Settings
            .appOverspeedWave = ass
            appOverspeedWave = ass
            .Save()
        End With
    End Sub

    Private Sub UserControlSoundPlayerOverSpeed_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerOverSpeed.AlertTypeSelected
        With My.Settings
            .appOverspeed = at
            appOverspeed = at
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Same pattern for the power-cut alert.
    ''' </summary>
    Private Sub UserControlSoundPlayerPowerCut_AlertSoundSelected(sender As Object, ass As EnumALertSoundType) Handles UserControlSoundPlayerPowerCut.AlertSoundSelected
        With My.Settings
            .appPowerCutWave = ass
            appPowerCutWave = ass
            .Save()
        End With
    End Sub

    Private Sub UserControlSoundPlayerPowerCut_AlertTypeSelected(sender As Object, at As EnumGBAlarm) Handles UserControlSoundPlayerPowerCut.AlertTypeSelected
        With My.Settings
            .appPowerCut = at
            appPowerCut = at
            .Save()
        End With
    End Sub

    Private Sub TabControlSystemConfig_Click(sender As Object, e As EventArgs) Handles TabControlSystemConfig.Click

    End Sub

    ''' <summary>
    ''' The on/off flag is saved here; the interval comes from the masked text box handler below.
    ''' </summary>
    Private Sub CheckBoxAutoTakeScreen_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutoTakeScreen.CheckedChanged
        With My.Settings
            .appAutoTakeScreen = CheckBoxAutoTakeScreen.Checked
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' One handler serves both MaskInputRejected and TextChanged, which is why e is typed as
    ''' EventArgs; MaskInputRejectedEventArgs derives from it.
    ''' </summary>
    Private Sub MaskedTextBoxAutoTakeScreen_MaskInputRejected(sender As Object, e As EventArgs) Handles MaskedTextBoxAutoTakeScreen.MaskInputRejected, MaskedTextBoxAutoTakeScreen.TextChanged
        ' Text that is not a number, empty text too, is never stored, so clearing the box keeps the
        ' last saved interval.
        If IsNumeric(MaskedTextBoxAutoTakeScreen.Text) Then
            With My.Settings
                .appAutoTakeScreenInterval = MaskedTextBoxAutoTakeScreen.Text
                .Save()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Saved immediately; the wave file path for this feature is only saved by the save button.
    ''' </summary>
    Private Sub CheckBoxIsOpenVoiceBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxIsOpenVoiceBox.CheckedChanged
        With My.Settings
            .appIsOpenVoiceBox = CheckBoxIsOpenVoiceBox.Checked
            .Save()
        End With
    End Sub

    Private Sub YnButtonOpenVoiceBoxWav_Click(sender As Object, e As EventArgs) Handles YnButtonOpenVoiceBoxWav.Click
        ' Only OK or Yes copies the file name into the box. Cancel or any other result leaves the
        ' current path unchanged, and nothing is saved until the save button is pressed.
        Select Case OpenFileDialog.ShowDialog(Me)
            Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                TextBoxVoiceBoxWavePath.Text = OpenFileDialog.FileName
        End Select
    End Sub
End Class
