' Builds one vehicle log record and turns it into a text line. FromSm copies GPS, mileage, oil,
' temperature and voltage from a ClassSendMsg and adds the caller's zone, order and transport
' context. ToString then writes every property as one comma-separated line, with the date given as
' UTC milliseconds.
Imports CommonDll
Imports NetLibrary.ModuleDate

Public Class ClassTangCiLog
    Public Sub FromSm(sm As ClassSendMsg, vsn As Integer, zoneName As String, zoneSn As Integer, zoneState As EnumZoneState, orderName As String, orderSn As Integer, tcName As String, tcState As EnumTransState)
        ' The timestamp is reset to the time of the call, replacing the value set when the object
        ' was created.
        Me.createDate = Now()
        Me.mile = sm.Distance
        Me.oil = sm.Oil
        Me.temp = sm.temp
        Me.vehiclesn = vsn
        Me.voltage = sm.Voltage
        Me.lng = sm.MyRecLongtitude
        Me.lat = sm.MyRecLatitude
        Me.isValid = sm.IsValideGpsInfo

        Me.zoneName = zoneName
        Me.zoneSn = zoneSn
        Me.zoneState = zoneState
        Me.orderSn = orderSn
        Me.OrderName = orderName
        Me.tcName = tcName
        Me.tcState = tcState
    End Sub

    Public Overrides Function ToString() As String
        ' The enums are written as plain byte numbers; a value outside 0–255 throws an
        ' OverflowException here.
        Dim b1 As Byte = zoneState
        Dim b2 As Byte = isValid
        Dim b3 As Byte = tcState

        ' This gives 23 fields in a fixed order, from logSn to vno, so any reader must parse them
        ' by position.
        Return logSn & "," &
            vehiclesn & "," &
            ConvertDateToUtcMs(createDate) & "," &
            zoneName & "," &
            b1 & "," &
            zoneSn & "," &
            mile & "," &
            oil & "," &
            temp & "," &
            voltage & "," &
            OrderName & "," &
            orderSn & "," &
            tcName & "," &
            lng & "," &
            lat & "," &
            b2 & "," &
            b3 & "," &
            loadStation & "," &
            unloadStation & "," &
            transDetails & "," &
            nextStationDis & "," &
            tag & "," &
            vno
    End Function

    ''' <summary>
    ''' FromSm does not set these fields or logSn, so callers must assign them before calling
    ''' ToString.
    ''' </summary>
    Public Property loadStation As String
    Public Property unloadStation As String
    Public Property transDetails As String
    Public Property nextStationDis As Double
    Public Property tag()

    Public Property vno As String
    Public Property tcState As EnumTransState
    Public Property isValid As EnumIsValideGps

    Public Property lat As Decimal
    Public Property lng As Decimal

    Public Property tcName As String
    Public Property orderSn As Integer
    Public Property OrderName As String
    Public Property voltage As Double
    Public Property temp As Double
    Public Property oil As Double
    Public Property mile As Double
    Public Property zoneSn As Integer

    Public Property zoneState As EnumZoneState

    Public Property zoneName As String
    ''' <summary>
    ''' This default holds only until FromSm overwrites it.
    ''' </summary>
    Public Property createDate As Date = Now()
    Public Property vehiclesn As Integer

    Public Property logSn As Integer
End Class
