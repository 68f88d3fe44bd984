''' <summary>
''' Holds one program-to-vehicle link: vehicle, program and terminal keys, row number, and a pending
''' operation state.
''' </summary>
Public Class ClassProgramVehicle
    Public Property oprState As EnumDatabaseOprState

    Public Property terminalID As String = ""

    Public Property programID As Integer = -1
    Public Property vehicleSn As Integer = 1

    Public Property sn As Integer
End Class
