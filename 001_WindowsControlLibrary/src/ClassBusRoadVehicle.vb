''' <summary>
''' Holds one stored link between a vehicle serial and a road serial.
''' </summary>
Public Class ClassBusRoadVehicle

    Property sn As Integer

    Property vehicleSn As Integer

    Property roadSn As Integer

    Property createDate As DateTime

End Class
