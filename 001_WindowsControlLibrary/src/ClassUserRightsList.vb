' Keeps one ClassUserRight per permission, each behind its own property whose Description
' attribute carries the Chinese display name. The three functions at the end never name a
' permission. Instead, they use reflection to walk every public property of type ClassUserRight,
' so a new permission only needs a new property of that type to show up in the name list, in ToStr
' output and as a SetValue target. The property name is the key: SetValue matches it against
' rightNameEn, and GetPropertyList emits it followed by the Description text.
Imports System.Web.HttpRuntime
Imports Newtonsoft.Json
Imports System.Text

''' <summary>
''' 用户权限列表
''' </summary>
''' <remarks></remarks>
Public Class ClassUserRightsList

    ''' <summary>
    ''' Fields
    ''' </summary>
    ''' <remarks></remarks>
#Region "Fields"

    ''' <summary>
    ''' 全局权限-组-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>

#Region "全局权限-组"


#Region "Global-User-Right"
    ''' <summary>
    ''' Created eagerly, like every backing field below, so a getter never returns Nothing unless a
    ''' caller has stored Nothing through the setter. ToStr calls ToString on every value and needs
    ''' this to hold.
    ''' </summary>
    Private rightManageValue As New ClassUserRight
    ''' <summary>
    ''' The property name rightManager, not the field name rightManageValue, is what SetValue
    ''' compares with rightNameEn and what GetPropertyList lists. Renaming the property changes the
    ''' key that callers must use.
    ''' </summary>
    <System.ComponentModel.Description("权限管理")> Public Property rightManager() As ClassUserRight
        Get
            Return rightManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            ' The setter stores whatever it is given without any check, so the value assigned here
            ' is exactly what ToStr and the reflection methods later read.
            rightManageValue = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' 角色管理
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-ROle"
    Private roleManageValue As New ClassUserRight
    ''' <summary>
    ''' GetPropertyList reads this attribute positionally. Its single constructor argument, here
    ''' 角色管理, becomes the list entry right after roleManage.
    ''' </summary>
    <System.ComponentModel.Description("角色管理")> Public Property roleManage() As ClassUserRight
        Get
            Return roleManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            roleManageValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Global-Sub-Account-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-Sub-Account"

#Region "创建子帐户"
    Private createSubAccountValue As New ClassUserRight
    ''' <summary>
    ''' The three sub-account rights are separate properties, so each is matched, listed and enabled
    ''' on its own. Setting createSubAccount does nothing to modifySubAccount or deleteSubAccount.
    ''' </summary>
    <System.ComponentModel.Description("创建子帐户")> Public Property createSubAccount() As ClassUserRight
        Get
            Return createSubAccountValue
        End Get
        Set(ByVal value As ClassUserRight)
            createSubAccountValue = value
        End Set
    End Property
#End Region

#Region "修改子帐户 "
    Private modifySubAccountValue As New ClassUserRight
    <System.ComponentModel.Description("修改子帐户")> Public Property modifySubAccount() As ClassUserRight
        Get
            Return modifySubAccountValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifySubAccountValue = value
        End Set
    End Property

#End Region

#Region "删除子帐户"
    Private deleteSubAccountValue As New ClassUserRight
    <System.ComponentModel.Description("删除子帐户")> Public Property deleteSubAccount() As ClassUserRight
        Get
            Return deleteSubAccountValue
        End Get
        Set(ByVal value As ClassUserRight)
            deleteSubAccountValue = value
        End Set
    End Property

#End Region

#End Region


    ''' <summary>
    ''' Global-Device-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-Device"

#Region "添加设备"
    Private addDeviceValue As New ClassUserRight
    ''' <summary>
    ''' Regions only group the source and reflection ignores them. The device rights appear among
    ''' the others in whatever order GetProperties returns, not necessarily as grouped here.
    ''' </summary>
    <System.ComponentModel.Description("添加设备")> Public Property addDevice() As ClassUserRight
        Get
            Return addDeviceValue
        End Get
        Set(ByVal value As ClassUserRight)
            addDeviceValue = value
        End Set
    End Property
#End Region

