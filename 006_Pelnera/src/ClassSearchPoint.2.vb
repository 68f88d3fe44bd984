''' <summary>
''' Plain holder pairing address text with a single-precision latitude and longitude.
''' </summary>
Public Class ClassSearchPoint
    Public Property Addr As String
    Public Property Lat As Single
    Public Property Lng As Single
End Class
