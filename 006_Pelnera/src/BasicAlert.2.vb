''' <summary>
''' Plain data holders for one alert snapshot: message, location, load and power state, heading,
''' speed, time and vehicle number; ZoneAlert adds zone entry, exit and timeout flags plus a stay
''' time.
''' </summary>
Public Class BasicAlert
    Public Property AlertMsg As String
    Public Property Location As String
    Public Property LoadOn As CommonDll.EnumLoadOnState
    Public Property Direction As Short
    Public Property Speed As Byte
    Public Property PowerOn As CommonDll.EnumIsPowerOn
    Public Property SystemTime As Date
    Public Property Vno As String
End Class

Public Class ZoneAlert
    Inherits BasicAlert
    Public Property ZoneIn As Boolean
    Public Property ZoneOut As Boolean
    Public Property ZoneTimeOut As Boolean
    Public Property ZoneStayTime As Integer
End Class
