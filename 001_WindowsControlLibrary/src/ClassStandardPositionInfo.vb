Imports CommonDll.ClassMyLog
''' <summary>
''' Holds one vehicle position report (coordinates, speed, heading, altitude, load, power, fuel,
''' voltage and weight readings), either left at its defaults or filled in a single call from a
''' device send message.
''' </summary>
Public Class ClassStandardPositionInfo

    ''' <summary>
    ''' Copies each field from the device message, overwriting all defaults including protocol and
    ''' recDate.
    ''' </summary>
    Sub FromSendMsg(sm As ClassSendMsg)
        altitude = sm.altitude
        direction = sm.MyRecAngel
        isLoadOn = sm.IsLoadOn
        isPowerOn = sm.IsPowerOn
        isValide = sm.IsValideGpsInfo
        lat = sm.MyRecLatitude
        lng = sm.MyRecLongtitude
        oil = sm.Oil
        protocol = sm.MyProtocolNo
        recDate = sm.MyRecDate
        speed = sm.MyRecSpeed
        terminalId = sm.MyTerminalID
        vehicleNo = sm.Vno
        voltage = sm.voltage
        weight = sm.weight
    End Sub

    Public Property weight As Decimal
    Public Property oil As Decimal
    Public Property isLoadOn As Integer
    Public Property isPowerOn As Integer
    ''' <summary>
    ''' The empty-string defaults keep vehicleNo and terminalId non-null on a new instance, but
    ''' after FromSendMsg they hold whatever the message supplies.
    ''' </summary>
    Public Property vehicleNo As String = ""
    Public Property altitude As Integer
    Public Property isValide As Integer
    Public Property voltage As Decimal
    Public Property terminalId As String = ""
    ''' <summary>
    ''' Kept only when FromSendMsg is not called.
    ''' </summary>
    Public Property protocol As Integer = 17
    Public Property direction As Int16
    Public Property speed As Double
    Public Property lat As Double
    Public Property lng As Double
    ''' <summary>
    ''' Now is evaluated once when each instance is created, so an unfilled record carries its
    ''' construction time, not the time it is read.
    ''' </summary>
    Public Property recDate As Date = Now
End Class
