''' <summary>
''' Holds one vehicle's entry for a point, with its zone entry time, action and sort position.
''' </summary>
Public Class SortTableInfo

    Public Property Vehiclesn As Integer
    Public Property VehicleNO As String
    Public Property Pointsn As Integer
    Public Property PtName As String
    Public Property InZoneTime As Date
    Public Property VAction As SortTableAction
    Public Property SortIndex As Integer


End Class
