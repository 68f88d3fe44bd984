Imports CommonDll
Imports WindowsControlLibrary


Partial Public Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' Each group of assignments sits in its own Try with an empty Catch, so a failure in one group
    ''' stops only the rest of that group. Controls set before the failing line keep their new
    ''' value, those after it keep their designer values, and later groups still load. Only an
    ''' exception that escapes those inner blocks reaches the outer handler, which logs it as
    ''' Critical.
    ''' </summary>
    Private Sub Systemconfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Try
                ' Any setting that is not already the target type goes through Visual Basic's
                ' implicit conversion. A value that cannot convert throws and skips every
                ' remaining line of this group, down to the service address.
                Me.MaskedTextBoxSearchMinRadius.Text = My.Settings.appSearchRadiusMin
                Me.MaskedTextBoxSearchMinVehicleCount.Text = My.Settings.appSearchMinVehicleCount
                Me.MaskedTextBoxSearchMaxRadius.Text = My.Settings.appSearchRadiusMax
                Me.TextBoxDomain.Text = My.Settings.appDomain
                ' The save path label is filled from ClassVoiceBox rather than from My.Settings,
                ' so it shows whatever that class reports at load time.
                YLabelVoiceBoxFileSavePath.Text = ClassVoiceBox.GetRecordPath()
                CheckBoxIsOpenVoiceBox.Checked = My.Settings.appIsOpenVoiceBox
                TextBoxVoiceBoxWavePath.Text = My.Settings.appVoiceBoxWavPath
                Me.CheckBoxCloseTipBaloon.Checked = My.Settings.appCloseTipsBaloon
                Me.MaskedTextBoxSingleDisplayTime.Text = My.Settings.appSingleRefreshTime
                Me.MaskedTextBoxTotalRefreshTime.Text = My.Settings.appTotalRefreshTime
                Me.MaskedTextBoxFilterCount.Text = My.Settings.appFilterCount
                Me.CheckBoxIsPopupPhoto.Checked = My.Settings.appIsPopupPhoto
                Me.MaskedTextBoxAutoTakeScreen.Text = My.Settings.appAutoTakeScreenInterval
                Me.CheckBoxAutoTakeScreen.Checked = My.Settings.appAutoTakeScreen
                Me.TextBox3GCall.Text = My.Settings.app3GCall
                Me.CheckBoxAutoSaveAlertImage.Checked = My.Settings.autoSaveAlertImage
                Me.MaskedTextBoxEmergencyPhone.Text = My.Settings.appEmergencyPhone
                Me.TextBoxServiceAddr.Text = My.Settings.appServiceAddr

            Catch ex As Exception

            End Try

            'value
            Try
                ' The voltage control receives a header, the captions for true, false and zero,
                ' and an enable flag; the altitude block below fills the same five properties from
                ' its own settings.
                With Me.UserControlUserConfigVoltage
                    .userConfigFalse = My.Settings.appUserConfigVoltageFalse
                    .UserConfigHeader = My.Settings.appUserConfigVoltageHeader
                    .UserConfigIsEnable = My.Settings.appUserConfigVoltageEnable
                    .userConfigTrue = My.Settings.appUserConfigVoltageTrue
                    .userConfigZero = My.Settings.appUserConfigVoltageZero
                End With
                Me.CheckBoxIsPopupEmergyAlert.Checked = My.Settings.appIsPopupEmergencyAlert
            Catch ex As Exception

            End Try

            ' altitude
            Try
                With Me.UserControlUserConfigAltitude
                    .userConfigFalse = My.Settings.appUserConfigAltitudeFalse
                    .UserConfigHeader = My.Settings.appUserConfigAltitudeHeader
                    .UserConfigIsEnable = My.Settings.appUserConfigAltitudeEnabled
                    .userConfigTrue = My.Settings.appUserConfigAltitudeTrue
                    .userConfigZero = My.Settings.appUserConfigAltitudeZero
                End With
            Catch ex As Exception

            End Try

            'main config
            Try
                ' These four values come from shared members, not My.Settings. When the text
                ' differs, setting TextBoxUserName and TextBoxAppTitle here raises their
                ' TextChanged handlers, which write the same values straight back to the INI file.
                Me.TextBoxUserName.Text = appCopyRight
                Me.UserControlIPAddr1.IP = serverIP
                Me.txtServerConfigPort.Text = serverPort
                Me.TextBoxAppTitle.Text = appDisplayTitle
                ' Changing Checked raises CheckedChanged, and for a check box with a handler in
                ' this class, that handler stores the value just read and calls My.Settings.Save.
                Me.CheckBoxAlertCenter.Checked = My.Settings.appAlertCenter
                Me.CheckBoxIsCheckLoadon.Checked = My.Settings.appIsCheckLoadOn
            Catch ex As Exception

            End Try

            Try
                With My.Settings
                    ' When these buttons share a parent, WinForms unchecks the siblings of a
                    ' button set to True, so the later line wins. For example, if
                    ' appIntervalBoolean and appIntervalDisable are both True, only the Disable
                    ' button ends up checked. If all three are False, the buttons keep whatever
                    ' state they had.
                    Me.RadioButtonIntervalDisplayBoolean.Checked = .appIntervalBoolean
                    Me.RadioButtonIntervalDisplayOri.Checked = .appIntervalOri
                    Me.RadioButtonIntervalDisable.Checked = .appIntervalDisable
                    Me.CheckBoxExtendReportTemp.Checked = .appShowTempReport
                End With
            Catch ex As Exception

            End Try


            Try
                ' Several monitor properties are named differently from the settings they read:
                ' appColumnOilShow takes appcolOilShow, and appColumnVolShow takes
                ' appcolVoltageShow. Keep each pair matched when renaming either side.
                With Me.UserControlDisplayMonitor1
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


            ' Oil and so on
            Try
                Me.CheckBoxNormalOilReportByTime.Checked = My.Settings.appNormalOilReportByTime
                Me.TextBoxLoadOnHeader.Text = My.Settings.appLoadOnHeader
                Me.TextBoxLoadOnTrue.Text = My.Settings.appLoadOnTrue
                Me.TextBoxLoadOnFalse.Text = My.Settings.appLoadOnFalse
                Me.TextBoxLoadOnStOP.Text = My.Settings.appLoadOnStop
            Catch ex As Exception

            End Try




            Try

                Me.CheckBoxExitClr.Checked = My.Settings.appExitClrObj
                Me.CheckBoxOilPercent.Checked = My.Settings.appOilPercent
                Me.CheckBoxShowCheckAll.Checked = My.Settings.appShowCheckAll
                Me.CheckBoxShowDailyReport.Checked = My.Settings.appShowDailyReport
            Catch ex As Exception

            End Try

            ' alarm cofig
            Try
                Me.CheckBoxEmergentAlert.Checked = My.Settings.appDisplayEmergent
                Me.CheckBoxGateWayAlert.Checked = My.Settings.appDisplayGateway
                Me.CheckBoxPowerCutAlert.Checked = My.Settings.appDisplayPowerCut
                Me.CheckBoxOverSpeedAlert.Checked = My.Settings.appDisplayOverspeed
                Me.CheckBoxMonitorTool.Checked = My.Settings.appMonitorTool
                Me.CheckBoxVehicleTree.Checked = My.Settings.appVehicleTree
            Catch ex As Exception

            End Try


            Try

                ' Each of the six sound player controls gets a wave file setting and an alert type
                ' setting for one event kind: online, offline, emergency, moving, power cut and
                ' over speed. A failure in one player skips the players set after it.
                With Me.UserControlSoundPlayerOnline
                    .SetAlertSound(My.Settings.appOnLineWave)
                    .SetAlertType(My.Settings.appOnline)
                End With

                With Me.UserControlSoundPlayerOffLine
                    .SetAlertSound(My.Settings.appOfflineWave)
                    .SetAlertType(My.Settings.appOffline)
                End With

                With Me.UserControlSoundPlayerEmergency
                    .SetAlertSound(My.Settings.appEmergentWav)
                    .SetAlertType(My.Settings.appEmergent)
                End With

                With Me.UserControlSoundPlayerMoving
                    .SetAlertSound(My.Settings.appMovingWave)
                    .SetAlertType(My.Settings.appMoving)
                End With

                With Me.UserControlSoundPlayerPowerCut
                    .SetAlertSound(My.Settings.appPowerCutWave)
                    .SetAlertType(My.Settings.appPowerCut)
                End With

                With Me.UserControlSoundPlayerOverSpeed
                    .SetAlertSound(My.Settings.appOverspeedWave)
                    .SetAlertType(My.Settings.appOverspeed)
                End With

            Catch ex As Exception

            End Try

            Try
                ' All four of these check boxes have handlers further down, so loading a value
                ' that differs from the designer state triggers an immediate save of that value.
                Me.CheckBoxAlertPop.Checked = My.Settings.appChkAlertPop
                Me.CheckBoxMsgPop.Checked = My.Settings.appChkRecMsgPop
                Me.CheckBoxOfflinePop.Checked = My.Settings.appChkOfflinePop
                Me.CheckBoxZeroRefresh.Checked = My.Settings.appZeroRefresh
            Catch ex As Exception

            End Try

            Try
                Me.CheckBoxIsVnoAlwaysDisplayed.Checked = My.Settings.appIsVnoAlwaysDisplayed
                Me.CheckBoxOilCorrect.Checked = My.Settings.appOilCorrect
            Catch ex As Exception

            End Try

            'OilSpeedGate
            Try
                ' The four gate values come from shared string members rather than My.Settings.
                ' Each one is checked for emptiness before it is converted.
                With Me.UserControlOilSpeedGateMain
                    Dim strTemp As String = String.Empty
                    ' If the source member is Nothing, strTemp.Length throws, and the catch below
                    ' ends the block before any gate is set.
                    strTemp = oilAddValue
                    ' An empty string falls back to a fixed default: 10 for both oil gates and the
                    ' low speed gate, and 80 for over speed.
                    If strTemp.Length = 0 Then
                        .OilAddGate = 10
                    Else
                        ' CType to UInt16 accepts numeric text from 0 to 65535. Text such as
                        ' "abc", "-1" or "70000" throws, the empty catch swallows it, and the
                        ' gates after this one keep their earlier values. For example, oilAddValue
                        ' "" gives 10, and overSpeedValue "120" gives 120.
                        .OilAddGate = CType(strTemp, UInt16)
                    End If
                    strTemp = oilSubValue
                    If strTemp.Length = 0 Then
                        .OilSubGate = 10
                    Else
                        .OilSubGate = CType(strTemp, UInt16)
                    End If
                    strTemp = overSpeedValue
                    If strTemp.Length = 0 Then
                        .OverSpeedGate = 80
                    Else
                        .OverSpeedGate = CType(strTemp, UInt16)
                    End If

                    strTemp = lowSpeedValue
                    If strTemp.Length = 0 Then
                        .LowSpeedGate = 10
                    Else
                        .LowSpeedGate = CType(strTemp, UInt16)
                    End If
                End With
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Critical level marks a failure outside the per-group blocks, tagged with this
            ' routine's name for the log.
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Systemconfig_Load")
        End Try
    End Sub

    Private Sub CheckBoxIsVnoAlwaysDisplayed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIsVnoAlwaysDisplayed.CheckedChanged
        ' Saving inside the handler makes each toggle persist at once, with no separate save step
        ' on the form.
        My.Settings.appIsVnoAlwaysDisplayed = Me.CheckBoxIsVnoAlwaysDisplayed.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxAlertCenter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAlertCenter.CheckedChanged
        My.Settings.appAlertCenter = Me.CheckBoxAlertCenter.Checked
        My.Settings.Save()
    End Sub

    Private Sub TextBoxAppTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxAppTitle.TextChanged
        ' The title goes to the INI file, not My.Settings; the Save that follows only persists any
        ' pending My.Settings changes. Because TextChanged fires on every keystroke, each
        ' character typed rewrites the INI entry.
        FrmMain.iniManager.WriteIni(EnumINI.appDisplayTitle, TextBoxAppTitle.Text, "")
        My.Settings.Save()

    End Sub

    Private Sub TextBoxUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxUserName.TextChanged
        FrmMain.iniManager.WriteIni(EnumINI.appCopyRight, TextBoxUserName.Text, "")

    End Sub

    Private Sub CheckBoxZeroRefresh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxZeroRefresh.CheckedChanged


        ' Stores the zero refresh choice and saves right away.
        My.Settings.appZeroRefresh = CheckBoxZeroRefresh.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The method name refers to an offline check box, but the Handles clause binds it to
    ''' CheckBoxOfflinePop; the alert and message handlers below follow the same naming.
    ''' </summary>
    Private Sub CheckBoxOffline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOfflinePop.CheckedChanged
        My.Settings.appChkOfflinePop = Me.CheckBoxOfflinePop.Checked
        My.Settings.Save()
    End Sub


    Private Sub CheckBoxAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAlertPop.CheckedChanged
        My.Settings.appChkAlertPop = Me.CheckBoxAlertPop.Checked
        My.Settings.Save()
    End Sub


    Private Sub CheckBoxMsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMsgPop.CheckedChanged
        My.Settings.appChkRecMsgPop = Me.CheckBoxMsgPop.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The monitor tool and vehicle tree toggles each store into their own appMonitorTool or
    ''' appVehicleTree setting.
    ''' </summary>
    Private Sub CheckBoxMonitorTool_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxMonitorTool.CheckedChanged
        My.Settings.appMonitorTool = Me.CheckBoxMonitorTool.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxVehicleTree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVehicleTree.CheckedChanged
        My.Settings.appVehicleTree = Me.CheckBoxVehicleTree.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The four alert display handlers that follow each map one check box to one appDisplay
    ''' setting: emergent, over speed, power cut and gateway.
    ''' </summary>
    Private Sub CheckBoxEmergentAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxEmergentAlert.CheckedChanged
        My.Settings.appDisplayEmergent = Me.CheckBoxEmergentAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxOverSpeedAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOverSpeedAlert.CheckedChanged
        My.Settings.appDisplayOverspeed = Me.CheckBoxOverSpeedAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxPowerCutAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPowerCutAlert.CheckedChanged
        My.Settings.appDisplayPowerCut = Me.CheckBoxPowerCutAlert.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxGateWayAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGateWayAlert.CheckedChanged
        My.Settings.appDisplayGateway = Me.CheckBoxGateWayAlert.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Daily report and check all visibility follow the same store-and-save pattern as the handlers
    ''' above.
    ''' </summary>
    Private Sub CheckBoxShowDailyReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowDailyReport.CheckedChanged
        My.Settings.appShowDailyReport = Me.CheckBoxShowDailyReport.Checked
        My.Settings.Save()
    End Sub

    Private Sub CheckBoxShowCheckAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowCheckAll.CheckedChanged
        My.Settings.appShowCheckAll = Me.CheckBoxShowCheckAll.Checked
        My.Settings.Save()
    End Sub


End Class
