' Describes driver and vehicle records grouped by organisation, and builds one flat driver report
' from separate documents. ClassDriverReport holds an identity card, a qualification card, a
' licence and the driver record. Its driverReportCombine getter copies each of these into one
' ClassDriverReportCombine by matching property names. The combined class implements all three
' card interfaces with single properties, so members the cards share, such as name, addr or
' photo1, end up as one value.
Imports CommonDll
Imports NetLibrary

''' <summary>
''' 驾驶员和行驶证关联类
''' </summary>
Public Class ClassDriverRelateEndService
    ''' <summary>
    ''' 机构名称
    ''' </summary>
    Public Property company As String = ""
    ''' <summary>
    ''' 驾驶员道路运输证列表
    ''' </summary>
    Public Property qcCardList As New List(Of ClassDriverQCCard)
    ''' <summary>
    ''' 驾驶员道路运驾驶员从业资格证列表
    ''' </summary>
    Public Property licenseList As New List(Of ClassDriverLicense)
    ''' <summary>
    ''' 驾驶员身份证列表
    ''' </summary>
    Public Property cardIdList As New List(Of ClassCardId)
End Class


''' <summary>
''' 车辆相关类
''' </summary>
Public Class ClassVehicleRelateEndService
    ''' <summary>
    ''' 机构名称
    ''' </summary>
    Public Property company As String = ""
    ''' <summary>
    ''' 车辆信息列表
    ''' </summary>
    Public Property vehicleList As New List(Of ClassVehicleInfo)
    ''' <summary>
    ''' 道路运输证信息列表
    ''' </summary>
    Public Property roadTransCardList As New List(Of ClassDriverRoadTransCard)
    ''' <summary>
    ''' 行驶证列表
    ''' </summary>
    Public Property vehicleLicenseList As New List(Of ClassDriverVehicleLicense)
    ''' <summary>
    ''' 保险信息列表
    ''' </summary>
    Public Property baoXianList As New List(Of ClassVehicleBaoXian)
End Class

''' <summary>
''' Each part starts as an empty object, so the combined view can be read before any part is set.
''' </summary>
Public Class ClassDriverReport
    Public Property cardId As ClassCardId = New ClassCardId
    Public Property driverQCCard As ClassDriverQCCard = New ClassDriverQCCard
    Public Property driverLicense As ClassDriverLicense = New ClassDriverLicense
    Public Property driver As ClassDriver = New ClassDriver
    ''' <summary>
    ''' Cached combined object; the getter fills this same instance on every read rather than
    ''' building a new one.
    ''' </summary>
    Private driverReportCombineValue As ClassDriverReportCombine = New ClassDriverReportCombine
    ''' <summary>
    ''' The getter copies in a fixed order: identity card, licence, qualification card, then driver.
    ''' A part that is Nothing is first replaced by a new empty object and stored back, so reading
    ''' this property can also change the parts. The setter only swaps the cached instance, and the
    ''' next read copies the four parts into whatever was set.
    ''' </summary>
    Public Property driverReportCombine As ClassDriverReportCombine
        Get
            If cardId Is Nothing Then cardId = New ClassCardId
            ModuleMem.CopyDataByPropertyName(Of ClassDriverReportCombine)(cardId, driverReportCombineValue)
            If driverLicense Is Nothing Then driverLicense = New ClassDriverLicense
            ModuleMem.CopyDataByPropertyName(Of ClassDriverReportCombine)(driverLicense, driverReportCombineValue)
            ' cardNo is taken straight from the licence right after the licence copy; the
            ' qualification card copied next also has a cardNo property.
            If Not driverLicense Is Nothing Then driverReportCombineValue.cardNo = driverLicense.cardNo
            If driverQCCard Is Nothing Then driverQCCard = New ClassDriverQCCard
            ModuleMem.CopyDataByPropertyName(Of ClassDriverReportCombine)(driverQCCard, driverReportCombineValue)

            If driver Is Nothing Then driver = New ClassDriver
            ModuleMem.CopyDataByPropertyName(Of ClassDriverReportCombine)(driver, driverReportCombineValue)
            Return driverReportCombineValue
        End Get
        Set(value As ClassDriverReportCombine)
            driverReportCombineValue = value
        End Set
    End Property
End Class
''' <summary>
''' A flat record that can act as a driver, a qualification card, a licence and an identity card at
''' once. Where several interfaces declare the same member, one property implements all of them, so
''' a write through any interface is seen through the others.
''' </summary>
Public Class ClassDriverReportCombine
    Inherits ClassDriver
    Implements IDriverQCCard
    Implements IDriverLicense
    Implements ICardId
    ''' <summary>
    ''' Starts at -1, unlike ClassDriverQCCard, whose driverId starts at Integer.MinValue.
    ''' </summary>
    Public Property driverId As Integer = -1 Implements IDriverLicense.driverId, IDriverQCCard.driverId, ICardId.driverId
    Public Property memo As String = "" Implements IDriverQCCard.memo, IDriverLicense.memo, ICardId.memo
    Public Property sn As Integer Implements IDriverQCCard.sn, IDriverLicense.sn, ICardId.sn
    Public Property name As String = "" Implements IDriverQCCard.name, IDriverLicense.name, ICardId.name
    Public Property sex As EnumSex Implements ICardId.sex
    Public Property ethnicGroups As String = "" Implements ICardId.ethnicGroups
    ''' <summary>
    ''' Date defaults take the time the object is constructed, not a fixed value.
    ''' </summary>
    Public Property birthday As Date = Now Implements ICardId.birthday
    Public Property addr As String = "" Implements IDriverQCCard.addr, IDriverLicense.addr, ICardId.addr
    Public Property cardId As String = "" Implements ICardId.cardId
    Public Property createDate As Date = Now Implements IDriverQCCard.createDate, IDriverLicense.createDate, ICardId.createDate
    Public Property creator As String = "" Implements IDriverQCCard.creator, IDriverLicense.creator, ICardId.creator
    Public Property valideDate As Date = Now Implements IDriverQCCard.valideDate, IDriverLicense.valideDate, ICardId.valideDate
    Public Property photo1 As String = "" Implements IDriverQCCard.photo1, IDriverLicense.photo1, ICardId.photo1
    Public Property photo2 As String = "" Implements IDriverQCCard.photo2, IDriverLicense.photo2, ICardId.photo2
    Public Property photo3 As String = "" Implements IDriverQCCard.photo3, IDriverLicense.photo3, ICardId.photo3
    Public Property cardNo As String = "" Implements IDriverQCCard.cardNo, IDriverLicense.cardNo
    Public Property docNo As String = "" Implements IDriverLicense.docNo

    ''' <summary>
    ''' photos1 to photos3 belong only to the licence interface and are separate from photo1 to
    ''' photo3.
    ''' </summary>
    Public Property photos1 As String = "" Implements IDriverLicense.photos1
    Public Property photos2 As String = "" Implements IDriverLicense.photos2
    Public Property photos3 As String = "" Implements IDriverLicense.photos3

    Public Property cardType As String = "" Implements IDriverQCCard.cardType
    Public Property cardDepart As String = "" Implements IDriverQCCard.cardDepart
End Class
