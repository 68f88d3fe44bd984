' Plain record of one sensor's settings; createDate takes the local time when each instance is
' made, and sensorID starts at 0.
Namespace Toilet
    Public Class ClassOCSensorConfig

        Public Property createDate As Date = Now
        Public Property sn As Integer
        Public Property tag As String = ""
        Public Property installPos As String = ""
        Public Property displayName As String = ""
        Public Property sensorID As Integer = 0
        Public Property terminalid As String = ""


        Public Property sensorType As EnumExternalDeviceIDF3
        Public Property oprState As EnumDatabaseOprState

    End Class
End Namespace
