''' <summary>
''' Plain data holder for one alert record: message text, location text, load and power states,
''' heading, speed, time stamp and Vno. The properties only store and return their backing fields,
''' with no checks, and ZoneAlert builds on this class by inheritance.
''' </summary>
Public Class BasicAlert

    Private alertMsgValue As String
    Private locationValue As String
    Private loadOnValue As CommonDll.EnumLoadOnState
    Private directionValue As Short
    ''' <summary>
    ''' Byte limits Speed to 0 through 255, and Short limits Direction to -32768 through 32767.
    ''' Under VB's default integer checks, converting a larger number into them raises
    ''' OverflowException.
    ''' </summary>
    Private speedValue As Byte
    Private powerOnValue As CommonDll.EnumIsPowerOn
    ''' <summary>
    ''' Stays at DateTime.MinValue until set, and the string fields stay Nothing, so readers should
    ''' not assume they are filled.
    ''' </summary>
    Private systemTimeValue As DateTime
    Private vnoValue As String
    Public Property AlertMsg() As String
        Get
            Return Me.alertMsgValue
        End Get
        Set(ByVal value As String)
            Me.alertMsgValue = value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return Me.locationValue
        End Get
        Set(ByVal value As String)
            Me.locationValue = value
        End Set
    End Property
    Public Property LoadOn() As CommonDll.EnumLoadOnState
        Get
            Return Me.loadOnValue
        End Get
        Set(ByVal value As CommonDll.EnumLoadOnState)
            Me.loadOnValue = value
        End Set
    End Property
    Public Property Direction() As Short
        Get
            Return Me.directionValue
        End Get
        Set(ByVal value As Short)
            Me.directionValue = value
        End Set
    End Property
    Public Property Speed() As Byte
        Get
            Return Me.speedValue
        End Get
        Set(ByVal value As Byte)
            Me.speedValue = value
        End Set
    End Property
    Public Property PowerOn() As CommonDll.EnumIsPowerOn
        Get
            Return Me.powerOnValue
        End Get
        Set(ByVal value As CommonDll.EnumIsPowerOn)
            Me.powerOnValue = value
        End Set
    End Property
    Public Property SystemTime() As DateTime
        Get
            Return Me.systemTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.systemTimeValue = value
        End Set
    End Property
    Public Property Vno() As String
        Get
            Return Me.vnoValue
        End Get
        Set(ByVal value As String)
            Me.vnoValue = value
        End Set
    End Property
End Class
