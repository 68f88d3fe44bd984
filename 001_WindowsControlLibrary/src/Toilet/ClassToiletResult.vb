' Reply to a status report; success is overwritten after parsing, whatever the reply says.
Namespace Toilet
    Public Class ClassToiletResult
        Public Property success As Boolean
        Public Property code As String
        Public Property msg As String
        Public Property data As ClassToiletResultData = New ClassToiletResultData
    End Class
End Namespace
