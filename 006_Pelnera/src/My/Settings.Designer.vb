Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.1.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings 自动保存功能"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        'Each setting is written as its value, its default too (Mono writes a setting that holds its default as an empty
        'value, which the next start reads as "" or Color.Empty in place of the default).
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.0.0.1")>  _
        Public Property appVer() As String
            Get
                Return CType(Me("appVer"),String)
            End Get
            Set
                Me("appVer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("GPS")>  _
        Public Property appTitle() As String
            Get
                Return CType(Me("appTitle"),String)
            End Get
            Set
                Me("appTitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appSearchFront() As Boolean
            Get
                Return CType(Me("appSearchFront"),Boolean)
            End Get
            Set
                Me("appSearchFront") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appSearchTwoSide() As Boolean
            Get
                Return CType(Me("appSearchTwoSide"),Boolean)
            End Get
            Set
                Me("appSearchTwoSide") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appSearchBack() As Boolean
            Get
                Return CType(Me("appSearchBack"),Boolean)
            End Get
            Set
                Me("appSearchBack") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appSearchEqual() As Boolean
            Get
                Return CType(Me("appSearchEqual"),Boolean)
            End Get
            Set
                Me("appSearchEqual") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("确定(&O)")>  _
        Public Property btnOKStr() As String
            Get
                Return CType(Me("btnOKStr"),String)
            End Get
            Set
                Me("btnOKStr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("取消")>  _
        Public Property btnCancleStr() As String
            Get
                Return CType(Me("btnCancleStr"),String)
            End Get
            Set
                Me("btnCancleStr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
        Public Property appAlertColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("appAlertColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("appAlertColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appAutoScroll() As Boolean
            Get
                Return CType(Me("appAutoScroll"),Boolean)
            End Get
            Set
                Me("appAutoScroll") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appCarFont() As Boolean
            Get
                Return CType(Me("appCarFont"),Boolean)
            End Get
            Set
                Me("appCarFont") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0, 0, 255")>  _
        Public Property appLoadOnColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("appLoadOnColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("appLoadOnColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0, 0, 0")>  _
        Public Property appLoadOffColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("appLoadOffColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("appLoadOffColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appIsVnoAlwaysDisplayed() As Boolean
            Get
                Return CType(Me("appIsVnoAlwaysDisplayed"),Boolean)
            End Get
            Set
                Me("appIsVnoAlwaysDisplayed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appAlertCenter() As Boolean
            Get
                Return CType(Me("appAlertCenter"),Boolean)
            End Get
            Set
                Me("appAlertCenter") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("128")>  _
        Public Property appZoneNum() As Integer
            Get
                Return CType(Me("appZoneNum"),Integer)
            End Get
            Set
                Me("appZoneNum") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0, 128, 255")>  _
        Public Property appCarLabelColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("appCarLabelColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("appCarLabelColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property appRegCode() As String
            Get
                Return CType(Me("appRegCode"),String)
            End Get
            Set
                Me("appRegCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property appUserName() As String
            Get
                Return CType(Me("appUserName"),String)
            End Get
            Set
                Me("appUserName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property appPassword() As String
            Get
                Return CType(Me("appPassword"),String)
            End Get
            Set
                Me("appPassword") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property appRemLogin() As Boolean
            Get
                Return CType(Me("appRemLogin"),Boolean)
            End Get
            Set
                Me("appRemLogin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("40")>  _
        Public Property appTrackLine() As Integer
            Get
                Return CType(Me("appTrackLine"),Integer)
            End Get
            Set
                Me("appTrackLine") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 38, 255, 0")>  _
        Public Property appTrackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("appTrackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("appTrackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appZeroRefresh() As Boolean
            Get
                Return CType(Me("appZeroRefresh"),Boolean)
            End Get
            Set
                Me("appZeroRefresh") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appChkOfflinePop() As Boolean
            Get
                Return CType(Me("appChkOfflinePop"),Boolean)
            End Get
            Set
                Me("appChkOfflinePop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appChkAlertPop() As Boolean
            Get
                Return CType(Me("appChkAlertPop"),Boolean)
            End Get
            Set
                Me("appChkAlertPop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appChkRecMsgPop() As Boolean
            Get
                Return CType(Me("appChkRecMsgPop"),Boolean)
            End Get
            Set
                Me("appChkRecMsgPop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("公共信息")>  _
        Public Property appAdvStr() As String
            Get
                Return CType(Me("appAdvStr"),String)
            End Get
            Set
                Me("appAdvStr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("500")>  _
        Public Property appAdvTime() As Integer
            Get
                Return CType(Me("appAdvTime"),Integer)
            End Get
            Set
                Me("appAdvTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appSpeechEnable() As Boolean
            Get
                Return CType(Me("appSpeechEnable"),Boolean)
            End Get
            Set
                Me("appSpeechEnable") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appMonitorTool() As Boolean
            Get
                Return CType(Me("appMonitorTool"),Boolean)
            End Get
            Set
                Me("appMonitorTool") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appVehicleTree() As Boolean
            Get
                Return CType(Me("appVehicleTree"),Boolean)
            End Get
            Set
                Me("appVehicleTree") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appDisplayEmergent() As Boolean
            Get
                Return CType(Me("appDisplayEmergent"),Boolean)
            End Get
            Set
                Me("appDisplayEmergent") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appDisplayPowerCut() As Boolean
            Get
                Return CType(Me("appDisplayPowerCut"),Boolean)
            End Get
            Set
                Me("appDisplayPowerCut") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appDisplayOverspeed() As Boolean
            Get
                Return CType(Me("appDisplayOverspeed"),Boolean)
            End Get
            Set
                Me("appDisplayOverspeed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appDisplayGateway() As Boolean
            Get
                Return CType(Me("appDisplayGateway"),Boolean)
            End Get
            Set
                Me("appDisplayGateway") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("36.687")>  _
        Public Property appCurrentLa() As Double
            Get
                Return CType(Me("appCurrentLa"),Double)
            End Get
            Set
                Me("appCurrentLa") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("117.05")>  _
        Public Property appCurrentLon() As Double
            Get
                Return CType(Me("appCurrentLon"),Double)
            End Get
            Set
                Me("appCurrentLon") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("13")>  _
        Public Property appCurrentZoom() As Integer
            Get
                Return CType(Me("appCurrentZoom"),Integer)
            End Get
            Set
                Me("appCurrentZoom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("180452553")>  _
        Public Property appCureentMap() As Integer
            Get
                Return CType(Me("appCureentMap"),Integer)
            End Get
            Set
                Me("appCureentMap") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appShowDetails() As Boolean
            Get
                Return CType(Me("appShowDetails"),Boolean)
            End Get
            Set
                Me("appShowDetails") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appShowDailyReport() As Boolean
            Get
                Return CType(Me("appShowDailyReport"),Boolean)
            End Get
            Set
                Me("appShowDailyReport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appShowCheckAll() As Boolean
            Get
                Return CType(Me("appShowCheckAll"),Boolean)
            End Get
            Set
                Me("appShowCheckAll") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appOilPercent() As Boolean
            Get
                Return CType(Me("appOilPercent"),Boolean)
            End Get
            Set
                Me("appOilPercent") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appExitClrObj() As Boolean
            Get
                Return CType(Me("appExitClrObj"),Boolean)
            End Get
            Set
                Me("appExitClrObj") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("是")>  _
        Public Property appLoadOnTrue() As String
            Get
                Return CType(Me("appLoadOnTrue"),String)
            End Get
            Set
                Me("appLoadOnTrue") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("否")>  _
        Public Property appLoadOnFalse() As String
            Get
                Return CType(Me("appLoadOnFalse"),String)
            End Get
            Set
                Me("appLoadOnFalse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("载客")>  _
        Public Property appLoadOnHeader() As String
            Get
                Return CType(Me("appLoadOnHeader"),String)
            End Get
            Set
                Me("appLoadOnHeader") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("停")>  _
        Public Property appLoadOnStop() As String
            Get
                Return CType(Me("appLoadOnStop"),String)
            End Get
            Set
                Me("appLoadOnStop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolLongtitudeShow() As Boolean
            Get
                Return CType(Me("appcolLongtitudeShow"),Boolean)
            End Get
            Set
                Me("appcolLongtitudeShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolLatitudeShow() As Boolean
            Get
                Return CType(Me("appcolLatitudeShow"),Boolean)
            End Get
            Set
                Me("appcolLatitudeShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolAngleShow() As Boolean
            Get
                Return CType(Me("appcolAngleShow"),Boolean)
            End Get
            Set
                Me("appcolAngleShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolIsValideShow() As Boolean
            Get
                Return CType(Me("appcolIsValideShow"),Boolean)
            End Get
            Set
                Me("appcolIsValideShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolIsOnlineShow() As Boolean
            Get
                Return CType(Me("appcolIsOnlineShow"),Boolean)
            End Get
            Set
                Me("appcolIsOnlineShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appColumnTerminalIDShow() As Boolean
            Get
                Return CType(Me("appColumnTerminalIDShow"),Boolean)
            End Get
            Set
                Me("appColumnTerminalIDShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appColumnOtherShow() As Boolean
            Get
                Return CType(Me("appColumnOtherShow"),Boolean)
            End Get
            Set
                Me("appColumnOtherShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appColumnIsLoadOnShow() As Boolean
            Get
                Return CType(Me("appColumnIsLoadOnShow"),Boolean)
            End Get
            Set
                Me("appColumnIsLoadOnShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appColumnMemoShow() As Boolean
            Get
                Return CType(Me("appColumnMemoShow"),Boolean)
            End Get
            Set
                Me("appColumnMemoShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appColAreaNameShow() As Boolean
            Get
                Return CType(Me("appColAreaNameShow"),Boolean)
            End Get
            Set
                Me("appColAreaNameShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolIntervalShow() As Boolean
            Get
                Return CType(Me("appcolIntervalShow"),Boolean)
            End Get
            Set
                Me("appcolIntervalShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property appUserNameLen() As Integer
            Get
                Return CType(Me("appUserNameLen"),Integer)
            End Get
            Set
                Me("appUserNameLen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property appUserPassLen() As Integer
            Get
                Return CType(Me("appUserPassLen"),Integer)
            End Get
            Set
                Me("appUserPassLen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appOilCorrect() As Boolean
            Get
                Return CType(Me("appOilCorrect"),Boolean)
            End Get
            Set
                Me("appOilCorrect") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appNormalOilReportByTime() As Boolean
            Get
                Return CType(Me("appNormalOilReportByTime"),Boolean)
            End Get
            Set
                Me("appNormalOilReportByTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("间隔")>  _
        Public Property appIntervalHeader() As String
            Get
                Return CType(Me("appIntervalHeader"),String)
            End Get
            Set
                Me("appIntervalHeader") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIntervalBoolean() As Boolean
            Get
                Return CType(Me("appIntervalBoolean"),Boolean)
            End Get
            Set
                Me("appIntervalBoolean") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIntervalOri() As Boolean
            Get
                Return CType(Me("appIntervalOri"),Boolean)
            End Get
            Set
                Me("appIntervalOri") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appIntervalDisable() As Boolean
            Get
                Return CType(Me("appIntervalDisable"),Boolean)
            End Get
            Set
                Me("appIntervalDisable") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appLoginMode() As Integer
            Get
                Return CType(Me("appLoginMode"),Integer)
            End Get
            Set
                Me("appLoginMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appShowTempReport() As Boolean
            Get
                Return CType(Me("appShowTempReport"),Boolean)
            End Get
            Set
                Me("appShowTempReport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("海拔")>  _
        Public Property appUserConfigAltitudeHeader() As String
            Get
                Return CType(Me("appUserConfigAltitudeHeader"),String)
            End Get
            Set
                Me("appUserConfigAltitudeHeader") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appUserConfigAltitudeEnabled() As Boolean
            Get
                Return CType(Me("appUserConfigAltitudeEnabled"),Boolean)
            End Get
            Set
                Me("appUserConfigAltitudeEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("未知")>  _
        Public Property appUserConfigAltitudeTrue() As String
            Get
                Return CType(Me("appUserConfigAltitudeTrue"),String)
            End Get
            Set
                Me("appUserConfigAltitudeTrue") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("未知")>  _
        Public Property appUserConfigAltitudeFalse() As String
            Get
                Return CType(Me("appUserConfigAltitudeFalse"),String)
            End Get
            Set
                Me("appUserConfigAltitudeFalse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("未知")>  _
        Public Property appUserConfigAltitudeZero() As String
            Get
                Return CType(Me("appUserConfigAltitudeZero"),String)
            End Get
            Set
                Me("appUserConfigAltitudeZero") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolOilShow() As Boolean
            Get
                Return CType(Me("appcolOilShow"),Boolean)
            End Get
            Set
                Me("appcolOilShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolDistanceShow() As Boolean
            Get
                Return CType(Me("appcolDistanceShow"),Boolean)
            End Get
            Set
                Me("appcolDistanceShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolTempShow() As Boolean
            Get
                Return CType(Me("appcolTempShow"),Boolean)
            End Get
            Set
                Me("appcolTempShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolAltitudeShow() As Boolean
            Get
                Return CType(Me("appcolAltitudeShow"),Boolean)
            End Get
            Set
                Me("appcolAltitudeShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appcolVoltageShow() As Boolean
            Get
                Return CType(Me("appcolVoltageShow"),Boolean)
            End Get
            Set
                Me("appcolVoltageShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("无")>  _
        Public Property appUserConfigVoltageFalse() As String
            Get
                Return CType(Me("appUserConfigVoltageFalse"),String)
            End Get
            Set
                Me("appUserConfigVoltageFalse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("无")>  _
        Public Property appUserConfigVoltageTrue() As String
            Get
                Return CType(Me("appUserConfigVoltageTrue"),String)
            End Get
            Set
                Me("appUserConfigVoltageTrue") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("无")>  _
        Public Property appUserConfigVoltageZero() As String
            Get
                Return CType(Me("appUserConfigVoltageZero"),String)
            End Get
            Set
                Me("appUserConfigVoltageZero") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appUserConfigVoltageEnable() As Boolean
            Get
                Return CType(Me("appUserConfigVoltageEnable"),Boolean)
            End Get
            Set
                Me("appUserConfigVoltageEnable") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("电压")>  _
        Public Property appUserConfigVoltageHeader() As String
            Get
                Return CType(Me("appUserConfigVoltageHeader"),String)
            End Get
            Set
                Me("appUserConfigVoltageHeader") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appEmergentWav() As Integer
            Get
                Return CType(Me("appEmergentWav"),Integer)
            End Get
            Set
                Me("appEmergentWav") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appEmergent() As Integer
            Get
                Return CType(Me("appEmergent"),Integer)
            End Get
            Set
                Me("appEmergent") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOfflineWave() As Integer
            Get
                Return CType(Me("appOfflineWave"),Integer)
            End Get
            Set
                Me("appOfflineWave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOffline() As Integer
            Get
                Return CType(Me("appOffline"),Integer)
            End Get
            Set
                Me("appOffline") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOnLineWave() As Integer
            Get
                Return CType(Me("appOnLineWave"),Integer)
            End Get
            Set
                Me("appOnLineWave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOnline() As Integer
            Get
                Return CType(Me("appOnline"),Integer)
            End Get
            Set
                Me("appOnline") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appMovingWave() As Integer
            Get
                Return CType(Me("appMovingWave"),Integer)
            End Get
            Set
                Me("appMovingWave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appMoving() As Integer
            Get
                Return CType(Me("appMoving"),Integer)
            End Get
            Set
                Me("appMoving") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appPowerCut() As Integer
            Get
                Return CType(Me("appPowerCut"),Integer)
            End Get
            Set
                Me("appPowerCut") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appPowerCutWave() As Integer
            Get
                Return CType(Me("appPowerCutWave"),Integer)
            End Get
            Set
                Me("appPowerCutWave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIsCheckLoadOn() As Boolean
            Get
                Return CType(Me("appIsCheckLoadOn"),Boolean)
            End Get
            Set
                Me("appIsCheckLoadOn") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOverspeed() As Integer
            Get
                Return CType(Me("appOverspeed"),Integer)
            End Get
            Set
                Me("appOverspeed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appOverspeedWave() As Integer
            Get
                Return CType(Me("appOverspeedWave"),Integer)
            End Get
            Set
                Me("appOverspeedWave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIsPopupEmergencyAlert() As Boolean
            Get
                Return CType(Me("appIsPopupEmergencyAlert"),Boolean)
            End Get
            Set
                Me("appIsPopupEmergencyAlert") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appAutoTakeScreen() As Boolean
            Get
                Return CType(Me("appAutoTakeScreen"),Boolean)
            End Get
            Set
                Me("appAutoTakeScreen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property appAutoTakeScreenInterval() As Integer
            Get
                Return CType(Me("appAutoTakeScreenInterval"),Integer)
            End Get
            Set
                Me("appAutoTakeScreenInterval") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://user1.tracking-vendor.example/default.aspx?carNum=")>  _
        Public Property app3GCall() As String
            Get
                Return CType(Me("app3GCall"),String)
            End Get
            Set
                Me("app3GCall") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIsPopupPhoto() As Boolean
            Get
                Return CType(Me("appIsPopupPhoto"),Boolean)
            End Get
            Set
                Me("appIsPopupPhoto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property autoSaveAlertImage() As Boolean
            Get
                Return CType(Me("autoSaveAlertImage"),Boolean)
            End Get
            Set
                Me("autoSaveAlertImage") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIsSaveView() As Boolean
            Get
                Return CType(Me("appIsSaveView"),Boolean)
            End Get
            Set
                Me("appIsSaveView") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property appFilterCount() As Integer
            Get
                Return CType(Me("appFilterCount"),Integer)
            End Get
            Set
                Me("appFilterCount") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appcolWeightShow() As Boolean
            Get
                Return CType(Me("appcolWeightShow"),Boolean)
            End Get
            Set
                Me("appcolWeightShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appcolPresureShow() As Boolean
            Get
                Return CType(Me("appcolPresureShow"),Boolean)
            End Get
            Set
                Me("appcolPresureShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property appEmergencyPhone() As String
            Get
                Return CType(Me("appEmergencyPhone"),String)
            End Get
            Set
                Me("appEmergencyPhone") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property appSingleRefreshTime() As Integer
            Get
                Return CType(Me("appSingleRefreshTime"),Integer)
            End Get
            Set
                Me("appSingleRefreshTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property appTotalRefreshTime() As Integer
            Get
                Return CType(Me("appTotalRefreshTime"),Integer)
            End Get
            Set
                Me("appTotalRefreshTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appCloseTipsBaloon() As Boolean
            Get
                Return CType(Me("appCloseTipsBaloon"),Boolean)
            End Get
            Set
                Me("appCloseTipsBaloon") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property appServiceAddr() As String
            Get
                Return CType(Me("appServiceAddr"),String)
            End Get
            Set
                Me("appServiceAddr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property appIsOpenVoiceBox() As Boolean
            Get
                Return CType(Me("appIsOpenVoiceBox"),Boolean)
            End Get
            Set
                Me("appIsOpenVoiceBox") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property appVoiceBoxWavPath() As String
            Get
                Return CType(Me("appVoiceBoxWavPath"),String)
            End Get
            Set
                Me("appVoiceBoxWavPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.tracking-vendor.example")>  _
        Public Property appDomain() As String
            Get
                Return CType(Me("appDomain"),String)
            End Get
            Set
                Me("appDomain") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property appSearchRadiusMin() As String
            Get
                Return CType(Me("appSearchRadiusMin"),String)
            End Get
            Set
                Me("appSearchRadiusMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property appSearchRadiusMax() As String
            Get
                Return CType(Me("appSearchRadiusMax"),String)
            End Get
            Set
                Me("appSearchRadiusMax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property appSearchMinVehicleCount() As String
            Get
                Return CType(Me("appSearchMinVehicleCount"),String)
            End Get
            Set
                Me("appSearchMinVehicleCount") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Pelnera.My.MySettings
            Get
                Return Global.Pelnera.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
