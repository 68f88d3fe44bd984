Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Pelnera.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _110() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("_110", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property computerinfo() As String
            Get
                Return ResourceManager.GetString("computerinfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gpsico() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("gpsico", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property mailtome() As String
            Get
                Return ResourceManager.GetString("mailtome", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property moving() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("moving", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Offline() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Offline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Online() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Online", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property overspeed() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("overspeed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property powercutoff() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("powercutoff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strAccessDB() As String
            Get
                Return ResourceManager.GetString("strAccessDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strAddLine() As String
            Get
                Return ResourceManager.GetString("strAddLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strAddPoint() As String
            Get
                Return ResourceManager.GetString("strAddPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strAppTitle() As String
            Get
                Return ResourceManager.GetString("strAppTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strBack() As String
            Get
                Return ResourceManager.GetString("strBack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCancel() As String
            Get
                Return ResourceManager.GetString("strCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCarCenter() As String
            Get
                Return ResourceManager.GetString("strCarCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCarConfig() As String
            Get
                Return ResourceManager.GetString("strCarConfig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCarNotCenter() As String
            Get
                Return ResourceManager.GetString("strCarNotCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterAddress() As String
            Get
                Return ResourceManager.GetString("strCenterAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterLinkMan() As String
            Get
                Return ResourceManager.GetString("strCenterLinkMan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterName() As String
            Get
                Return ResourceManager.GetString("strCenterName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterPhone1() As String
            Get
                Return ResourceManager.GetString("strCenterPhone1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterPhone2() As String
            Get
                Return ResourceManager.GetString("strCenterPhone2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterPhone3() As String
            Get
                Return ResourceManager.GetString("strCenterPhone3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterRegInfo() As String
            Get
                Return ResourceManager.GetString("strCenterRegInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCenterTelephone() As String
            Get
                Return ResourceManager.GetString("strCenterTelephone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strConnectingToServer() As String
            Get
                Return ResourceManager.GetString("strConnectingToServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strConnectServer() As String
            Get
                Return ResourceManager.GetString("strConnectServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strcopy() As String
            Get
                Return ResourceManager.GetString("strcopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCopyRight() As String
            Get
                Return ResourceManager.GetString("strCopyRight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strCurrentMap() As String
            Get
                Return ResourceManager.GetString("strCurrentMap", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strDelete() As String
            Get
                Return ResourceManager.GetString("strDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strDisconnectServer() As String
            Get
                Return ResourceManager.GetString("strDisconnectServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strDot3() As String
            Get
                Return ResourceManager.GetString("strDot3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strDownSound() As String
            Get
                Return ResourceManager.GetString("strDownSound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strEagle() As String
            Get
                Return ResourceManager.GetString("strEagle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strEmptyCostOil() As String
            Get
                Return ResourceManager.GetString("strEmptyCostOil", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strEndTime() As String
            Get
                Return ResourceManager.GetString("strEndTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strExportMap() As String
            Get
                Return ResourceManager.GetString("strExportMap", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strFrmGisClientNew() As String
            Get
                Return ResourceManager.GetString("strFrmGisClientNew", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strFrmTestNetwork() As String
            Get
                Return ResourceManager.GetString("strFrmTestNetwork", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strFront() As String
            Get
                Return ResourceManager.GetString("strFront", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strFullCostOil() As String
            Get
                Return ResourceManager.GetString("strFullCostOil", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strHalfCostOil() As String
            Get
                Return ResourceManager.GetString("strHalfCostOil", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strHelpInfo() As String
            Get
                Return ResourceManager.GetString("strHelpInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strIDNumber() As String
            Get
                Return ResourceManager.GetString("strIDNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLatitude() As String
            Get
                Return ResourceManager.GetString("strLatitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLinkManMail() As String
            Get
                Return ResourceManager.GetString("strLinkManMail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLinkManPhone() As String
            Get
                Return ResourceManager.GetString("strLinkManPhone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLocalAddress() As String
            Get
                Return ResourceManager.GetString("strLocalAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLog() As String
            Get
                Return ResourceManager.GetString("strLog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLontitude() As String
            Get
                Return ResourceManager.GetString("strLontitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLyrControl() As String
            Get
                Return ResourceManager.GetString("strLyrControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strLyrName() As String
            Get
                Return ResourceManager.GetString("strLyrName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMapAddText() As String
            Get
                Return ResourceManager.GetString("strMapAddText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMapArrow() As String
            Get
                Return ResourceManager.GetString("strMapArrow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMapCenter() As String
            Get
                Return ResourceManager.GetString("strMapCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMapConfig() As String
            Get
                Return ResourceManager.GetString("strMapConfig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMapPan() As String
            Get
                Return ResourceManager.GetString("strMapPan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMessureDistance() As String
            Get
                Return ResourceManager.GetString("strMessureDistance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strMiddle() As String
            Get
                Return ResourceManager.GetString("strMiddle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strModify() As String
            Get
                Return ResourceManager.GetString("strModify", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strNoDataFound() As String
            Get
                Return ResourceManager.GetString("strNoDataFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strOk() As String
            Get
                Return ResourceManager.GetString("strOk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strOption() As String
            Get
                Return ResourceManager.GetString("strOption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strPassword() As String
            Get
                Return ResourceManager.GetString("strPassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strPosition() As String
            Get
                Return ResourceManager.GetString("strPosition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strPositionName() As String
            Get
                Return ResourceManager.GetString("strPositionName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strPrintMap() As String
            Get
                Return ResourceManager.GetString("strPrintMap", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strProductModel() As String
            Get
                Return ResourceManager.GetString("strProductModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strRegcode() As String
            Get
                Return ResourceManager.GetString("strRegcode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSearch() As String
            Get
                Return ResourceManager.GetString("strSearch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSearchInScreen() As String
            Get
                Return ResourceManager.GetString("strSearchInScreen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSelect() As String
            Get
                Return ResourceManager.GetString("strSelect", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSendMsg() As String
            Get
                Return ResourceManager.GetString("strSendMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strServerAddress() As String
            Get
                Return ResourceManager.GetString("strServerAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strServerConfig() As String
            Get
                Return ResourceManager.GetString("strServerConfig", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSimCardNum() As String
            Get
                Return ResourceManager.GetString("strSimCardNum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strSound() As String
            Get
                Return ResourceManager.GetString("strSound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strStartTime() As String
            Get
                Return ResourceManager.GetString("strStartTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strTest() As String
            Get
                Return ResourceManager.GetString("strTest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strTool() As String
            Get
                Return ResourceManager.GetString("strTool", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUpSound() As String
            Get
                Return ResourceManager.GetString("strUpSound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserAddress() As String
            Get
                Return ResourceManager.GetString("strUserAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserLogin() As String
            Get
                Return ResourceManager.GetString("strUserLogin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserName() As String
            Get
                Return ResourceManager.GetString("strUserName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserPhone() As String
            Get
                Return ResourceManager.GetString("strUserPhone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserPhone1() As String
            Get
                Return ResourceManager.GetString("strUserPhone1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserPhone2() As String
            Get
                Return ResourceManager.GetString("strUserPhone2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strUserPhone3() As String
            Get
                Return ResourceManager.GetString("strUserPhone3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strVehicleID() As String
            Get
                Return ResourceManager.GetString("strVehicleID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strVehicleType() As String
            Get
                Return ResourceManager.GetString("strVehicleType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strVersion() As String
            Get
                Return ResourceManager.GetString("strVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strVisible() As String
            Get
                Return ResourceManager.GetString("strVisible", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strZoomIn() As String
            Get
                Return ResourceManager.GetString("strZoomIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strZoomOut() As String
            Get
                Return ResourceManager.GetString("strZoomOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Warn() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Warn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property 主菜单按钮() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("主菜单按钮", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 入区域报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("入区域报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 全屏() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("全屏", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 出区域报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("出区域报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 分组条() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("分组条", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 区域查车() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("区域查车", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 命令类小导航条() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("命令类小导航条", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 增加区域() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("增加区域", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 增加点() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("增加点", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 增加线() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("增加线", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 实时监控icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("实时监控icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 导出文本() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导出文本", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 导出表格() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导出表格", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 导出视图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导出视图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 居中() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("居中", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 平移() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("平移", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 怠速报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("怠速报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 打印视图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("打印视图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 打印轨迹() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("打印轨迹", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 报警点() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("报警点", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 搜索图标() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("搜索图标", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 放大icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("放大icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 断电报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("断电报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 最大视图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("最大视图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 查看配置press() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看配置press", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 测距() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("测距", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 清除配置normal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("清除配置normal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 疲劳驾驶报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("疲劳驾驶报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 登陆normal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("登陆normal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 登陆press() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("登陆press", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 登陆界面() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("登陆界面", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 箭头() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箭头", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 缩小icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("缩小icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 超时驾驶报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("超时驾驶报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 超速报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("超速报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 路线偏离报警() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("路线偏离报警", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 选择() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选择", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 隐藏区域() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("隐藏区域", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 隐藏线() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("隐藏线", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 默认视图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("默认视图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
