''' <summary>
''' Holds one search result point: an address string with latitude and longitude and no range
''' checks. Single keeps about seven significant digits, so a longitude like 116.397128 survives
''' only to roughly four decimal places.
''' </summary>
Public Class ClassSearchPoint
    ''' <summary>
    ''' 点的地址
    ''' </summary>
    ''' <remarks></remarks>
    Private addrValue As String
    Public Property Addr() As String
        Get
            Return addrValue
        End Get
        Set(ByVal value As String)
            addrValue = value
        End Set
    End Property
    ''' <summary>
    ''' 纬度
    ''' </summary>
    ''' <remarks></remarks>
    Private latValue As Single
    Public Property Lat() As Single
        Get
            Return latValue
        End Get
        Set(ByVal value As Single)
            latValue = value
        End Set
    End Property
    ''' <summary>
    ''' 经度
    ''' </summary>
    ''' <remarks></remarks>
    Private lngValue As Single
    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal value As Single)
            lngValue = value
        End Set
    End Property
End Class
