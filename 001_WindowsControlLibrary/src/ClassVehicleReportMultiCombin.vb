''' <summary>
''' Holds, in one object, the members inherited from ClassVehicleInfo together with the data of
''' IVehicleBaoXian, IDriverRoadTransCard and IDriverVehicleLicense. Each property only reads and
''' writes its own private backing field, with no validation or cross-field logic. Where more than
''' one interface declares a member with the same name, one implementation is public and the others
''' are private properties with separate fields. The value read therefore depends on whether the
''' object is reached through the class or through a particular interface. String fields start empty
''' and date fields start at the time of construction.
''' </summary>
Public Class ClassVehicleReportMultiCombin
    Inherits ClassVehicleInfo
    Implements IDriverRoadTransCard
    Implements IVehicleBaoXian
    Implements IDriverVehicleLicense

    ''' <summary>
    ''' The base constructor runs first, and the field initializers below run after it. Every Now()
    ''' default is therefore taken while this object is being constructed.
    ''' </summary>
    Sub New()
        MyBase.New
    End Sub

    Private snValue As Int32

    ''' <summary>
    ''' sn implements no interface and hides any inherited sn. IDriverRoadTransCard.sn and
    ''' IDriverVehicleLicense.sn are separate private properties, so setting this one leaves them
    ''' unchanged.
    ''' </summary>
    Public Shadows Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal  value As Integer)
            Me.snValue = value
        End Set
    End Property

    Private vehiclesnValue As Int32
    ''' <summary>
    ''' Only IVehicleBaoXian.vehiclesn maps to this public property, whose field starts at 0. The
    ''' other two interfaces' vehiclesn members use their own fields that start at -1, so the three
    ''' values can differ unless each one is set.
    ''' </summary>
    Public Shadows Property vehiclesn() As Integer Implements IVehicleBaoXian.vehiclesn
        Get
            Return Me.vehiclesnValue
        End Get
        Set(ByVal  value As Integer)
            Me.vehiclesnValue = value
        End Set
    End Property

    ''' <summary>
    ''' String fields in this class are initialised to "" instead of being left as Nothing, and a
    ''' setter stores whatever value it is given.
    ''' </summary>
    Private bBaoXianRenValue As String = ""
    Public Property bBaoXianRen() As String Implements IVehicleBaoXian.bBaoXianRen
        Get
            Return Me.bBaoXianRenValue
        End Get
        Set(ByVal  value As String)
            Me.bBaoXianRenValue = value
        End Set
    End Property

    ''' <summary>
    ''' bxBeginDate and bxEndDate both default to construction time, so a new object carries a
    ''' near-zero span until both are set. Nothing here checks that the end date follows the start
    ''' date.
    ''' </summary>
    Private bxBeginDateValue As DateTime = Now()
    Public Property bxBeginDate() As DateTime Implements IVehicleBaoXian.bxBeginDate
        Get
            Return Me.bxBeginDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.bxBeginDateValue = value
        End Set
    End Property

    Private bxEndDateValue As DateTime = Now()
    Public Property bxEndDate() As DateTime Implements IVehicleBaoXian.bxEndDate
        Get
            Return Me.bxEndDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.bxEndDateValue = value
        End Set
    End Property

    Private bBaoXianCardIdValue As String = ""
    Public Property bBaoXianCardId() As String Implements IVehicleBaoXian.bBaoXianCardId
        Get
            Return Me.bBaoXianCardIdValue
        End Get
        Set(ByVal  value As String)
            Me.bBaoXianCardIdValue = value
        End Set
    End Property

    Private bxCompanyValue As String = ""
    Public Property bxCompany() As String Implements IVehicleBaoXian.bxCompany
        Get
            Return Me.bxCompanyValue
        End Get
        Set(ByVal  value As String)
            Me.bxCompanyValue = value
        End Set
    End Property

    Private jdcBaoDanValue As String = ""
    Public Property jdcBaoDan() As String Implements IVehicleBaoXian.jdcBaoDan
        Get
            Return Me.jdcBaoDanValue
        End Get
        Set(ByVal  value As String)
            Me.jdcBaoDanValue = value
        End Set
    End Property

    Private jqxBaoDanValue As String = ""
    Public Property jqxBaoDan() As String Implements IVehicleBaoXian.jqxBaoDan
        Get
            Return Me.jqxBaoDanValue
        End Get
        Set(ByVal  value As String)
            Me.jqxBaoDanValue = value
        End Set
    End Property

    Private jdcPhotoValue As String = ""
    Public Property jdcPhoto() As String Implements IVehicleBaoXian.jdcPhoto
        Get
            Return Me.jdcPhotoValue
        End Get
        Set(ByVal  value As String)
            Me.jdcPhotoValue = value
        End Set
    End Property

    Private jqxPhotoValue As String = ""
    Public Property jqxPhoto() As String Implements IVehicleBaoXian.jqxPhoto
        Get
            Return Me.jqxPhotoValue
        End Get
        Set(ByVal  value As String)
            Me.jqxPhotoValue = value
        End Set
    End Property

    Private createDateValue As DateTime = Now()
    ''' <summary>
    ''' The public createDate serves IVehicleBaoXian only. IDriverRoadTransCard and
    ''' IDriverVehicleLicense each keep a private createDate with its own field. Shadows means a
    ''' ClassVehicleInfo-typed reference resolves to the inherited member instead.
    ''' </summary>
    Public Shadows Property createDate() As DateTime Implements IVehicleBaoXian.createDate
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.createDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' This property is private, so this vehiclesn can be reached only by casting the object to
    ''' IDriverRoadTransCard. Its -1 default differs from the 0 that the public vehiclesn starts
    ''' with.
    ''' </summary>
    Private IDriverRoadTransCard_vehiclesnValue As Int32 = -1
    Private Property IDriverRoadTransCard_vehiclesn() As Int32 Implements IDriverRoadTransCard.vehiclesn
        Get
            Return IDriverRoadTransCard_vehiclesnValue
        End Get
        Set(value As Int32)
            IDriverRoadTransCard_vehiclesnValue = value
        End Set
    End Property

    Private valideDateValue As DateTime = Now()
    ''' <summary>
    ''' The public valideDate belongs to IDriverRoadTransCard. IDriverVehicleLicense.valideDate is a
    ''' separate private property, so reading valideDate on the class never returns that value.
    ''' </summary>
    Public Shadows Property valideDate() As DateTime Implements IDriverRoadTransCard.valideDate
        Get
            Return Me.valideDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.valideDateValue = value
        End Set
    End Property


    Private IDriverRoadTransCard_snValue As Int32
    ''' <summary>
    ''' Reachable only through an IDriverRoadTransCard reference. It starts at 0 and is independent
    ''' of the public sn.
    ''' </summary>
    Private Property IDriverRoadTransCard_sn() As Int32 Implements IDriverRoadTransCard.sn
        Get
            Return IDriverRoadTransCard_snValue
        End Get
        Set(value As Int32)
            IDriverRoadTransCard_snValue = value
        End Set
    End Property

    Private nameValue As String = ""
    Public Property name() As String Implements IDriverRoadTransCard.name
        Get
            Return Me.nameValue
        End Get
        Set(ByVal  value As String)
            Me.nameValue = value
        End Set
    End Property

    Private IDriverRoadTransCard_vehicleNoValue As String = ""
    ''' <summary>
    ''' Public despite the interface-prefixed field name, so vehicleNo on the class and vehicleNo
    ''' through IDriverRoadTransCard are the same value.
    ''' </summary>
    Public Property vehicleNo() As String Implements IDriverRoadTransCard.vehicleNo
        Get
            Return IDriverRoadTransCard_vehicleNoValue
        End Get
        Set(value As String)
            IDriverRoadTransCard_vehicleNoValue = value
        End Set
    End Property

    Private IDriverRoadTransCard_vehicleTypeValue As String = ""
    ''' <summary>
    ''' vehicleType on the class is the IDriverRoadTransCard member.
    ''' IDriverVehicleLicense.vehicleType is a private property backed by a separate field.
    ''' </summary>
    Public Property vehicleType() As String Implements IDriverRoadTransCard.vehicleType
        Get
            Return IDriverRoadTransCard_vehicleTypeValue
        End Get
        Set(value As String)
            IDriverRoadTransCard_vehicleTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' weightSit and size are stored as strings, so setting them applies no numeric check or
    ''' conversion.
    ''' </summary>
    Private weightSitValue As String = ""
    Public Property weightSit() As String Implements IDriverRoadTransCard.weightSit
        Get
            Return Me.weightSitValue
        End Get
        Set(ByVal  value As String)
            Me.weightSitValue = value
        End Set
    End Property

    Private sizeValue As String = ""
    Public Property size() As String Implements IDriverRoadTransCard.size
        Get
            Return Me.sizeValue
        End Get
        Set(ByVal  value As String)
            Me.sizeValue = value
        End Set
    End Property

    Private cardDepartValue As String = ""
    Public Property cardDepart() As String Implements IDriverRoadTransCard.cardDepart
        Get
            Return Me.cardDepartValue
        End Get
        Set(ByVal  value As String)
            Me.cardDepartValue = value
        End Set
    End Property

    Private transNoValue As String = ""
    Public Property transNo() As String Implements IDriverRoadTransCard.transNo
        Get
            Return Me.transNoValue
        End Get
        Set(ByVal  value As String)
            Me.transNoValue = value
        End Set
    End Property

    Private cardSignDateValue As DateTime = Now()
    Public Property cardSignDate() As DateTime Implements IDriverRoadTransCard.cardSignDate
        Get
            Return Me.cardSignDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.cardSignDateValue = value
        End Set
    End Property

    Private cardNoValue As String = ""
    Public Property cardNo() As String Implements IDriverRoadTransCard.cardNo
        Get
            Return Me.cardNoValue
        End Get
        Set(ByVal  value As String)
            Me.cardNoValue = value
        End Set
    End Property

    Private creatorValue As String = ""
    ''' <summary>
    ''' creator, memo and photo1 to photo3 are the public IDriverRoadTransCard members and hide any
    ''' inherited members of those names. IDriverVehicleLicense's creator, memo and photo1 to photo3
    ''' are private properties with their own fields.
    ''' </summary>
    Public Shadows Property creator() As String Implements IDriverRoadTransCard.creator
        Get
            Return Me.creatorValue
        End Get
        Set(ByVal  value As String)
            Me.creatorValue = value
        End Set
    End Property

    Private IDriverRoadTransCard_createDateValue As DateTime = Now()
    ''' <summary>
    ''' Reachable only as IDriverRoadTransCard.createDate. It has its own construction-time default,
    ''' separate from the public createDate.
    ''' </summary>
    Private Property IDriverRoadTransCard_createDate() As DateTime Implements IDriverRoadTransCard.createDate
        Get
            Return IDriverRoadTransCard_createDateValue
        End Get
        Set(value As DateTime)
            IDriverRoadTransCard_createDateValue = value
        End Set
    End Property

    Private memoValue As String = ""
    Public Shadows Property memo() As String Implements IDriverRoadTransCard.memo
        Get
            Return Me.memoValue
        End Get
        Set(ByVal  value As String)
            Me.memoValue = value
        End Set
    End Property

    Private photo1Value As String = ""
    Public Shadows Property photo1() As String Implements IDriverRoadTransCard.photo1
        Get
            Return Me.photo1Value
        End Get
        Set(ByVal  value As String)
            Me.photo1Value = value
        End Set
    End Property

    Private photo2Value As String = ""
    Public Shadows Property photo2() As String Implements IDriverRoadTransCard.photo2
        Get
            Return Me.photo2Value
        End Get
        Set(ByVal  value As String)
            Me.photo2Value = value
        End Set
    End Property

    Private photo3Value As String = ""
    Public Shadows Property photo3() As String Implements IDriverRoadTransCard.photo3
        Get
            Return Me.photo3Value
        End Get
        Set(ByVal  value As String)
            Me.photo3Value = value
        End Set
    End Property

    Private IDriverVehicleLicense_vehiclesnValue As Int32 = -1
    ''' <summary>
    ''' IDriverVehicleLicense.vehiclesn is private and starts at -1, like the IDriverRoadTransCard
    ''' one, but is stored in a separate field.
    ''' </summary>
    Private Property IDriverVehicleLicense_vehiclesn() As Int32 Implements IDriverVehicleLicense.vehiclesn
        Get
            Return IDriverVehicleLicense_vehiclesnValue
        End Get
        Set(value As Int32)
            IDriverVehicleLicense_vehiclesnValue = value
        End Set
    End Property

    Private lastCheckDateValue As DateTime = Now()
    Public Property lastCheckDate() As DateTime Implements IDriverVehicleLicense.lastCheckDate
        Get
            Return Me.lastCheckDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.lastCheckDateValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_valideDateValue As DateTime = Now()
    ''' <summary>
    ''' Read only through an IDriverVehicleLicense reference. The public valideDate never reflects
    ''' it.
    ''' </summary>
    Private Property IDriverVehicleLicense_valideDate() As DateTime Implements IDriverVehicleLicense.valideDate
        Get
            Return IDriverVehicleLicense_valideDateValue
        End Get
        Set(value As DateTime)
            IDriverVehicleLicense_valideDateValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_snValue As Int32
    ''' <summary>
    ''' IDriverVehicleLicense.sn has its own field, so a value set through this interface is
    ''' invisible to the public sn and to IDriverRoadTransCard.sn.
    ''' </summary>
    Private Property IDriverVehicleLicense_sn() As Int32 Implements IDriverVehicleLicense.sn
        Get
            Return IDriverVehicleLicense_snValue
        End Get
        Set(value As Int32)
            IDriverVehicleLicense_snValue = value
        End Set
    End Property

    ''' <summary>
    ''' plateNo is kept apart from vehicleNo, and nothing keeps the two in sync.
    ''' </summary>
    Private plateNoValue As String = ""
    Public Property plateNo() As String Implements IDriverVehicleLicense.plateNo
        Get
            Return Me.plateNoValue
        End Get
        Set(ByVal  value As String)
            Me.plateNoValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_vehicleTypeValue As String = ""
    Private Property IDriverVehicleLicense_vehicleType() As String Implements IDriverVehicleLicense.vehicleType
        Get
            Return IDriverVehicleLicense_vehicleTypeValue
        End Get
        Set(value As String)
            IDriverVehicleLicense_vehicleTypeValue = value
        End Set
    End Property


    Private IDriverVehicleLicense_ownerValue As String = ""
    ''' <summary>
    ''' owner is public and is the only member backed by this field, despite the interface prefix in
    ''' the field's name.
    ''' </summary>
    Public Property owner() As String Implements IDriverVehicleLicense.owner
        Get
            Return Me.IDriverVehicleLicense_ownerValue
        End Get
        Set(ByVal  value As String)
            Me.IDriverVehicleLicense_ownerValue = value
        End Set
    End Property

    Private addressValue As String = ""
    Public Property address() As String Implements IDriverVehicleLicense.address
        Get
            Return Me.addressValue
        End Get
        Set(ByVal  value As String)
            Me.addressValue = value
        End Set
    End Property

    Private useCharacterValue As String = ""
    Public Property useCharacter() As String Implements IDriverVehicleLicense.useCharacter
        Get
            Return Me.useCharacterValue
        End Get
        Set(ByVal  value As String)
            Me.useCharacterValue = value
        End Set
    End Property

    Private modelValue As String = ""
    Public Property model() As String Implements IDriverVehicleLicense.model
        Get
            Return Me.modelValue
        End Get
        Set(ByVal  value As String)
            Me.modelValue = value
        End Set
    End Property

    Private vinValue As String = ""
    Public Property vin() As String Implements IDriverVehicleLicense.vin
        Get
            Return Me.vinValue
        End Get
        Set(ByVal  value As String)
            Me.vinValue = value
        End Set
    End Property

    Private engineNoValue As String = ""
    Public Property engineNo() As String Implements IDriverVehicleLicense.engineNo
        Get
            Return Me.engineNoValue
        End Get
        Set(ByVal  value As String)
            Me.engineNoValue = value
        End Set
    End Property

    Private registerDateValue As DateTime = Now()
    ''' <summary>
    ''' registerDate and issueDate default to construction time like the other dates, so an object
    ''' where they were never set reports both as its creation moment.
    ''' </summary>
    Public Property registerDate() As DateTime Implements IDriverVehicleLicense.registerDate
        Get
            Return Me.registerDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.registerDateValue = value
        End Set
    End Property

    Private issueDateValue As DateTime = Now()
    Public Property issueDate() As DateTime Implements IDriverVehicleLicense.issueDate
        Get
            Return Me.issueDateValue
        End Get
        Set(ByVal  value As DateTime)
            Me.issueDateValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_creatorValue As String = ""
    ''' <summary>
    ''' Private IDriverVehicleLicense.creator. The public creator belongs to IDriverRoadTransCard,
    ''' so the two can hold different values.
    ''' </summary>
    Private Property IDriverVehicleLicense_creator() As String Implements IDriverVehicleLicense.creator
        Get
            Return IDriverVehicleLicense_creatorValue
        End Get
        Set(value As String)
            IDriverVehicleLicense_creatorValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_createDateValue As DateTime = Now()
    Private Property IDriverVehicleLicense_createDate() As DateTime Implements IDriverVehicleLicense.createDate
        Get
            Return IDriverVehicleLicense_createDateValue
        End Get
        Set(value As DateTime)
            IDriverVehicleLicense_createDateValue = value
        End Set
    End Property

    Private IDriverVehicleLicense_photo1Value As String = ""
    Private Property IDriverVehicleLicense_photo1() As String Implements IDriverVehicleLicense.photo1
        Get
            Return IDriverVehicleLicense_photo1Value
        End Get
        Set(value As String)
            IDriverVehicleLicense_photo1Value = value
        End Set
    End Property

    Private IDriverVehicleLicense_photo2Value As String = ""
    Private Property IDriverVehicleLicense_photo2() As String Implements IDriverVehicleLicense.photo2
        Get
            Return IDriverVehicleLicense_photo2Value
        End Get
        Set(value As String)
            IDriverVehicleLicense_photo2Value = value
        End Set
    End Property

    Private IDriverVehicleLicense_photo3Value As String = ""
    Private Property IDriverVehicleLicense_photo3() As String Implements IDriverVehicleLicense.photo3
        Get
            Return IDriverVehicleLicense_photo3Value
        End Get
        Set(value As String)
            IDriverVehicleLicense_photo3Value = value
        End Set
    End Property

    Private photo4Value As String = ""
    ''' <summary>
    ''' photo4 is declared only by IDriverVehicleLicense, so unlike photo1 to photo3 it is public
    ''' and has no same-named counterpart.
    ''' </summary>
    Public Property photo4() As String Implements IDriverVehicleLicense.photo4
        Get
            Return Me.photo4Value
        End Get
        Set(ByVal  value As String)
            Me.photo4Value = value
        End Set
    End Property

    Private IDriverVehicleLicense_memoValue As String = ""
    ''' <summary>
    ''' IDriverVehicleLicense.memo is private with its own field. The public memo, and any inherited
    ''' memo it hides, are separate values.
    ''' </summary>
    Private Property IDriverVehicleLicense_memo() As String Implements IDriverVehicleLicense.memo
        Get
            Return IDriverVehicleLicense_memoValue
        End Get
        Set(value As String)
            IDriverVehicleLicense_memoValue = value
        End Set
    End Property

End Class
