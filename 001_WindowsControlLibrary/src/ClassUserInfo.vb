' Holds one staff account's profile, its review record and a set of Boolean permission flags, and
' converts those flags to and from a single 64-bit permission mask. GetRightsFromUint64 unpacks a
' mask into the flags bit by bit. ConvertRightsToUint64 packs them back, using positions taken
' from EnumUserRightsList through GetRightIndex. RightExt routes reads and writes through this
' pair, so the flags are the only stored form of the permissions. Dispose resets the profile
' fields and, through RightExt, the permission flags, and does so only on its first call.
Imports NetLibrary

Public Class ClassUserInfo
    Implements IDisposable
    ''' <summary>
    ''' 工作人员职务
    ''' </summary>
    Property title As String = ""
    ''' <summary>
    ''' 工作人员权限
    ''' </summary>
    Property userRole As New ClassUserRole()
    ''' <summary>
    ''' 审核时间
    ''' </summary>
    Property reviewDate As Date = Now()
    ''' <summary>
    ''' 审核人员
    ''' </summary>
    Property reviewPerson As String = ""
    ''' <summary>
    ''' 审核意见
    ''' </summary>
    Property reviewSuggestion As String = ""
    ''' <summary>
    ''' 审核状态
    ''' </summary>
    Property reviewStatus As EnumReviewStatus
    ''' <summary>
    ''' 报表生成功能
    ''' </summary>
    Property dailyReport As Boolean
    ''' <summary>
    ''' 路线区域设定
    ''' </summary>
    Property ptLineRegionSet As Boolean
    ''' <summary>
    ''' 封条报警功能
    ''' </summary>
    Property SealAlert As Boolean
    ''' <summary>
    ''' 设备信息管理
    ''' </summary>
    Property VehicleInfoManage As Boolean
    ''' <summary>
    ''' 车辆与距离报表
    ''' </summary>
    Property TerminalDistanceReport As Boolean
    ''' <summary>
    ''' 扩展报表
    ''' </summary>
    Property ExtendReport As Boolean
    ''' <summary>
    ''' 综合报表
    ''' </summary>
    Property MultiReport As Boolean
    ''' <summary>
    ''' 断油断电
    ''' </summary>
    Property OilReport As Boolean
    ''' <summary>
    ''' 标准报表
    ''' </summary>
    Property NormalReport As Boolean
    ''' <summary>
    ''' 自动拍照
    ''' </summary>
    Property AutoTakePhoto As Boolean
    ''' <summary>
    ''' 手动拍照
    ''' </summary>
    Property ManualTakePhoto As Boolean
    ''' <summary>
    ''' 批量处理报警(处理GPS离线)
    ''' </summary>
    Property BatchAlert As Boolean
    ''' <summary>
    ''' 处理GPS离线
    ''' </summary>
    Property BatchGpsLiXian As Boolean
    ''' <summary>
    ''' 设置里程提醒
    ''' </summary>
    Property SetDistanceTip As Boolean
    ''' <summary>
    ''' 设置油量OM
    ''' </summary>
    Property SetOilOM As Boolean
    ''' <summary>
    ''' 修改设备
    ''' </summary>
    Property ModifyVehicle As Boolean
    ''' <summary>
    ''' 修改服务到期
    ''' </summary>
    Property ModifyEndServerDate As Boolean
    ''' <summary>
    ''' 修改设备到期时间
    ''' </summary>
    Property ModifyEndVehicleServerDate As Boolean
    ''' <summary>
    ''' 修改IP
    ''' </summary>
    Property ModifyIP As Boolean
    ''' <summary>
    ''' 修改ID
    ''' </summary>
    Property ModifyId As Boolean
    ''' <summary>
    ''' 监听
    ''' </summary>
    Property AllowListen As Boolean
    ''' <summary>
    ''' 断油断电
    ''' </summary>
    Property AllowCut As Boolean
    ''' <summary>
    ''' 设置间隔
    ''' </summary>
    Property SetInterval As Boolean
    ''' <summary>
    ''' 删除设备
    ''' </summary>
    Property DelVehicle As Boolean
    ''' <summary>
    ''' 分配设备
    ''' </summary>
    Property ArrVehicle As Boolean
    ''' <summary>
    ''' 添加设备
    ''' </summary>
    Property AddVehicle As Boolean
    ''' <summary>
    ''' 删除帐号
    ''' </summary>
    Property DeleteUser As Boolean
    ''' <summary>
    ''' 修改帐号
    ''' </summary>
    Property ModifyUser As Boolean
    ''' <summary>
    ''' 添加帐号
    ''' </summary>
    Property AddUser As Boolean

    ''' <summary>
    ''' Both constructors have empty bodies, so every permission flag starts False and every other
    ''' property takes its initializer value; the noRights argument is not read.
    ''' </summary>
    Public Sub New(ByVal noRights As Boolean)

    End Sub

    Public Sub New()

    End Sub

    Property company As String = ""
    Property miniProgram As String = ""
    Property totalEndServiceVehicleCount As Integer
    Property totalVehicleCount As Integer
    Property OrgCode As String
    ''' <summary>
    ''' The value is not stored. The getter rebuilds it from the flags on every read, and the setter
    ''' overwrites the twenty-five mapped flags. A round trip keeps only the bits that both
    ''' conversions map.
    ''' </summary>
    Property RightExt As ULong
        Get
            Return ConvertRightsToUint64()
        End Get
        Set(value As ULong)
            GetRightsFromUint64(value)
        End Set
    End Property

    Property WeiXin As String = ""
    Property LocalLevel As Integer
    ''' <summary>
    ''' Now() in these initializers is evaluated for each new instance, as it is for reviewDate, so
    ''' EndDate, UpdateDate and CreateDate start at the moment the object is constructed.
    ''' </summary>
    Property EndDate As Date = Now()
    Property UpdateDate As Date = Now()
    Property CreateDate As Date = Now()
    Property EnableState As Boolean
    Property Address As String = ""
    Property Phone As String = ""
    Property ContactUser As String = ""
    Property BelongsTo As Integer
    Property UserPwd As String = ""
    Property UserName As String = ""
    Property CenterSN As Integer
    Property tag As String = ""

    ''' <summary>
    ''' Reads bits 0 through 24 of rights, lowest bit first, into twenty-five flags; bits 25 and
    ''' above are ignored. dailyReport, ptLineRegionSet, SealAlert and VehicleInfoManage are in
    ''' neither conversion, so RightExt never reads or changes them. For example, rights = 5 (binary
    ''' 101) passes 1 for AddUser (bit 0), 0 for ModifyUser (bit 1), 1 for DeleteUser (bit 2) and 0
    ''' for every later flag. The function returns True whatever the input.
    ''' </summary>
    Public Function GetRightsFromUint64(ByVal rights As ULong) As Boolean
        Dim szRight As Byte
        Dim rightIndex As Integer = 0

        ' Shifting right by rightIndex and masking with 1 isolates one bit, so szRight is always 0
        ' or 1. The order of these steps fixes the bit layout: inserting or moving a step moves
        ' every later flag to a different bit.
        szRight = (rights >> rightIndex) And 1
        AddUser = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyUser = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        DeleteUser = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        AddVehicle = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ArrVehicle = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        DelVehicle = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        SetInterval = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        AllowCut = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        AllowListen = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyId = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyIP = ConvertByteToBoolean(szRight)


        ' ModifyEndVehicleServerDate takes bit 11 and ModifyEndServerDate bit 12, which is the
        ' reverse of the order their properties are declared in.
        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyEndVehicleServerDate = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyEndServerDate = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ModifyVehicle = ConvertByteToBoolean(szRight)


        ' SetOilOM is bit 14; it is followed by SetDistanceTip, BatchGpsLiXian, BatchAlert and the
        ' two photo flags at bits 15 to 19.
        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        SetOilOM = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        SetDistanceTip = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        BatchGpsLiXian = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        BatchAlert = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ManualTakePhoto = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        AutoTakePhoto = ConvertByteToBoolean(szRight)

        ' The report flags end the layout: NormalReport is bit 20, ExtendReport 21, MultiReport
        ' 22, OilReport 23 and TerminalDistanceReport 24.
        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        NormalReport = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        ExtendReport = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        MultiReport = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        OilReport = ConvertByteToBoolean(szRight)

        rightIndex += 1
        szRight = (rights >> rightIndex) And 1
        TerminalDistanceReport = ConvertByteToBoolean(szRight)

        Return True
    End Function

    ''' <summary>
    ''' Builds the mask as the sum, over the same twenty-five flags, of the flag's byte value times
    ''' 2 raised to a position. Each position is the numeric value of the matching
    ''' EnumUserRightsList member, not the fixed order used in GetRightsFromUint64. VB's ^ operator
    ''' yields Double, so the whole sum is a Double that is converted to ULong when returned. A
    ''' False flag contributes 0. For example, if only AddUser and DeleteUser are True and their
    ''' members have the values 0 and 2, the sum is 1 + 4 = 5.
    ''' </summary>
    Function ConvertRightsToUint64() As ULong
        ConvertRightsToUint64 =
            ConvertBooleanToByte(AddUser) * 2 ^ GetRightIndex(EnumUserRightsList.创建子帐户) + ConvertBooleanToByte(ModifyUser) * 2 ^ GetRightIndex(EnumUserRightsList.修改子帐户) + ConvertBooleanToByte(DeleteUser) * 2 ^ GetRightIndex(EnumUserRightsList.删除子帐户) + ConvertBooleanToByte(AddVehicle) * 2 ^ GetRightIndex(EnumUserRightsList.添加设备) + ConvertBooleanToByte(ArrVehicle) * 2 ^ GetRightIndex(EnumUserRightsList.分配设备) + ConvertBooleanToByte(DelVehicle) * 2 ^ GetRightIndex(EnumUserRightsList.删除设备) + ConvertBooleanToByte(SetInterval) * 2 ^ GetRightIndex(EnumUserRightsList.短间隔定位) + ConvertBooleanToByte(AllowCut) * 2 ^ GetRightIndex(EnumUserRightsList.断油断电) + ConvertBooleanToByte(AllowListen) * 2 ^ GetRightIndex(EnumUserRightsList.监听) + ConvertBooleanToByte(ModifyId) * 2 ^ GetRightIndex(EnumUserRightsList.修改ID) +
            ConvertBooleanToByte(ModifyIP) * 2 ^ GetRightIndex(EnumUserRightsList.修改IP) + ConvertBooleanToByte(ModifyEndVehicleServerDate) * 2 ^ GetRightIndex(EnumUserRightsList.修改设备到期时间) + ConvertBooleanToByte(ModifyEndServerDate) * 2 ^ GetRightIndex(EnumUserRightsList.修改帐号到期时间) + ConvertBooleanToByte(ModifyVehicle) * 2 ^ GetRightIndex(EnumUserRightsList.修改设备) +
            ConvertBooleanToByte(SetOilOM) * 2 ^ GetRightIndex(EnumUserRightsList.设置采样值) + ConvertBooleanToByte(SetDistanceTip) * 2 ^ GetRightIndex(EnumUserRightsList.设置里程提醒) + ConvertBooleanToByte(BatchGpsLiXian) * 2 ^ GetRightIndex(EnumUserRightsList.处理GPS离线) + ConvertBooleanToByte(BatchAlert) * 2 ^ GetRightIndex(EnumUserRightsList.处理报警信息) + ConvertBooleanToByte(ManualTakePhoto) * 2 ^ GetRightIndex(EnumUserRightsList.手动拍照) + ConvertBooleanToByte(AutoTakePhoto) * 2 ^ GetRightIndex(EnumUserRightsList.自动拍照) + ConvertBooleanToByte(NormalReport) * 2 ^ GetRightIndex(EnumUserRightsList.通用统计) +
            ConvertBooleanToByte(ExtendReport) * 2 ^ GetRightIndex(EnumUserRightsList.ExtendReport) + ConvertBooleanToByte(MultiReport) * 2 ^ GetRightIndex(EnumUserRightsList.MultiReport) + ConvertBooleanToByte(OilReport) * 2 ^ GetRightIndex(EnumUserRightsList.OilReport) + ConvertBooleanToByte(TerminalDistanceReport) * 2 ^ GetRightIndex(EnumUserRightsList.TerminalDistanceReport)
    End Function

    ''' <summary>
    ''' Returns the member's underlying number through a round trip. CUInt gives the number,
    ''' Enum.Parse parses its text back into the member, and the return converts that member to
    ''' ULong. ConvertRightsToUint64 uses the result as the exponent of a power of two.
    ''' </summary>
    Public Function GetRightIndex(ByVal r As EnumUserRightsList) As ULong
        Return [Enum].Parse(GetType(EnumUserRightsList), CUInt(r))
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The guard makes any later call skip the reset. disposedValue is set after both Ifs, so
        ' it also becomes True when disposing is False.
        If Not Me.disposedValue Then
            If disposing Then
                ' Assigning Nothing to a value-type property stores that type's default.
                ' BelongsTo, CenterSN and LocalLevel become 0, EnableState becomes False and the
                ' dates become Date.MinValue, while the string properties become Nothing rather
                ' than empty.
                Address = Nothing
                BelongsTo = Nothing
                CenterSN = Nothing
                ContactUser = Nothing
                CreateDate = Nothing
                EnableState = Nothing
                EndDate = Nothing
                LocalLevel = Nothing
                Phone = Nothing
                UpdateDate = Nothing
                UserName = Nothing
                UserPwd = Nothing
                ' Goes through the setter with 0, which clears all twenty-five mapped permission
                ' flags.
                RightExt = Nothing
                WeiXin = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        ' Runs after Dispose(True) so the runtime does not queue this object for finalization.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
