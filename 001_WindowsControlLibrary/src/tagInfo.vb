' Holds plain data records for taxi operations: a per-order record whose constructor fills every
' property with a neutral value, a report that groups such records with totals, a serializable
' pair of a user ID string and a UShort call ID, and a voice-call message record. The types
' contain no business logic; callers assign properties directly and read them back, and the only
' behavior is constructor defaults, field initializers and two ToString overrides that build
' comma-separated name:value text. The report links to the order record only through its list, and
' nothing here computes its totals from that list.
Imports System
Imports System.Collections.Generic

Imports System.Windows.Forms
Imports System.Web

Imports ClassLibraryGB
Imports ClassLibraryGB.tagInfoGB
Imports ClassLibraryGB.ClassVehicleInfoGB
Imports ClassLibraryGB.ClassConvertGB
Imports ClassLibraryGB.tagDBInfo
Imports ClassLibraryGB.ClassDataConvert
Imports ClassLibraryGB.tagWebInfo
Imports ClassLibraryGB.ClassWebInterface
Imports ClassLibraryGB.tagFunctionConfig
Imports ClassLibraryGB.ClassFloat
Imports ClassLibraryGB.tagAlarmInfo
Imports ClassLibraryGB.tagTechQuery
Imports ClassLibraryGB.tagCmdInfo
Imports ClassLibraryGB.tagUserLogin
Imports ClassLibraryGB.ClassAddInConfigGB

Imports NetLibrary
Imports NetLibrary.ModuleEnum

Imports CommonDll.tagUserRight


Imports System.Web.Caching
Imports System.Xml.Serialization
Imports System.Security.Cryptography

