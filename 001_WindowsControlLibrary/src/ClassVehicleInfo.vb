' Holds one vehicle record as a serializable bag of properties: terminal, SIM, plate and serial
' identity, owner and contact details, grouping, review data, service dates and charges, and
' physical and fuel data. Most properties simply wrap one private field, many tagged with a Desc
' attribute carrying a Chinese caption. A few setters also write a second field, so an obsolete or
' alternative property reads the same value. The constructor leaves every string field as an empty
' string rather than Nothing and assigns fixed defaults. Equal compares a subset of identity and
' description fields, Clone copies field by field, and Dispose resets most fields to Nothing or
' zero.
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.ModuleEnum

''' <summary>
''' Every field is a string, number, date, enum or boolean, so serialization captures the whole
''' state, including the mirrored fields _TId and VsnValue and the disposedValue flag.
''' </summary>
<Serializable> Public Class ClassVehicleInfo
    Implements IDisposable

    ''' <summary>
    ''' MemberwiseClone copies each field. No field refers to a mutable object, so later changes to
    ''' one instance never show in the other. disposedValue is copied too, so a clone of a disposed
    ''' record skips its own Dispose reset.
    ''' </summary>
    Public Function Clone() As ClassVehicleInfo
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' Field initializers run before this body, and many fields are then set twice: first directly,
    ''' later through the property. The later assignment is the one that stays, so changing an early
    ''' default alone may have no effect.
    ''' </summary>
    Public Sub New()
        _groupName = ""
        _TId = ""
        _gongSi = ""
        _simNo = ""
        _VehicleNO = ""
        _cheJiaoHaoValue = ""
        _Owner = ""
        _OwnerAddress = ""
        _OwnerMobileTelephone = ""
        Me.OwnerPhone2Value = ""
        _Id = ""
        _FaDongJiHao = ""
        _registerTime = Now
        _endSerVerTime = Now
        _queryPWD = ""
        jgListValue = ""
        jgNameListValue = ""
        carColorValue = ""
        carModelValue = ""
        emailValue = ""
        yzbmValue = ""
        firstUserNameValue = ""
        firstUserPhoneValue = ""
        secondUserNameValue = ""
        secondUserPhoneValue = ""
        memoInfoValue = ""
        OwnerPhone1 = ""
        ProductModelValue = ""
        transTypeValue = ""
        vendorValue = ""
        brandValue = ""
        buyDateValue = Now
        ' BelongsTo, GroupID, StoreIndex and vehiclesn start at -1, unlike the 0 that Dispose
        ' leaves in BelongsTo, GroupID and vehiclesn, so the two states can be told apart.
        Me.BelongsTo = -1
        Me.CarColor = ""
        Me.CarModel = ""
        Me.CheJiaoHao = ""
        Me.Email = ""
        Me.endSerVerTime = DateAdd(DateInterval.Year, 1, Now)
        Me.FaDongJiHao = ""
        Me.FirstUserName = ""
        Me.FirstUserPhone = ""
        Me.fullCostOil = Decimal.Zero
        Me.halfCostOil = Decimal.Zero
        Me.emptyCostOil = Decimal.Zero
        Me.GongSi = ""
        Me.GroupID = -1
        Me.groupName = ""
        Me.MemoInfo = ""
        ' OprState is set only here; nothing in this class changes it later, and Dispose leaves it
        ' as is.
        Me.OprState = EnumDatabaseOprState.未知
        Me.Owner = ""
        Me.OwnerAddress = ""
        Me.OwnerId = ""
        Me.OwnerMobileTelephone = ""
        Me.QueryPwd = ""
        Me.RegisterTime = Now()
        Me.SecondUserName = ""
        Me.SecondUserPhone = ""
        Me.SerVerCharge = Decimal.Zero
        Me.Sex = EnumSex.男
        Me.SimNo = ""
        Me.StoreIndex = -1
        Me.TerminalID = ""
        Me.VehicleEnableState = False
        Me.VehicleNO = ""
        Me.VehicleType = EnumCarTypeCn.未知
        Me.vehiclesn = -1
        Me.Yzbm = ""

        tag = ""
        qiTa = ""
        qiTa2 = ""
        buyDate = Now
        brand = ""
        vendor = ""
        useYearLimit = 0
        transType = ""
        ' 0.0 is a Double literal converted to a Decimal zero; vehicleWeight below gets the same
        ' conversion.
        loadWeight = 0.0
        vehicleWeight = 0.0
        ' maintenancePeriod 12 and airDischarge 2 are fixed constructor defaults; nothing else in
        ' this class derives or checks them.
        maintenancePeriod = 12
        yingYunStatus = EnumYingYunStatus.营运
        fuelType = EnumFuelType.汽油
        tankSize = Decimal.Zero
        tankShape = EnumTankShape.方型
        airDischarge = 2
        plateColor = EnumPlateColor.蓝色

        ProductModel = ""

    End Sub

    ''' <summary>
    ''' company and GongSi keep separate fields, so setting one never changes the other. Only GongSi
    ''' is cleared by Dispose, and neither is compared by Equal.
    ''' </summary>
    Dim companyValue As String = ""
    <Desc("公司")>
    Public Property company() As String
        Get
            Return Me.companyValue
        End Get
        Set(ByVal value As String)
            Me.companyValue = value
        End Set
    End Property

    Public Function Equal(ByVal v As ClassVehicleInfo) As Boolean

        ' If v is Nothing, the first read of v.TerminalID throws, the Catch sets False, and the
        ' caller sees no exception.
        Try
            ' VB string <> treats Nothing and "" as equal. A disposed record, whose strings are
            ' Nothing, therefore matches a fresh record's empty strings on these fields.
            If Me.TerminalID <> v.TerminalID Then Return False
            If Me.VehicleNO <> v.VehicleNO Then Return False
            If Me.SimNo <> v.SimNo Then Return False
            If Me.BelongsTo <> v.BelongsTo Then Return False
            If Me.CarColor <> v.CarColor Then Return False
            If Me.CarModel <> v.CarModel Then Return False
            If Me.CheJiaoHao <> v.CheJiaoHao Then Return False
            If Me.FaDongJiHao <> v.FaDongJiHao Then Return False
            If Me.GroupID <> v.GroupID Then Return False
            If Me.Owner <> v.Owner Then Return False
            If Me.SimNo <> v.SimNo Then Return False
            If Me.VehicleType <> v.VehicleType Then Return False

            ' Fields not checked above, such as phones, dates, charges, StoreIndex, OprState and
            ' review data, do not affect the result. Records that differ only there count as
            ' equal.
            Equal = True
        Catch ex As Exception
            Equal = False
        End Try
    End Function

    ''' <summary>
    ''' Starts at -1 from its initializer; the constructor, Equal and Dispose never touch it.
    ''' </summary>
    Dim srcCentersnValue As Integer = -1
    Public Property srcCentersn() As Integer
        Get
            Return Me.srcCentersnValue
        End Get
        Set(ByVal value As Integer)
            Me.srcCentersnValue = value
        End Set
    End Property


    ''' <summary>
    ''' The constructor never sets VehicleModel, so it keeps "" from its initializer until a caller
    ''' assigns it.
    ''' </summary>
    Dim VehicleModelValue As String = ""
    <Desc("车辆型号")>
    Public Property VehicleModel() As String
        Get
            Return Me.VehicleModelValue
        End Get
        Set(ByVal value As String)
            Me.VehicleModelValue = value
            ' Setting VehicleModel also overwrites CarModel, which Equal compares. Setting
            ' CarModel directly leaves VehicleModel unchanged, so the two can differ.
            Me.CarModel = value
        End Set
    End Property

    Dim TerminalIDValue As String = ""
    <Desc("设备号")>
    Public Property TerminalID() As String  '终端号
        Get
            Return Me.TerminalIDValue
        End Get
        Set(ByVal value As String)
            ' The write to _TId keeps the obsolete TId returning the same value. TId's own setter
            ' writes only _TId, so after TId is set, TerminalID still returns its old value.
            Me.TerminalIDValue = value
            Me._TId = value
        End Set
    End Property

    Dim vehiclesnValue As Integer
    <Desc("车辆标识")>
    Public Property vehiclesn() As Integer  '车辆标识
        Get
            Return Me.vehiclesnValue
        End Get
        Set(ByVal value As Integer)
            Me.vehiclesnValue = value
            ' Mirrors the serial into VsnValue for the obsolete Vsn; Dispose's vehiclesn = Nothing
            ' therefore zeroes both.
            Me.VsnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the time the object was created from its initializer; neither the constructor nor
    ''' Dispose changes it.
    ''' </summary>
    Dim reviewDateValue As Date = Now
    <Desc("审核日期")>
    Public Property reviewDate() As Date
        Get
            Return Me.reviewDateValue
        End Get
        Set(ByVal value As Date)
            Me.reviewDateValue = value
        End Set
    End Property

    Dim reviewPersonValue As String = ""
    <Desc("审核人")>
    Public Property reviewPerson() As String
        Get
            Return Me.reviewPersonValue
        End Get
        Set(ByVal value As String)
            Me.reviewPersonValue = value
        End Set
    End Property

    Dim reviewSuggestionValue As String = ""
    <Desc("审核建议")>
    Public Property reviewSuggestion() As String
        Get
            Return Me.reviewSuggestionValue
        End Get
        Set(ByVal value As String)
            Me.reviewSuggestionValue = value
        End Set
    End Property

    ''' <summary>
    ''' Not set in the constructor, so it starts at the enum's zero value.
    ''' </summary>
    Dim reviewStatusValue As EnumReviewStatus
    <Desc("审核状态")>
    Public Property reviewStatus() As EnumReviewStatus
        Get
            Return Me.reviewStatusValue
        End Get
        Set(ByVal value As EnumReviewStatus)
            Me.reviewStatusValue = value
        End Set
    End Property


    ''' <summary>
    ''' Default False; not compared by Equal and not reset by Dispose.
    ''' </summary>
    Dim IsSelectedValue As Boolean

    Public Property IsSelected() As Boolean
        Get
            Return Me.IsSelectedValue
        End Get
        Set(ByVal value As Boolean)
            Me.IsSelectedValue = value
        End Set
    End Property

    Dim qiTaValue As String = ""
    <Desc("其它")>
    Public Property qiTa() As String  '其它
        Get
            Return Me.qiTaValue
        End Get
        Set(ByVal value As String)
            Me.qiTaValue = value
        End Set
    End Property

    Dim qiTa2Value As String = ""
    Public Property qiTa2() As String  '其它
        Get
            Return qiTa2Value
        End Get
        Set(value As String)
            qiTa2Value = value
        End Set
    End Property

    Dim tagValue As String = ""
    <Desc("备注")>
    Public Property tag() As String
        Get
            Return Me.tagValue
        End Get
        Set(ByVal value As String)
            Me.tagValue = value
        End Set
    End Property

    Dim oprStateValue As EnumDatabaseOprState  '存储状态
    Public Property OprState() As EnumDatabaseOprState
        Get
            Return Me.oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            Me.oprStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Set to -1 by the constructor; Dispose leaves it unchanged.
    ''' </summary>
    Dim storeIndexValue As Integer
    Public Property StoreIndex() As Integer '存储索引
        Get
            Return Me.storeIndexValue
        End Get
        Set(ByVal value As Integer)
            Me.storeIndexValue = value
        End Set
    End Property

    Dim BelongsToValue As Integer
    Public Property BelongsTo() As Integer  '所属车队
        Get
            Return Me.BelongsToValue
        End Get
        Set(ByVal value As Integer)
            Me.BelongsToValue = value
        End Set
    End Property

    Dim GroupIDValue As Integer
    Public Property GroupID() As Integer  '所属分组
        Get
            Return Me.GroupIDValue
        End Get
        Set(ByVal value As Integer)
            Me.GroupIDValue = value
        End Set
    End Property

    Dim _groupName As String
    <Desc("组名")>
    Public Property groupName() As String  '组名
        Get
            Return Me._groupName
        End Get
        Set(ByVal value As String)
            Me._groupName = value
        End Set
    End Property


    Dim _TId As String '终端号码
    <Obsolete("已过时，请使用terminalId")>
    Public Property TId() As String
        Get
            Return Me._TId
        End Get
        Set(ByVal value As String)
            Me._TId = value
        End Set
    End Property

    Dim _gongSi As String
    <Desc("归属公司")>
    Public Property GongSi() As String
        Get
            Return Me._gongSi
        End Get
        Set(ByVal value As String)
            Me._gongSi = value
        End Set
    End Property

    Dim _simNo As String 'SIM卡号
    <Desc("SIM卡号")>
    Public Property SimNo() As String
        Get
            Return Me._simNo
        End Get
        Set(ByVal value As String)
            Me._simNo = value
        End Set
    End Property

    Dim _VehicleNO As String   '车牌号码
    <Desc("车牌号")>
    Public Property VehicleNO() As String
        Get
            Return Me._VehicleNO
        End Get
        Set(ByVal value As String)
            Me._VehicleNO = value
        End Set
    End Property

    Dim _VehicleType As EnumCarTypeCn   '车辆类型
    <Desc("车辆类型")>
    Public Property VehicleType() As EnumCarTypeCn
        Get
            Return Me._VehicleType
        End Get
        Set(ByVal value As EnumCarTypeCn)
            Me._VehicleType = value
        End Set
    End Property

    Dim _cheJiaoHaoValue As String '车架号
    <Desc("车架号")>
    Public Property CheJiaoHao() As String
        Get
            Return Me._cheJiaoHaoValue
        End Get
        Set(ByVal value As String)
            Me._cheJiaoHaoValue = value
        End Set
    End Property

    Dim _Owner As String
    <Desc("车主")>
    Public Property Owner() As String   '车的主人
        Get
            Return Me._Owner
        End Get
        Set(ByVal value As String)
            Me._Owner = value
        End Set
    End Property

    Dim _OwnerAddress As String
    <Desc("地址")>
    Public Property OwnerAddress() As String  '主人地址
        Get
            Return Me._OwnerAddress
        End Get
        Set(ByVal value As String)
            Me._OwnerAddress = value
        End Set
    End Property

    Dim _OwnerMobileTelephone As String
    <Desc("车主电话")>
    Public Property OwnerMobileTelephone() As String  '主人电话
        Get
            Return Me._OwnerMobileTelephone
        End Get
        Set(ByVal value As String)
            Me._OwnerMobileTelephone = value
        End Set
    End Property

    ''' <summary>
    ''' Like OwnerPhone1, not reset by Dispose, so both phone values survive disposal, unlike
    ''' OwnerMobileTelephone.
    ''' </summary>
    Dim OwnerPhone2Value As String
    <Desc("车主电话2")>
    Public Property OwnerPhone2() As String
        Get
            Return Me.OwnerPhone2Value
        End Get
        Set(ByVal value As String)
            Me.OwnerPhone2Value = value
        End Set
    End Property

    Dim _Id As String
    <Desc("身份证号")>
    Public Property OwnerId() As String  '主人身份证
        Get
            Return Me._Id
        End Get
        Set(ByVal value As String)
            Me._Id = value
        End Set
    End Property

    Dim _FaDongJiHao As String '车的FaDongJiHao
    <Desc("发动机号")>
    Public Property FaDongJiHao() As String  '发动机号
        Get
            Return Me._FaDongJiHao
        End Get
        Set(ByVal value As String)
            Me._FaDongJiHao = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime and Date are the same type in VB, so the property and field need no conversion.
    ''' Dispose's Nothing leaves Date.MinValue here.
    ''' </summary>
    Dim _registerTime As DateTime   '车辆登记时间
    <Desc("注册时间")>
    Public Property RegisterTime() As Date
        Get
            Return Me._registerTime
        End Get
        Set(ByVal value As Date)
            Me._registerTime = value
        End Set
    End Property

    Dim _endSerVerTime As DateTime   '服务终止时间
    <Desc("到期时间")>
    Public Property endSerVerTime() As Date
        Get
            Return Me._endSerVerTime
        End Get
        Set(ByVal value As Date)
            Me._endSerVerTime = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing in Dispose stores Decimal zero, the same as the constructor default.
    ''' </summary>
    Dim _serVerCharge As Decimal   '服务收费
    <Desc("收费")>
    Public Property SerVerCharge() As Decimal
        Get
            Return Me._serVerCharge
        End Get
        Set(ByVal value As Decimal)
            Me._serVerCharge = value
        End Set
    End Property


    ''' <summary>
    ''' Stored and returned exactly as set, with no transformation in this class. It is included in
    ''' Clone copies and serialized state.
    ''' </summary>
    Dim _queryPWD As String  '查询密码
    <Desc("查询密码")>
    Public Property QueryPwd() As String
        Get
            Return Me._queryPWD
        End Get
        Set(ByVal value As String)
            Me._queryPWD = value
        End Set
    End Property

    ''' <summary>
    ''' The empty, half and full consumption values each default to Decimal.Zero, and Dispose resets
    ''' all three to zero.
    ''' </summary>
    Dim _emptyCostOil As Decimal
    <Desc("空载油耗")>
    Public Property emptyCostOil() As Decimal
        Get
            Return Me._emptyCostOil
        End Get
        Set(ByVal value As Decimal)
            Me._emptyCostOil = value
        End Set
    End Property

    Dim _halfCostOil As Decimal  '半载油耗
    <Desc("半载油耗")>
    Public Property halfCostOil() As Decimal
        Get
            Return Me._halfCostOil
        End Get
        Set(ByVal value As Decimal)
            Me._halfCostOil = value
        End Set
    End Property

    Dim _fullCostOil As Decimal   '满载油耗
    <Desc("满耗油耗")>
    Public Property fullCostOil() As Decimal
        Get
            Return Me._fullCostOil
        End Get
        Set(ByVal value As Decimal)
            Me._fullCostOil = value
        End Set
    End Property

    Dim VsnValue As Integer  '服务索引号
    <Obsolete("已过时，请使用vehiclesn")>
    Public Property Vsn() As Integer
        Get
            Return Me.VsnValue
        End Get
        Set(ByVal value As Integer)
            Me.VsnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False; Dispose's Nothing also yields False, so the flag alone cannot show
    ''' whether the record was disposed.
    ''' </summary>
    Dim _VehicleEnableState As Boolean   '车辆有效标记
    <Desc("是否可用")>
    Public Property VehicleEnableState() As Boolean
        Get
            Return Me._VehicleEnableState
        End Get
        Set(ByVal value As Boolean)
            Me._VehicleEnableState = value
        End Set
    End Property

    ''' <summary>
    ''' jgList and jgNameList are independent strings here. No code in this class keeps them in
    ''' step, and Dispose does not reset them.
    ''' </summary>
    Dim jgListValue As String
    Public Property jgList() As String
        Get
            Return Me.jgListValue
        End Get
        Set(ByVal value As String)
            Me.jgListValue = value
        End Set
    End Property

    Dim jgNameListValue As String
    Public Property jgNameList() As String
        Get
            Return Me.jgNameListValue
        End Get
        Set(ByVal value As String)
            Me.jgNameListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Compared by Equal but not reset by Dispose, so it keeps its value after disposal.
    ''' </summary>
    Dim carColorValue As String
    <Desc("车辆颜色")>
    Public Property CarColor() As String
        Get
            Return Me.carColorValue
        End Get
        Set(ByVal value As String)
            Me.carColorValue = value
        End Set
    End Property


    Dim carModelValue As String
    <Desc("车辆型号")>
    Public Property CarModel() As String
        Get
            Return Me.carModelValue
        End Get
        Set(ByVal value As String)
            Me.carModelValue = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor picks 男, but Dispose's Nothing stores the enum's zero member, which may be a
    ''' different value.
    ''' </summary>
    Dim sexValue As EnumSex
    <Desc("司机性别")>
    Public Property Sex() As EnumSex
        Get
            Return Me.sexValue
        End Get
        Set(ByVal value As EnumSex)
            Me.sexValue = value
        End Set
    End Property

    Dim emailValue As String
    Public Property Email() As String
        Get
            Return Me.emailValue
        End Get
        Set(ByVal value As String)
            Me.emailValue = value
        End Set
    End Property

    Dim yzbmValue As String
    Public Property Yzbm() As String
        Get
            Return Me.yzbmValue
        End Get
        Set(ByVal value As String)
            Me.yzbmValue = value
        End Set
    End Property

    Dim firstUserNameValue As String
    <Desc("司机姓名")>
    Public Property FirstUserName() As String
        Get
            Return Me.firstUserNameValue
        End Get
        Set(ByVal value As String)
            Me.firstUserNameValue = value
        End Set
    End Property

    Dim firstUserPhoneValue As String
    <Desc("联系电话")>
    Public Property FirstUserPhone() As String
        Get
            Return Me.firstUserPhoneValue
        End Get
        Set(ByVal value As String)
            Me.firstUserPhoneValue = value
        End Set
    End Property

    Dim secondUserNameValue As String
    <Desc("联系人姓名")>
    Public Property SecondUserName() As String
        Get
            Return Me.secondUserNameValue
        End Get
        Set(ByVal value As String)
            Me.secondUserNameValue = value
        End Set
    End Property

    Dim secondUserPhoneValue As String
    <Desc("联系人电话")>
    Public Property SecondUserPhone() As String
        Get
            Return Me.secondUserPhoneValue
        End Get
        Set(ByVal value As String)
            Me.secondUserPhoneValue = value
        End Set
    End Property


    Dim memoInfoValue As String

    Public Property MemoInfo() As String
        Get
            Return Me.memoInfoValue
        End Get
        Set(ByVal value As String)
            Me.memoInfoValue = value
        End Set
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' Marks that Dispose has run, so a second call skips the reset. It is also copied by Clone and
    ''' serialized.
    ''' </summary>
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call resets fields; later calls only set the flag again.
        If Not Me.disposedValue Then
            ' The class holds no unmanaged state, so a call with disposing False only sets the
            ' flag.
            If disposing Then
                ' Resets go through the setters, so TerminalID = Nothing also clears _TId and
                ' vehiclesn = Nothing zeroes Vsn. Value types given Nothing take their defaults:
                ' GroupID 0, dates Date.MinValue, enums their zero member. The setters have no
                ' disposed check, so the object can still be refilled and reused.
                Me.BelongsTo = 0
                Me.CheJiaoHao = Nothing
                Me.Email = Nothing
                Me.emptyCostOil = Decimal.Zero
                Me.endSerVerTime = Nothing
                Me.FaDongJiHao = Nothing
                Me.FirstUserName = Nothing
                Me.FirstUserPhone = Nothing
                Me.fullCostOil = Decimal.Zero
                Me.GongSi = Nothing
                Me.GroupID = Nothing
                Me.groupName = Nothing
                Me.halfCostOil = Decimal.Zero
                Me.Owner = Nothing
                Me.OwnerAddress = Nothing
                Me.OwnerId = Nothing
                Me.OwnerMobileTelephone = Nothing
                Me.QueryPwd = Nothing
                Me.RegisterTime = Nothing
                Me.SecondUserName = Nothing
                Me.SecondUserPhone = Nothing
                Me.SerVerCharge = Nothing
                Me.Sex = Nothing
                Me.SimNo = Nothing
                Me.TerminalID = Nothing
                Me.VehicleEnableState = Nothing
                Me.VehicleNO = Nothing
                Me.VehicleType = Nothing
                Me.vehiclesn = Nothing
                Me.Yzbm = Nothing
            End If
        End If
        ' This sits outside both If blocks, so the flag is set on every call, including a first
        ' call with disposing False.
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean)中。
        Dispose(True)
        ' This class defines no Finalize override, so the call matters only for a derived class
        ' that adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Dim _OwnerPhone1 As String
    Public Property OwnerPhone1 As String
        Get
            Return _OwnerPhone1
        End Get
        Set(value As String)
            _OwnerPhone1 = value
        End Set
    End Property

    Dim ProductModelValue As String
    <Desc("产品型号")>
    Public Property ProductModel() As String
        Get
            Return Me.ProductModelValue
        End Get
        Set(ByVal value As String)
            Me.ProductModelValue = value
        End Set
    End Property

    Dim plateColorValue As EnumPlateColor
    <Desc("车牌颜色")>
    Public Property plateColor() As EnumPlateColor
        Get
            Return Me.plateColorValue
        End Get
        Set(ByVal value As EnumPlateColor)
            Me.plateColorValue = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal field; the constructor stores 2 through the property.
    ''' </summary>
    Dim airDischargeValue As Decimal
    <Desc("排气量")>
    Public Property airDischarge() As Decimal
        Get
            Return Me.airDischargeValue
        End Get
        Set(ByVal value As Decimal)
            Me.airDischargeValue = value
        End Set
    End Property


    Dim tankShapeValue As EnumTankShape
    <Desc("油箱形状")>
    Public Property tankShape() As EnumTankShape
        Get
            Return Me.tankShapeValue
        End Get
        Set(ByVal value As EnumTankShape)
            Me.tankShapeValue = value
        End Set
    End Property

    Dim tankSizeValue As Decimal
    <Desc("油箱大小")>
    Public Property tankSize() As Decimal
        Get
            Return Me.tankSizeValue
        End Get
        Set(ByVal value As Decimal)
            Me.tankSizeValue = value
        End Set
    End Property

    Dim fuelTypeValue As EnumFuelType
    <Desc("燃油类型")>
    Public Property fuelType() As EnumFuelType
        Get
            Return Me.fuelTypeValue
        End Get
        Set(ByVal value As EnumFuelType)
            Me.fuelTypeValue = value
        End Set
    End Property

    Dim yingYunStatusValue As EnumYingYunStatus
    <Desc("营运状态")>
    Public Property yingYunStatus() As EnumYingYunStatus
        Get
            Return Me.yingYunStatusValue
        End Get
        Set(ByVal value As EnumYingYunStatus)
            Me.yingYunStatusValue = value
        End Set
    End Property

    Dim maintenancePeriodValue As Integer
    Public Property maintenancePeriod() As Integer
        Get
            Return Me.maintenancePeriodValue
        End Get
        Set(ByVal value As Integer)
            Me.maintenancePeriodValue = value
        End Set
    End Property

    ''' <summary>
    ''' Not set in the constructor, so it starts at 0, and Dispose does not reset it.
    ''' </summary>
    Dim manedCountValue As Integer
    <Desc("核载人数")>
    Public Property manedCount() As Integer
        Get
            Return Me.manedCountValue
        End Get
        Set(ByVal value As Integer)
            Me.manedCountValue = value
        End Set
    End Property

    Dim vehicleWeightValue As Decimal
    <Desc("车重")>
    Public Property vehicleWeight() As Decimal
        Get
            Return Me.vehicleWeightValue
        End Get
        Set(ByVal value As Decimal)
            Me.vehicleWeightValue = value
        End Set
    End Property

    Dim loadWeightValue As Decimal
    <Desc("核载重量")>
    Public Property loadWeight() As Decimal
        Get
            Return Me.loadWeightValue
        End Get
        Set(ByVal value As Decimal)
            Me.loadWeightValue = value
        End Set
    End Property

    Dim transTypeValue As String
    <Desc("运输类型")>
    Public Property transType() As String
        Get
            Return Me.transTypeValue
        End Get
        Set(ByVal value As String)
            Me.transTypeValue = value
        End Set
    End Property

    Dim useYearLimitValue As Integer
    <Desc("使用年限")>
    Public Property useYearLimit() As Integer
        Get
            Return Me.useYearLimitValue
        End Get
        Set(ByVal value As Integer)
            Me.useYearLimitValue = value
        End Set
    End Property

    Dim vendorValue As String
    <Desc("厂商")>
    Public Property vendor() As String
        Get
            Return Me.vendorValue
        End Get
        Set(ByVal value As String)
            Me.vendorValue = value
        End Set
    End Property

    Dim brandValue As String
    <Desc("车辆品牌")>
    Public Property brand() As String
        Get
            Return Me.brandValue
        End Get
        Set(ByVal value As String)
            Me.brandValue = value
        End Set
    End Property


    Dim buyDateValue As Date
    <Desc("购买日期")>
    Public Property buyDate() As Date
        Get
            Return Me.buyDateValue
        End Get
        Set(ByVal value As Date)
            Me.buyDateValue = value
        End Set
    End Property

End Class
