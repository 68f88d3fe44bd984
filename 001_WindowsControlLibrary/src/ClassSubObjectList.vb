''' <summary>
''' Groups user, vehicle and group lists, each starting empty instead of Nothing.
''' </summary>
Public Class ClassSubObjectList
    Public Property UserList As New List(Of ClassUserInfo)
    Public Property VehicleList As New List(Of ClassVehicleInfo)
    Public Property GroupList As New List(Of ClassGroup)
End Class