'出租车营运中的一个运行订单的信息集合
Public Class ClassTaxiRunningInfo

    Private payFeeValue As Decimal
    Private passengerPhoneValue, passengerNameValue, driverNameValue As String
    Private snValue As Integer
    Private terminalIDValue As String
    ''' <summary>
    ''' Coordinates, like the fees and distances, are Decimal rather than Double, so values stored
    ''' here keep their exact decimal digits instead of binary floating-point approximations.
    ''' </summary>
    Private startLngValue, startLatValue As Decimal
    Private endLngValue, endLatValue As Decimal
    Private yingYunIDValue, pingJiaIDValue As UInteger
    Private pingJiaValue As EnumPingJiaQi
    Private dianZhaoIDValue As UInteger
    Private vehicleNoValue, yingYunZhengValue, zhiGeZhengValue As String
    Private beginDateValue, endDateValue As Date
    Private countDistanceValue, loadOffDistanceValue, extendFeiValue As Decimal
    Private weiTimeSecondValue As Integer
    Private tradeFeiValue, currentCarNumberValue As Decimal
    ''' <summary>
    ''' The initializer runs before the constructor body, which assigns payDate = Now again, so the
    ''' stored value is the constructor's later reading of the clock.
    ''' </summary>
    Private payDateValue As Date = Now
    Private tradeTypeValue As EnumTaxiPayMode
    Private createDateValue As Date
    Private startAddrValue, endAddrValue As String
    Private payResultValue As EnumTaxiPayResult

    ''' <summary>
    ''' Gives every property a defined starting value so a freshly built record has no Nothing
    ''' strings and no zero dates. Each Now is read separately, so beginDate, createDate, endDate
    ''' and payDate can differ by a few ticks.
    ''' </summary>
    Sub New()
        payFee = 0D
        beginDate = Now
        createDate = Now
        countDistance = 0D
        currentCarNumber = 0D
        dianZhaoID = 0UI
        driverName = ""
        endLat = 0D
        endLng = 0D
        extendFei = 0D
        endAddr = ""
        endDate = Now
        loadOffDistance = 0D
        ' payResult and tradeType are set to named enum members instead of being left at the
        ' enum's zero value.
        payResult = EnumTaxiPayResult.未知
        ' Assigning Nothing to an enum property stores the enum's default value 0, not a null
        ' reference, so pingJia holds whatever EnumPingJiaQi member has the value 0.
        pingJia = Nothing
        pingJiaID = 0UI
        passengerName = ""
        passengerPhone = ""
        ' sn is the only numeric property that starts at a negative value, -1. A record printed
        ' before sn is assigned shows sn:-1.
        sn = -1
        startLat = 0D
        startLng = 0D
        startAddr = ""
        terminalID = ""
        tradeFei = 0D
        tradeType = EnumTaxiPayMode.其它
        vehicleNo = ""
        weiTimeSecond = 0
        yingYunID = 0UI
        yingYunZheng = ""
        zhiGeZheng = ""
        payDate = Now
    End Sub

    Property payFee() As Decimal
        Get
            Return payFeeValue
        End Get
        Set(ByVal value As Decimal)
            payFeeValue = value
        End Set
    End Property

    Property passengerPhone() As String
        Get
            Return passengerPhoneValue
        End Get
        Set(ByVal value As String)
            passengerPhoneValue = value
        End Set
    End Property

    Property passengerName() As String
        Get
            Return passengerNameValue
        End Get
        Set(ByVal value As String)
            passengerNameValue = value
        End Set
    End Property

    Property driverName() As String
        Get
            Return driverNameValue
        End Get
        Set(ByVal value As String)
            driverNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' A plain get/set pair with no range check, so any Integer, including the -1 set by the
    ''' constructor, is accepted.
    ''' </summary>
    Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

    Property terminalID() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property

    Property startLng() As Decimal
        Get
            Return startLngValue
        End Get
        Set(ByVal value As Decimal)
            startLngValue = value
        End Set
    End Property

    Property startLat() As Decimal
        Get
            Return startLatValue
        End Get
        Set(ByVal value As Decimal)
            startLatValue = value
        End Set
    End Property

    Property endLng() As Decimal
        Get
            Return endLngValue
        End Get
        Set(ByVal value As Decimal)
            endLngValue = value
        End Set
    End Property

    Property endLat() As Decimal
        Get
            Return endLatValue
        End Get
        Set(ByVal value As Decimal)
            endLatValue = value
        End Set
    End Property

    Property yingYunID() As UInteger
        Get
            Return yingYunIDValue
        End Get
        Set(ByVal value As UInteger)
            yingYunIDValue = value
        End Set
    End Property

    Property pingJiaID() As UInteger
        Get
            Return pingJiaIDValue
        End Get
        Set(ByVal value As UInteger)
            pingJiaIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any EnumPingJiaQi value, including integers that match no declared member, because
    ''' Visual Basic enums are not range-checked on assignment.
    ''' </summary>
    Property pingJia() As EnumPingJiaQi
        Get
            Return pingJiaValue
        End Get
        Set(ByVal value As EnumPingJiaQi)
            pingJiaValue = value
        End Set
    End Property

    Property dianZhaoID() As UInteger
        Get
            Return dianZhaoIDValue
        End Get
        Set(ByVal value As UInteger)
            dianZhaoIDValue = value
        End Set
    End Property

    Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    Property yingYunZheng() As String
        Get
            Return yingYunZhengValue
        End Get
        Set(ByVal value As String)
            yingYunZhengValue = value
        End Set
    End Property

    Property zhiGeZheng() As String
        Get
            Return zhiGeZhengValue
        End Get
        Set(ByVal value As String)
            zhiGeZhengValue = value
        End Set
    End Property

    Property beginDate() As Date
        Get
            Return beginDateValue
        End Get
        Set(ByVal value As Date)
            beginDateValue = value
        End Set
    End Property

    Property endDate() As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property

    Property countDistance() As Decimal
        Get
            Return countDistanceValue
        End Get
        Set(ByVal value As Decimal)
            countDistanceValue = value
        End Set
    End Property

    Property loadOffDistance() As Decimal
        Get
            Return loadOffDistanceValue
        End Get
        Set(ByVal value As Decimal)
            loadOffDistanceValue = value
        End Set
    End Property

    Property extendFei() As Decimal
        Get
            Return extendFeiValue
        End Get
        Set(ByVal value As Decimal)
            extendFeiValue = value
        End Set
    End Property

    Property weiTimeSecond() As Integer
        Get
            Return weiTimeSecondValue
        End Get
        Set(ByVal value As Integer)
            weiTimeSecondValue = value
        End Set
    End Property

    Property tradeFei() As Decimal
        Get
            Return tradeFeiValue
        End Get
        Set(ByVal value As Decimal)
            tradeFeiValue = value
        End Set
    End Property

    Property currentCarNumber() As Decimal
        Get
            Return currentCarNumberValue
        End Get
        Set(ByVal value As Decimal)
            currentCarNumberValue = value
        End Set
    End Property

    Property payDate() As Date
        Get
            Return payDateValue
        End Get
        Set(ByVal value As Date)
            payDateValue = value
        End Set
    End Property

    Property tradeType() As EnumTaxiPayMode
        Get
            Return tradeTypeValue
        End Get
        Set(ByVal value As EnumTaxiPayMode)
            tradeTypeValue = value
        End Set
    End Property

    Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property


    Property startAddr() As String
        Get
            Return startAddrValue
        End Get
        Set(ByVal value As String)
            startAddrValue = value
        End Set
    End Property

    Property endAddr() As String
        Get
            Return endAddrValue
        End Get
        Set(ByVal value As String)
            endAddrValue = value
        End Set
    End Property

    Property payResult() As EnumTaxiPayResult
        Get
            Return payResultValue
        End Get
        Set(ByVal value As EnumTaxiPayResult)
            payResultValue = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one line from 25 of the 31 properties. payFee, passengerPhone, passengerName,
    ''' driverName, payDate and payResult are not passed, so they never appear in this text.
    ''' Placeholder numbers must stay in step with the argument order: adding a field means
    ''' appending {25} and a 26th argument. Dates and Decimals are formatted with the current
    ''' culture, so the text varies between machines. A fresh instance prints, for example, sn:-1
    ''' and an empty value after endAddr:.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("beginDate:{0},countDistance:{1},createDate:{2},currentCarNumber:{3},dianZhaoID:{4}," _
            & "endAddr:{5},endDate:{6},endLat:{7},endLng:{8},extendFei:{9},loadOffDistance:{10},startLat:{11}," _
            & "startLng:{12},pingJia:{13},pingJiaID:{14},sn:{15},startAddr:{16},terminalID:{17},tradeFei:{18}," _
            & "tradeType:{19},vehicleNo:{20},weiTimeSecond:{21},yingYunID:{22},yingYunZheng:{23},zhiGeZheng:{24}", _
            beginDate, countDistance, createDate, currentCarNumber, dianZhaoID, endAddr, endDate, endLat, endLng, _
            extendFei, loadOffDistance, startLat, startLng, pingJia, pingJiaID, sn, startAddr, terminalID, tradeFei, _
            tradeType, vehicleNo, weiTimeSecond, yingYunID, yingYunZheng, zhiGeZheng)
    End Function

