' Copies user settings from My.Settings into public module fields once, when the module is first
' used, so the rest of the program reads plain fields instead of the settings store. Each field
' holds the value from that moment only: later changes to My.Settings are not seen here unless a
' field is assigned again. Several fields take their value from a setting key with a different
' name, so look up the key on the right-hand side, not the field name.
Imports CommonDll
Imports System.Security.Cryptography
Imports System.Web

Partial Public Module publicModule
    ''' <summary>
    ''' Read from the appCloseTipsBaloon setting even though the field is named isCloseNotify.
    ''' </summary>
    Public isCloseNotify As Boolean = My.Settings.appCloseTipsBaloon

    ''' <summary>
    ''' Four display flags, one each for gateway, overspeed, power-cut and emergent alerts, copied
    ''' straight from the settings of the same names.
    ''' </summary>
    Public appDisplayGateway As Boolean = My.Settings.appDisplayGateway
    Public appDisplayOverspeed As Boolean = My.Settings.appDisplayOverspeed
    Public appDisplayPowerCut As Boolean = My.Settings.appDisplayPowerCut
    Public appDisplayEmergent As Boolean = My.Settings.appDisplayEmergent

    Public appIsPopupEmergencyAlert As Boolean = My.Settings.appIsPopupEmergencyAlert

    ''' <summary>
    ''' Integer settings come in pairs for each alert kind, a plain value and a Wav or Wave
    ''' companion; the suffix spelling differs between pairs, so match each field to its key
    ''' exactly.
    ''' </summary>
    Public appEmergent As Integer = My.Settings.appEmergent
    Public appEmergentWav As Integer = My.Settings.appEmergentWav
    Public appOverspeed As Integer = My.Settings.appOverspeed
    Public appOverspeedWave As Integer = My.Settings.appOverspeedWave
    Public appPowerCut As Integer = My.Settings.appPowerCut
    Public appPowerCutWave As Integer = My.Settings.appPowerCutWave
    Public appMoving As Integer = My.Settings.appMoving
    Public appMovingWave As Integer = My.Settings.appMovingWave
    Public appOnline As Integer = My.Settings.appOnline
    Public appOnLineWave As Integer = My.Settings.appOnLineWave
    Public appOffline As Integer = My.Settings.appOffline
    Public appOfflineWave As Integer = My.Settings.appOfflineWave
    ''' <summary>
    ''' 是否显示queryloll的间隔，真为15秒，假为归零10秒
    ''' </summary>
    Public appIntervalBoolean As Boolean = My.Settings.appIntervalBoolean
    ''' <summary>
    ''' 停止queryloll
    ''' </summary>
    Public appIntervalDisable As Boolean = My.Settings.appIntervalDisable
    ''' <summary>
    ''' Loaded with the other interval flags but carries no description of its own.
    ''' </summary>
    Public appIntervalOri As Boolean = My.Settings.appIntervalOri

    ''' <summary>
    ''' 油表在ACC禁用时的定值
    ''' </summary>
    Public appLoadOnTrueStr As String = My.Settings.appLoadOnTrue
    ''' <summary>
    ''' 油表正变化值
    ''' </summary>
    Public appLoadOnFalseStr As String = My.Settings.appLoadOnFalse
    ''' <summary>
    ''' 油表在ACC禁用时的变化值
    ''' </summary>
    Public appLoadOnStopStr As String = My.Settings.appLoadOnStop
    ''' <summary>
    ''' 海拔状态字定义
    ''' </summary>
    Public appUserConfigAltitudeEnabled As Boolean = My.Settings.appUserConfigAltitudeEnabled


    ''' <summary>
    ''' 海拔状态字定义
    ''' </summary>
    Public appUserConfigAltitudeTrueStr As String = My.Settings.appUserConfigAltitudeTrue
    ''' <summary>
    ''' 海拔状态字定义
    ''' </summary>
    Public appUserConfigAltitudeZeroStr As String = My.Settings.appUserConfigAltitudeZero
    ''' <summary>
    ''' 海拔状态字定义
    ''' </summary>
    Public appUserConfigAltitudeFalseStr As String = My.Settings.appUserConfigAltitudeFalse
    ''' <summary>
    ''' 海拔状态字定义表头
    ''' </summary>
    Public appUserConfigAltitudeHeaderStr As String = My.Settings.appUserConfigAltitudeHeader
    ''' <summary>
    ''' 电压状态字定义
    ''' </summary>
    Public appUserConfigVoltageEnable As Boolean = My.Settings.appUserConfigVoltageEnable

    ''' <summary>
    ''' 电压状态字定义
    ''' </summary>
    Public appUserConfigVoltageTrue As String = My.Settings.appUserConfigVoltageTrue
    ''' <summary>
    ''' 电压状态字定义
    ''' </summary>
    Public appUserConfigVoltageZero As String = My.Settings.appUserConfigVoltageZero
    ''' <summary>
    ''' 电压状态字定义
    ''' </summary>
    Public appUserConfigVoltageFalse As String = My.Settings.appUserConfigVoltageFalse


    ''' <summary>
    ''' Header text for the voltage entry, read alongside the voltage enable flag and the True, Zero
    ''' and False strings above.
    ''' </summary>
    Public appUserConfigVoltageHeader As String = My.Settings.appUserConfigVoltageHeader
    ''' <summary>
    ''' 油量放大倍数用户定义表头
    ''' </summary>
    Public appLoadOnHeader As String = My.Settings.appLoadOnHeader

    ''' <summary>
    ''' 是否自动归零里程，油量，海拔，载重
    ''' </summary>
    Public appZeroRefresh As Boolean = My.Settings.appZeroRefresh

    ''' <summary>
    ''' Read from the autoSaveAlertImage key, which has no "app" prefix.
    ''' </summary>
    Public appAutoSaveAlertImage As Boolean = My.Settings.autoSaveAlertImage

    ''' <summary>
    ''' Read from the appAlertCenter key.
    ''' </summary>
    Public appAutoCenterWhenAlert As Boolean = My.Settings.appAlertCenter

    ''' <summary>
    ''' Column visibility flags, each read from an appcol...Show key; the pressure column keeps the
    ''' spelling Presure in both the field and the key.
    ''' </summary>
    Public colOilEnable As Boolean = My.Settings.appcolOilShow
    Public colDistanceEnable As Boolean = My.Settings.appcolDistanceShow
    Public colTempEnable As Boolean = My.Settings.appcolTempShow
    Public colVoltageEnable As Boolean = My.Settings.appcolVoltageShow
    Public colAltitudeEnable As Boolean = My.Settings.appcolAltitudeShow
    Public colWeightEnable As Boolean = My.Settings.appcolWeightShow
    Public colPresureEnable As Boolean = My.Settings.appcolPresureShow

End Module
