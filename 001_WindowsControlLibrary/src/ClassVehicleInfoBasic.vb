''' <summary>
''' Holds a vehicle's number, terminal ID, serial number and last-seen online state.
''' </summary>
Public Class ClassVehicleInfoBasic
    Public Property VehicleNO As String = ""
    Public Property TerminalID As String = ""
    Public Property VehicleSN As Integer

    ''' <summary>
    ''' 是否在线(最后一次)
    ''' </summary>
    Public Property online As Boolean
End Class
