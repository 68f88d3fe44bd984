' Request body for GetAccessToken, adding an id, a name and decimal sensor readings to
' ClassToilet, serialized to JSON.
Namespace Toilet
    Public Class ClassToiletVELVAVIK
        Inherits ClassToilet

        Public Sub New()
            id = ""
            name = ""
        End Sub

        ''' <summary>
        ''' Copies the counts and time not declared here, plus id and name. The decimal readings
        ''' declared below stay at zero in the copy.
        ''' </summary>
        Public Function Clone() As ClassToiletVELVAVIK
            Dim toilet As New ClassToiletVELVAVIK
            toilet.female = female
            toilet.male = male
            toilet.third = third
            toilet.time = time
            toilet.unisex = unisex
            toilet.id = id
            toilet.name = name

            Return toilet
        End Function

        Public Property id As String
        Public Property name As String

        Public Property hs2 As Decimal

        Public Property hs1 As Decimal

        Public Property voc1 As Decimal

        Public Property humidity As Decimal

        Public Property temperature As Decimal

        Public Property voc2 As Decimal
    End Class
End Namespace
