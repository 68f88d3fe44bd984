''' <summary>
''' Extends BasicAlert with zone state: flags for entering, leaving and timing out, plus an integer
''' stay time. The three flags are independent booleans, so nothing here stops ZoneIn and ZoneOut
''' both being True. All flags start False and ZoneStayTime starts at 0.
''' </summary>
Public Class ZoneAlert
    Inherits BasicAlert

    Private zoneInValue As Boolean

    Public Property ZoneIn() As Boolean
        Get
            Return Me.zoneInValue
        End Get
        Set(ByVal value As Boolean)
            Me.zoneInValue = value
        End Set
    End Property
    Private zoneOutValue As Boolean
    Public Property ZoneOut() As Boolean
        Get
            Return Me.zoneOutValue
        End Get
        Set(ByVal value As Boolean)
            Me.zoneOutValue = value
        End Set
    End Property
    Private zoneTimeOutValue As Boolean
    Public Property ZoneTimeOut() As Boolean
        Get
            Return Me.zoneTimeOutValue
        End Get
        Set(ByVal value As Boolean)
            Me.zoneTimeOutValue = value
        End Set
    End Property
    Private zoneStayTimeValue As Integer
    Public Property ZoneStayTime() As Integer
        Get
            Return Me.zoneStayTimeValue
        End Get
        Set(ByVal value As Integer)
            Me.zoneStayTimeValue = value
        End Set
    End Property
End Class