#Region "修改设备"
    Private modifyDeviceValue As New ClassUserRight
    <System.ComponentModel.Description("修改设备")> Public Property modifyDevice() As ClassUserRight
        Get
            Return modifyDeviceValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifyDeviceValue = value
        End Set
    End Property

#End Region

#Region "删除设备"
    Private deleteDeviceValue As New ClassUserRight
    <System.ComponentModel.Description("删除设备")> Public Property deleteDevice() As ClassUserRight
        Get
            Return deleteDeviceValue
        End Get
        Set(ByVal value As ClassUserRight)
            deleteDeviceValue = value
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Global-Device-Command-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-Device-Command"

#Region "断油断电"
    Private cutOilValue As New ClassUserRight
    <System.ComponentModel.Description("断油断电")> Public Property cutOil() As ClassUserRight
        Get
            Return cutOilValue
        End Get
        Set(ByVal value As ClassUserRight)
            cutOilValue = value
        End Set
    End Property
#End Region

#Region "监听"
    Private listenValue As New ClassUserRight
    <System.ComponentModel.Description("监听")> Public Property listen() As ClassUserRight
        Get
            Return listenValue
        End Get
        Set(ByVal value As ClassUserRight)
            listenValue = value
        End Set
    End Property
#End Region

#Region "修改设备ID"
    Private modifyDeviceIDValue As New ClassUserRight
    <System.ComponentModel.Description("修改设备ID")> Public Property modifyDeviceID() As ClassUserRight
        Get
            Return modifyDeviceIDValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifyDeviceIDValue = value
        End Set
    End Property
#End Region

