''' <summary>
''' Serializable address record holding the address text, a time, and its X longitude and Y
''' latitude, also exposed together as one XY pair.
''' </summary>
<Serializable()>
Public Class ClassAddr
    Public Property Addr As String
    Public Property STime As Date = Nothing

    Public ReadOnly Property XY As KeyValuePair(Of Decimal, Decimal)
        Get
            Return New KeyValuePair(Of Decimal, Decimal)(X, Y)
        End Get
    End Property
    Public Property Y As Decimal
    Public Property X As Decimal
End Class
