' Two counts carried in the data part of a report reply.
Namespace Toilet
    Public Class ClassToiletResultData
        Public Property num As Integer
        Public Property total As Integer
    End Class
End Namespace