#Region "修改IP"
    Private modifyDeviceIPValue As New ClassUserRight
    ''' <summary>
    ''' modifyDeviceIP and modifyDeviceID differ only in their last letter, and the name comparison
    ''' in SetValue is what keeps them apart. rightNameEn must therefore carry the full property
    ''' name.
    ''' </summary>
    <System.ComponentModel.Description("修改IP")> Public Property modifyDeviceIP() As ClassUserRight
        Get
            Return modifyDeviceIPValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifyDeviceIPValue = value
        End Set
    End Property
#End Region

#Region "修改设备到期时间"
    Private modifyDeviceEndDateValue As New ClassUserRight
    <System.ComponentModel.Description("修改设备到期时间")> Public Property modifyDeviceEndDate() As ClassUserRight
        Get
            Return modifyDeviceEndDateValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifyDeviceEndDateValue = value
        End Set
    End Property
#End Region

#Region "修改帐号到期时间"
    Private modifyAccountEndDateValue As New ClassUserRight
    <System.ComponentModel.Description("修改帐号到期时间")> Public Property modifyAccountEndDate() As ClassUserRight
        Get
            Return modifyAccountEndDateValue
        End Get
        Set(ByVal value As ClassUserRight)
            modifyAccountEndDateValue = value
        End Set
    End Property
#End Region

#Region "设置采样值"
    Private setSamplingValueValue As New ClassUserRight
    ''' <summary>
    ''' The field name repeats Value because the property itself is called setSamplingValue. Only
    ''' the property name matters to the reflection methods.
    ''' </summary>
    <System.ComponentModel.Description("设置采样值")> Public Property setSamplingValue() As ClassUserRight
        Get
            Return setSamplingValueValue
        End Get
        Set(ByVal value As ClassUserRight)
            setSamplingValueValue = value
        End Set
    End Property
#End Region

#Region "设置里程提醒"
    Private setDistanceTipsValue As New ClassUserRight
    <System.ComponentModel.Description("设置里程提醒")> Public Property setDistanceTips() As ClassUserRight
        Get
            Return setDistanceTipsValue
        End Get
        Set(ByVal value As ClassUserRight)
            setDistanceTipsValue = value
        End Set
    End Property
#End Region

#End Region


    ''' <summary>
    ''' Global-Control-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-Control"

#Region "处理离线原因"
    Private batchOfflineReasonValue As New ClassUserRight
    <System.ComponentModel.Description("处理离线原因")> Public Property batchOfflineReason() As ClassUserRight
        Get
            Return batchOfflineReasonValue
        End Get
        Set(ByVal value As ClassUserRight)
            batchOfflineReasonValue = value
        End Set
    End Property
#End Region


#Region "处理报警信息"
    Private batchAlertReasonValue As New ClassUserRight
    <System.ComponentModel.Description("处理报警信息")> Public Property batchAlertReason() As ClassUserRight
        Get
            Return batchAlertReasonValue
        End Get
        Set(ByVal value As ClassUserRight)
            batchAlertReasonValue = value
        End Set
    End Property
#End Region

#Region "手动拍照"
    Private manualTakePhotoValue As New ClassUserRight
    <System.ComponentModel.Description("手动拍照")> Public Property manualTakePhoto() As ClassUserRight
        Get
            Return manualTakePhotoValue
        End Get
        Set(ByVal value As ClassUserRight)
            manualTakePhotoValue = value
        End Set
    End Property
#End Region

#Region "自动拍照"
    Private autoTakePhotoValue As New ClassUserRight
    <System.ComponentModel.Description("自动拍照")> Public Property autoTakePhoto() As ClassUserRight
        Get
            Return autoTakePhotoValue
        End Get
        Set(ByVal value As ClassUserRight)
            autoTakePhotoValue = value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Global-Report-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-Report"

#Region "通用统计"
    Private normalReportValue As New ClassUserRight
    ''' <summary>
    ''' normalReport, exactReport, multiReport and deviceDistance are independent rights. Holding
    ''' one of them grants none of the others through this class.
    ''' </summary>
    <System.ComponentModel.Description("通用统计")> Public Property normalReport() As ClassUserRight
        Get
            Return normalReportValue
        End Get
        Set(ByVal value As ClassUserRight)
            normalReportValue = value
        End Set
    End Property
#End Region


#Region "精确统计"
    Private exactReportValue As New ClassUserRight
    <System.ComponentModel.Description("精确统计")> Public Property exactReport() As ClassUserRight
        Get
            Return exactReportValue
        End Get
        Set(ByVal value As ClassUserRight)
            exactReportValue = value
        End Set
    End Property
#End Region

#Region "综合统计"
    Private multiReportValue As New ClassUserRight
    <System.ComponentModel.Description("综合统计")> Public Property multiReport() As ClassUserRight
        Get
            Return multiReportValue
        End Get
        Set(ByVal value As ClassUserRight)
            multiReportValue = value
        End Set
    End Property
#End Region

#Region "设备里程统计"
    Private deviceDistanceReportValue As New ClassUserRight
    ''' <summary>
    ''' Here the property is deviceDistance while the field is deviceDistanceReportValue. Reflection
    ''' sees only deviceDistance, so that is the name rightNameEn has to carry to reach this right.
    ''' </summary>
    <System.ComponentModel.Description("设备里程统计")> Public Property deviceDistance() As ClassUserRight
        Get
            Return deviceDistanceReportValue
        End Get
        Set(ByVal value As ClassUserRight)
            deviceDistanceReportValue = value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Global-车辆物流权限-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-车辆物流权限"

#Region "车辆资料管理"
    Private vehicleManageValue As New ClassUserRight
    ''' <summary>
    ''' From vehicleManage to smsManage there are fourteen ordinary rights. Nothing in this class
    ''' links them to one another beyond sharing a region.
    ''' </summary>
    <System.ComponentModel.Description("车辆资料管理")> Public Property vehicleManage() As ClassUserRight
        Get
            Return vehicleManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            vehicleManageValue = value
        End Set
    End Property
#End Region


#Region "五联单管理"
    Private fiveDataManageValue As New ClassUserRight
    <System.ComponentModel.Description("五联单管理")> Public Property fiveDataManage() As ClassUserRight
        Get
            Return fiveDataManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            fiveDataManageValue = value
        End Set
    End Property
#End Region

#Region "合同报表管理"
    Private contractManageValue As New ClassUserRight
    <System.ComponentModel.Description("合同报表管理")> Public Property contractManage() As ClassUserRight
        Get
            Return contractManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            contractManageValue = value
        End Set
    End Property
#End Region

#Region "点线面管理权限"
    Private ptLineZoneManageValue As New ClassUserRight
    <System.ComponentModel.Description("点线面管理权限")> Public Property ptLineZoneManage() As ClassUserRight
        Get
            Return ptLineZoneManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            ptLineZoneManageValue = value
        End Set
    End Property
#End Region

#Region "封存权限"
    Private vehicleSealManageValue As New ClassUserRight
    <System.ComponentModel.Description("封存权限")> Public Property vehicleSealManage() As ClassUserRight
        Get
            Return vehicleSealManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            vehicleSealManageValue = value
        End Set
    End Property
#End Region

#Region "非法车辆管理权限"
    Private illegalVehicleManageValue As New ClassUserRight
    <System.ComponentModel.Description("非法车辆管理权限")> Public Property illegalVehicleManage() As ClassUserRight
        Get
            Return illegalVehicleManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            illegalVehicleManageValue = value
        End Set
    End Property
#End Region

#Region "日报权限"
    Private dailyReportValue As New ClassUserRight
    <System.ComponentModel.Description("日报权限")> Public Property dailyReport() As ClassUserRight
        Get
            Return dailyReportValue
        End Get
        Set(ByVal value As ClassUserRight)
            dailyReportValue = value
        End Set
    End Property
#End Region

#Region "启运权限"
    Private shippingValue As New ClassUserRight
    <System.ComponentModel.Description("启运权限")> Public Property shipping() As ClassUserRight
        Get
            Return shippingValue
        End Get
        Set(ByVal value As ClassUserRight)
            shippingValue = value
        End Set
    End Property
#End Region


#Region "IMEI信息查询权限"
    Private imeiQueryValue As New ClassUserRight
    <System.ComponentModel.Description("IMEI信息查询权限")> Public Property imeiQuery() As ClassUserRight
        Get
            Return imeiQueryValue
        End Get
        Set(ByVal value As ClassUserRight)
            imeiQueryValue = value
        End Set
    End Property
#End Region

#Region "中转库管理权限"
    Private transportManageValue As New ClassUserRight
    <System.ComponentModel.Description("中转库管理权限")> Public Property transportManage() As ClassUserRight
        Get
            Return transportManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            transportManageValue = value
        End Set
    End Property
#End Region

#Region "司机管理权限"
    Private driverManageValue As New ClassUserRight
    <System.ComponentModel.Description("司机管理权限")> Public Property driverManage() As ClassUserRight
        Get
            Return driverManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            driverManageValue = value
        End Set
    End Property
#End Region


#Region "码表管理权限"
    Private codeTableManageValue As New ClassUserRight
    <System.ComponentModel.Description("码表管理权限")> Public Property codeTableManage() As ClassUserRight
        Get
            Return codeTableManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            codeTableManageValue = value
        End Set
    End Property
#End Region

#Region "天气管理权限"
    Private weatherManageValue As New ClassUserRight
    <System.ComponentModel.Description("天气管理权限")> Public Property weatherManage() As ClassUserRight
        Get
            Return weatherManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            weatherManageValue = value
        End Set
    End Property
#End Region

#Region "短信权限"
    Private smsManageValue As New ClassUserRight
    <System.ComponentModel.Description("短信权限")> Public Property smsManage() As ClassUserRight
        Get
            Return smsManageValue
        End Get
        Set(ByVal value As ClassUserRight)
            smsManageValue = value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Global-出租车-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global-出租车和抢热点用软件，权限和运管其他软件不一样"

#Region "出租车调价权限"
    Private taxiPriceValue As New ClassUserRight
    ''' <summary>
    ''' taxiPrice has a region of its own, but the three reflection methods treat it like every
    ''' other ClassUserRight property.
    ''' </summary>
    <System.ComponentModel.Description("出租车调价权限")> Public Property taxiPrice() As ClassUserRight
        Get
            Return taxiPriceValue
        End Get
        Set(ByVal value As ClassUserRight)
            taxiPriceValue = value
        End Set
    End Property
#End Region


#End Region
 
    ''' <summary>
    ''' Global-----------------------------------------------------------------------------------
    ''' </summary>
    ''' <remarks></remarks>
#Region "Global"

    ''' <summary>
    ''' 注册审核权限
    ''' </summary>
    ''' <remarks></remarks>
#Region "注册审核权限"
    Private regVerifyValue As New ClassUserRight
    ''' <summary>
    ''' The last two rights sit in the plain Global region. Like the rest, each starts as a new
    ''' ClassUserRight and is reached only through its property.
    ''' </summary>
    <System.ComponentModel.Description("注册审核权限")> Public Property regVerify() As ClassUserRight
        Get
            Return regVerifyValue
        End Get
        Set(ByVal value As ClassUserRight)
            regVerifyValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' 交易审核权限
    ''' </summary>
    ''' <remarks></remarks>
#Region "交易审核权限"
    Private tradeVerifyValue As New ClassUserRight
    <System.ComponentModel.Description("交易审核权限")> Public Property tradeVerify() As ClassUserRight
        Get
            Return tradeVerifyValue
        End Get
        Set(ByVal value As ClassUserRight)
            tradeVerifyValue = value
        End Set
    End Property

#End Region

#End Region



#End Region

#End Region

#Region "Functions"

    ''' <summary>
    ''' Builds a flat list in which each ClassUserRight property contributes its name, followed by
    ''' the first constructor argument of each of its attributes. With exactly one Description per
    ''' property, entries alternate between name and display text, e.g. rightManager, 权限管理,
    ''' roleManage, 角色管理. The 41 rights declared here give 82 strings, and consumers that pair
    ''' entries by position depend on each property keeping exactly one attribute with an argument.
    ''' </summary>
    Public Function GetPropertyList() As List(Of String)
        Dim myList As New List(Of String)

        ' GetProperties returns public properties only, in an order set by reflection rather than
        ' by the source. Callers should not rely on declaration order.
        For Each pi In Me.GetType.GetProperties

            ' This is an exact type test, so any property of another type is ignored here, in
            ' ToStr and in SetValue alike.
            If (pi.PropertyType = GetType(ClassUserRight)) Then
                myList.Add(pi.Name)

                ' GetCustomAttributesData reads attribute metadata without constructing the
                ' attributes. An attribute with no constructor arguments adds no entry.
                For Each att In pi.GetCustomAttributesData
                    If att.ConstructorArguments.Count > 0 Then
                        ' For a Description attribute the argument is already a String, so CStr
                        ' passes the display name through unchanged.
                        myList.Add(CStr(att.ConstructorArguments.Item(0).Value))
                    End If
                Next
            End If
        Next

        Return myList

    End Function 'end get property list

    ''' <summary>
    ''' The property list comes from Me's type, but the values are read from url. Calling x.ToStr(x)
    ''' therefore prints x itself. The output has one line per right, each line being that right's
    ''' own ToString.
    ''' </summary>
    Public Function ToStr(ByVal url As ClassUserRightsList) As String

        Dim strValue As New System.Text.StringBuilder
        For Each pi In Me.GetType.GetProperties

            If (pi.PropertyType = GetType(ClassUserRight)) Then

                ' GetValue returns whatever is stored in the property. If a setter had assigned
                ' Nothing, the ToString call below would raise NullReferenceException, so every
                ' right must be non-Nothing at this point.
                Dim cUR As ClassUserRight = CType(pi.GetValue(url, Nothing), ClassUserRight)

                strValue.AppendLine(cUR.ToString())

            End If
        Next

        ' The text ends with a line break, because AppendLine follows every right, including the
        ' last one.
        Return strValue.ToString()
    End Function 'end tostr

    ''' <summary>
    ''' Stores ur into url under the property whose name equals ur.rightNameEn and marks it enabled.
    ''' If no property name matches, nothing is stored and ur is left untouched.
    ''' </summary>
    Public Sub SetValue(ByVal url As ClassUserRightsList, ByVal ur As ClassUserRight)
        For Each pi In Me.GetType.GetProperties

            If (pi.PropertyType = GetType(ClassUserRight)) Then

                ' Only the property name is compared, never the Description text. rightNameEn must
                ' therefore be a name like cutOil, not 断油断电.
                If (pi.Name = ur.rightNameEn) Then

                    ' isEnable is forced to True on ur itself before it is stored. Anything placed
                    ' through SetValue is therefore enabled, whatever flag the caller passed in.
                    ur.isEnable = True
                    ' Writes into url, not into Me. The loop goes on after a match, but no other
                    ' property can share the same name, so at most one property is set.
                    pi.SetValue(url, ur, Nothing)

                End If
            End If
        Next

    End Sub 'end set value
#End Region

End Class
