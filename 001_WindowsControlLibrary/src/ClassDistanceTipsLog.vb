' Holds the per-vehicle distance-tip log record: vehicle, terminal, display text, base distance
' and database operation state.
Imports System.Security.Cryptography
Imports CommonDll.ModulePublic
Imports NetLibrary
Public Class ClassDistanceTipsLog
    Public Property vehicleNo As String
    Public Property terminalID As String
    ''' <summary>
    ''' Defaults to the time the object is created.
    ''' </summary>
    Public Property batchTime As Date = Now
    Public Property displayInfo As String
    Public Property basicDistance As Double
    Public Property oprState As EnumDatabaseOprState

End Class
