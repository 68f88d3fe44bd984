' Holds one taxi-call user record as a plain data object. It carries device information, a company
' link, review fields, several document path strings, and home, company and registration addresses
' with coordinates. The constructor resets almost every property to a fixed default, so a new
' instance has no Nothing strings. All state sits in private backing fields or auto-properties,
' with no logic beyond get and set.
Imports System.Web.Script.Serialization
Imports CommonDll
Imports NetLibrary


Namespace Voice

Public Class ClassTaxiCallUserinfo 
    '收到的设备id
    Public Property deviceId As String = ""
    '手机型号
    Private devinfoValue As String = ""

    ''' <summary>
    ''' This initializer runs before the constructor body, and the constructor then sets tag to
    ''' Nothing, so a new object has no company info until a caller assigns tag.
    ''' </summary>
    Private tagValue As New ClassTaxiCompanyInfo
    Private submitDateValue As DateTime
    Private reviewSuggestionsValue As String
    Private reviewManValue As String
    Private reviewDateValue As DateTime
    ''' <summary>
    ''' The constructor sets these review fields to 未审核, empty text and the construction time.
    ''' Setting one review property does not change the others, so callers must keep status,
    ''' reviewer and date consistent.
    ''' </summary>
    Private reviewStatusValue As EnumReviewStatus

    ''' <summary>
    ''' The constructor sets each of these document strings to "", but the setters accept Nothing,
    ''' so later code can't assume they stay non-null.
    ''' </summary>
    Private yuYueZhengDirValue As String
    Private heYingDirValue As String
    Private xingShiZhengDirValue As String
    Private jiaShiZhengDirValue As String
    Private zhiGeZhengValue As String
    Private cardIdValue As String
    Private companyIDValue As String
    Property devinfo As String
        Get
            Return devinfoValue
        End Get
        Set(ByVal value As String)
            devinfoValue = value
        End Set
    End Property
    Property tag As ClassTaxiCompanyInfo
        Get
            Return tagValue
        End Get
        Set(ByVal value As ClassTaxiCompanyInfo)
            tagValue = value
        End Set
    End Property
    Property submitDate As DateTime
        Get
            Return submitDateValue
        End Get
        Set(ByVal value As DateTime)
            submitDateValue = value
        End Set
    End Property

    Property reviewSuggestions As String
        Get
            Return reviewSuggestionsValue
        End Get
        Set(ByVal value As String)
            reviewSuggestionsValue = value
        End Set
    End Property

    Property reviewMan As String
        Get
            Return reviewManValue
        End Get
        Set(ByVal value As String)
            reviewManValue = value
        End Set
    End Property

    Property reviewDate As DateTime
        Get
            Return reviewDateValue
        End Get
        Set(ByVal value As DateTime)
            reviewDateValue = value
        End Set
    End Property

    Property reviewStatus As EnumReviewStatus
        Get
            Return reviewStatusValue
        End Get
        Set(ByVal value As EnumReviewStatus)
            reviewStatusValue = value
        End Set
    End Property


    Property yuYueZhengDir As String
        Get
            Return yuYueZhengDirValue
        End Get
        Set(ByVal value As String)
            yuYueZhengDirValue = value
        End Set
    End Property

    Property heYingDir As String
        Get
            Return heYingDirValue
        End Get
        Set(ByVal value As String)
            heYingDirValue = value
        End Set
    End Property

    Property xingShiZhengDir As String
        Get
            Return xingShiZhengDirValue
        End Get
        Set(ByVal value As String)
            xingShiZhengDirValue = value
        End Set
    End Property

    Property jiaShiZhengDir As String
        Get
            Return jiaShiZhengDirValue
        End Get
        Set(ByVal value As String)
            jiaShiZhengDirValue = value
        End Set
    End Property

    Property zhiGeZheng As String
        Get
            Return zhiGeZhengValue
        End Get
        Set(ByVal value As String)
            zhiGeZhengValue = value
        End Set
    End Property

    Property cardID As String
        Get
            Return cardIdValue
        End Get
        Set(ByVal value As String)
            cardIdValue = value
        End Set
    End Property

    Property companyID As String
        Get
            Return companyIDValue
        End Get
        Set(ByVal value As String)
            companyIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' isEnable and userID are not assigned here, so they keep their type defaults of False and 0.
    ''' deviceId and devinfo get "" from their field initializers instead.
    ''' </summary>
    Public Sub New()
        compAddr = ""
        compLat = 0
        compLng = 0
        compLng = 0
        createDate = CDate(Now())
        famiAddr = ""
        famiLat = 0
        famiLng = 0
        memo = ""
        openID = ""
        phone = ""
        regAddr = ""
        regLat = 0
        regLng = 0
        ' These enum defaults are set on purpose rather than left to whatever member the enum's
        ' zero value happens to be.
        regSrc = EnumAccessDeviceType.未知
        sex = EnumSex.男
        userName = ""
        vno = ""
        userType = EnumTaxiUserType.普通用户
        companyID = ""
        cardID = ""
        heYingDir = ""
        jiaShiZhengDir = ""
        xingShiZhengDir = ""
        yuYueZhengDir = ""
        zhiGeZheng = ""
        ' createDate, reviewDate and submitDate each read Now separately, so they can differ by a
        ' few ticks. Compare them with a tolerance, not equality.
        reviewDate = CDate(Now())
        reviewMan = ""
        reviewStatus = EnumReviewStatus.未审核
        reviewSuggestions = ""
        submitDate = CDate(Now())
        tag = Nothing
    End Sub

    Public Property isEnable As Boolean
    Public Property vno As String
    Public Property userType As EnumTaxiUserType
    ''' <summary>
    ''' The constructor reassigns createDate, so this initializer's value is always overwritten.
    ''' </summary>
    Public Property createDate As Date = CDate(Now())
    Public Property phone As String

    Public Property openID As String
    Public Property userName As String
    Public Property sex As EnumSex
    Public Property famiAddr As String

    Public Property compAddr As String
    ''' <summary>
    ''' The constructor leaves each longitude and latitude at 0, so a reader cannot tell an unset
    ''' location from a real point at 0,0.
    ''' </summary>
    Public Property famiLng As Double
    Public Property famiLat As Double
    Public Property compLng As Double

    Public Property compLat As Double
    Public Property memo As String
    Public Property userID As Integer
    Public Property regLng As Double

    Public Property regLat As Double
    Public Property regAddr As String
    ''' <summary>
    ''' regSrc starts as 未知 from the constructor and is only changed by callers.
    ''' </summary>
    Public Property regSrc As EnumAccessDeviceType

End Class

End Namespace
