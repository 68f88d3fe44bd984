''' <summary>
''' Carries one position report: ClassPositionBasic holds the location, its validity flag, state
''' flags, motion and readings, and ClassPosition adds a tag, a serial number and more numeric
''' readings, all starting at zero or empty. Latitude and longitude are stored exactly as set, but
''' each read rounds them to seven decimals by scaling by 10^7, rounding with Math.Round's default
''' to-even midpoint rule and scaling back; 30.123456789 becomes 301234567.89, rounds to 301234568
''' and reads as 30.1234568. Both timestamps default to the local time of creation.
''' </summary>
Public Class ClassPosition
    Inherits ClassPositionBasic

    Public Property tag As String = ""
    Public Property pd1 As Double = 0
    Public Property pd0 As Double = 0
    Public Property press As Double = 0
    Public Property humi As Double = 0
    Public Property temp As Double = 0
    Public Property sn As Integer = 0
End Class
Public Class ClassPositionBasic
    Private gpssValue As EnumIsValideGps
    ''' <summary>
    ''' 经纬度是否有效
    ''' </summary>
    Public Property gpss As EnumIsValideGps
        Get
            Return gpssValue
        End Get
        Set(value As EnumIsValideGps)
            gpssValue = value
        End Set
    End Property
    Private latValue As Double
    ''' <summary>
    ''' 纬度
    ''' </summary>
    Public Property lat As Double
        Get
            Return FormatLngLat(latValue)
        End Get
        Set(value As Double)
            latValue = value
        End Set
    End Property
    Private lngValue As Double
    ''' <summary>
    ''' 经度
    ''' </summary>
    Public Property lng As Double
        Get
            Return FormatLngLat(lngValue)
        End Get
        Set(value As Double)
            lngValue = value
        End Set
    End Property

    ''' <summary>
    ''' 点火状态
    ''' </summary>
    Public Property ps As EnumIsPowerOn = EnumIsPowerOn.熄火
    ''' <summary>
    ''' 负载状态
    ''' </summary>
    Public Property ls As EnumLoadOnState = EnumLoadOnState.反转_空载
    ''' <summary>
    ''' 油耗
    ''' </summary>
    Public Property oil As Double = 0
    ''' <summary>
    ''' 油量
    ''' </summary>
    Public Property vol As Double = 0
    ''' <summary>
    ''' 里程(米)
    ''' </summary>
    Public Property dis As Double = 0
    ''' <summary>
    ''' gps来源
    ''' </summary>
    Public Property src As String = ""


#Region "旧车载处理"
    Public Property isAlt As Boolean = False
    ''' <summary>
    ''' East South West North
    ''' </summary>
    Public Property fx As String = ""
    Public Property bdLat As Long
        Get
            Return bdLatValue
        End Get
        Set(value As Long)
            Me.bdLatValue = value
        End Set
    End Property
    Private bdLatValue As Long
    Public Property bdLng As Long
        Get
            Return bdLngValue
        End Get
        Set(value As Long)
            Me.bdLngValue = value
        End Set

    End Property
    Private bdLngValue As Long
    ''' <summary>
    ''' 汉语
    ''' </summary>
    Public Property addr As String = ""
#End Region
    ''' <summary>
    ''' 电压 *10
    ''' </summary>
    Public Property vsn As Integer = 0
    ''' <summary>
    ''' 海拔
    ''' </summary>
    Public Property alt As Integer = 0
    ''' <summary>
    ''' 方向角
    ''' </summary>
    Public Property deg As Short = 0
    ''' <summary>
    ''' 速度
    ''' </summary>
    Public Property spd As Single = 0

    Public Property pTime As DateTime = Now
    Public Property sTime As DateTime = Now

    Public Property tid As String = ""
    Public Property vno As String = ""

    '''<summary>
    '''确定小数点后7位
    '''</summary>
    Private Function FormatLngLat(p As Double) As Double
        Return Math.Round(p * 10000000) / 10000000
    End Function

End Class