End Class

''' <summary>
''' The auto-property initializers run at construction, so triList starts as an empty list that
''' callers can Add to without creating it first. totalFei, totalDistance, totalAckOrderCount and
''' pingJiaRate are plain stored values that are not recalculated when triList changes, so whoever
''' fills the list must set them to match. ackDate is a String here, unlike the Date fields of the
''' order record.
''' </summary>
Public Class ClassTaxiRunningInfoReport
    Property triList As New List(Of ClassTaxiRunningInfo)
    Property ackDate As String = ""
    Property pingJiaRate As Decimal = 0D
    Property totalFei As Decimal = 0D
    Property totalDistance As Decimal = 0D
    Property totalAckOrderCount As Integer = 0
    Property vehicleNo As String = ""
End Class


''' <summary>
''' The Serializable attribute lets the runtime formatters copy the private fields callIDValue and
''' userIDValue. The class declares no parameterless constructor, so code can create it only through
''' New(uid, cID).
''' </summary>
<Serializable()> _
Public Class ClassTaxiUserIDCallID

    Private callIDValue As UShort
    Private userIDValue As String

    ''' <summary>
    ''' Assigns both values through the properties without checking them, so uid may be Nothing or
    ''' empty. cID is limited by its UShort type to the range 0 to 65535.
    ''' </summary>
    Sub New(uid As String, cID As UShort)
        UserID = uid
        CallID = cID
    End Sub

    Property CallID As UShort
        Get
            Return callIDValue
        End Get
        Set(value As UShort)
            callIDValue = value
        End Set
    End Property

    Property UserID As String
        Get
            Return userIDValue
        End Get
        Set(value As String)
            userIDValue = value
        End Set
    End Property
End Class

''' <summary>
''' Only ackDate, callDate and createDate have initializers; each reads Now when the object is
''' built. The other properties keep their type defaults: Nothing for the strings and for callData,
''' 0 for sn, callID and callChannel, and False for callResult.
''' </summary>
Public Class ClassTaxiVoiceCallMsg
    Property ackDate As Date = Now
    ''' <summary>
    ''' isAcked holds an EnumTaxiCallAckResult value, not a Boolean, so checks against it must
    ''' compare enum members rather than True or False.
    ''' </summary>
    Property isAcked As Voice.EnumTaxiCallAckResult
    Property oprState As EnumDatabaseOprState
    Property companyID As String
    Property sn As Integer
    Property callPhone As String
    Property callSrc As EnumTaxiCallType
    Property callID As UShort
    Property callDate As Date = Now
    Property callResult As Boolean
    Property callChannel As Byte
    Property createDate As Date = Now
    Property callData As Byte()

    ''' <summary>
    ''' Prints only the length of callData instead of its bytes, and prints 0 when callData is
    ''' Nothing. For example, a 12-byte array gives callDataLen:12, and an empty array also gives 0.
    ''' ackDate and isAcked are not included in the output.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("callChannel:{0},callDate:{1},callID:{2},callPhone:{3},callResult:{4}," _
                             & "callSrc:{5},companyID:{6},createDate:{7},oprState:{8},sn:{9},callDataLen:{10}", _
                             callChannel, callDate, callID, callPhone, callResult, callSrc, companyID, _
                             createDate, oprState, sn, If(callData Is Nothing, 0, callData.Length))
    End Function
End Class
