''' <summary>
''' Holds one zone alert record for a vehicle: its position, speed, sensor readings, zone identity,
''' zone state and alert message. ClassZoneAlertLogManager fills these objects from zoneAlertLog
''' rows, writes them back as rows, and keeps the latest one for each terminalid and ZoneSN pair.
''' ToSendMsg copies a subset of the fields into a ClassSendMsg. The class is marked Serializable so
''' its instances can be serialized, for example inside the manager's table of latest entries when
''' it is saved to and read back from a memory file.
''' </summary>
<Serializable()> _
Public Class ClassZoneAlertLog

    ''' <summary>
    ''' Sets gpsDate to the current local time, so a record built without a GPS fix still has a real
    ''' date. SystemTime is not set here and keeps the Date default until a caller assigns it.
    ''' </summary>
    Public Sub New()
        gpsDateValue = Now
    End Sub

    ''' <summary>
    ''' Carries only vehicle number, VSN, speed, position, gpsDate, AlertMsg and terminalid into the
    ''' message; direction, sensor and zone fields are dropped. The alert text travels in the
    ''' MyRemoteHostIP member of ClassSendMsg.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Return New ClassSendMsg With {.Vno = vehicleNo, .vehicleSn = VSN, .MyRecSpeed = Speed, .MyRecLongtitude = lng, .MyRecLatitude = lat,
            .MyRecDate = gpsDate, .MyRemoteHostIP = AlertMsg, .MyTerminalID = terminalid}
    End Function

    Private vsnValue As Integer

    Public Property VSN() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Private speedValue As Integer


    Public Property Speed() As Integer
        Get
            Return speedValue
        End Get
        Set(ByVal value As Integer)
            speedValue = value
        End Set
    End Property

    Private directionValue As Integer


    Public Property Direction() As Integer
        Get
            Return directionValue
        End Get
        Set(ByVal value As Integer)
            directionValue = value
        End Set
    End Property

    Private loadOnValue As Boolean

    Public Property LoadOn() As Boolean
        Get
            Return loadOnValue
        End Get
        Set(ByVal value As Boolean)
            loadOnValue = value
        End Set
    End Property

    Private powerONValue As Boolean


    Public Property PowerON() As Boolean
        Get
            Return powerONValue
        End Get
        Set(ByVal value As Boolean)
            powerONValue = value
        End Set
    End Property

    Private systemTimeValue As Date


    Public Property SystemTime() As Date
        Get
            Return systemTimeValue
        End Get
        Set(ByVal value As Date)
            systemTimeValue = value
        End Set
    End Property

    Private locationValue As String


    Public Property Location() As String
        Get
            Return locationValue
        End Get
        Set(ByVal value As String)
            locationValue = value
        End Set
    End Property


    ''' <summary>
    ''' Stored as a number in the zoneState column. The name-based query in the manager keeps only
    ''' rows whose zoneState is 0 or 1.
    ''' </summary>
    Private zoneStateValue As EnumZoneState

    Public Property ZoneState() As EnumZoneState
        Get
            Return zoneStateValue
        End Get
        Set(ByVal value As EnumZoneState)
            zoneStateValue = value
        End Set
    End Property

    Private zoneTimeOutAlertValue As Boolean

    Public Property ZoneTimeOutAlert() As Boolean
        Get
            Return zoneTimeOutAlertValue
        End Get
        Set(ByVal value As Boolean)
            zoneTimeOutAlertValue = value
        End Set
    End Property

    Private zoneStayTimeValue As Integer

    Public Property ZoneStayTime() As Integer
        Get
            Return zoneStayTimeValue
        End Get
        Set(ByVal value As Integer)
            zoneStayTimeValue = value
        End Set
    End Property

    Private alertMsgValue As String

    Public Property AlertMsg() As String
        Get
            Return alertMsgValue
        End Get
        Set(ByVal value As String)
            alertMsgValue = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only when a record is read back from the LogSn column; WriteZoneAlertLog's INSERT
    ''' does not include it.
    ''' </summary>
    Private logSnValue As Integer

    Public Property LogSn() As Integer
        Get
            Return logSnValue
        End Get
        Set(ByVal value As Integer)
            logSnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Together with terminalid, this forms the key under which ClassZoneAlertLogManager.Add keeps
    ''' the latest record, so two records with the same pair replace each other.
    ''' </summary>
    Private zoneSnValue As Integer

    Public Property ZoneSN() As Integer
        Get
            Return zoneSnValue
        End Get
        Set(ByVal value As Integer)
            zoneSnValue = value
        End Set
    End Property

    Private overSpeedValue As Boolean

    Public Property OverSpeed() As Boolean
        Get
            Return overSpeedValue
        End Get
        Set(ByVal value As Boolean)
            overSpeedValue = value
        End Set
    End Property

    Private ExtendInfoValue As String


    Public Property ExtendInfo() As String
        Get
            Return ExtendInfoValue
        End Get
        Set(ByVal value As String)
            ExtendInfoValue = value
        End Set
    End Property

    Private vehicleNoValue As String


    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Part of the manager's latest-record key, and the only filter column in GetAlertLogList's
    ''' query. When written, any single quotes are doubled.
    ''' </summary>
    Private terminalidValue As String


    Public Property terminalid() As String
        Get
            Return terminalidValue
        End Get
        Set(ByVal value As String)
            terminalidValue = value
        End Set
    End Property

    Private zoneNameValue As String


    Public Property zoneName() As String
        Get
            Return zoneNameValue
        End Get
        Set(ByVal value As String)
            zoneNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Written to the database inside quotes, as text, while the other numeric sensor fields are
    ''' written unquoted.
    ''' </summary>
    Private lockStateValue As Byte

    Public Property lockState() As Byte
        Get
            Return lockStateValue
        End Get
        Set(ByVal value As Byte)
            lockStateValue = value
        End Set
    End Property

    Private weightValue As Double

    Public Property weight() As Double
        Get
            Return weightValue
        End Get
        Set(ByVal value As Double)
            weightValue = value
        End Set
    End Property

    Private voltageValue As Single


    Public Property voltage() As Single
        Get
            Return voltageValue
        End Get
        Set(ByVal value As Single)
            voltageValue = value
        End Set
    End Property

    Private tempValue As Single


    Public Property temp() As Single
        Get
            Return tempValue
        End Get
        Set(ByVal value As Single)
            tempValue = value
        End Set
    End Property

    Private mileValue As Double

    Public Property mile() As Double
        Get
            Return mileValue
        End Get
        Set(ByVal value As Double)
            mileValue = value
        End Set
    End Property

    Private oilValue As Double


    Public Property oil() As Double
        Get
            Return oilValue
        End Get
        Set(ByVal value As Double)
            oilValue = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the creation time set in the constructor; the database value overwrites it when
    ''' the record is loaded from a row.
    ''' </summary>
    Private gpsDateValue As Date

    Public Property gpsDate() As Date
        Get
            Return gpsDateValue
        End Get
        Set(ByVal value As Date)
            gpsDateValue = value
        End Set
    End Property

    Private latValue As Double

    Public Property lat() As Double
        Get
            Return latValue
        End Get
        Set(ByVal value As Double)
            latValue = value
        End Set
    End Property

    Private lngValue As Double

    Public Property lng() As Double
        Get
            Return lngValue
        End Get
        Set(ByVal value As Double)
            lngValue = value
        End Set
    End Property


End Class
