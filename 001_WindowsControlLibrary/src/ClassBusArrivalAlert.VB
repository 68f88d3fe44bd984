Public Class ClassBusArrivalAlert
    Public Property guid As String = ""
    Public Property stationSn As Integer
    Public Property terminalId As String = ""
End Class
