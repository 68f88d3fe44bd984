''' <summary>
''' Holds two URL strings, each behind a property with a private backing field; both start empty or
''' both come from the two-argument constructor.
''' </summary>
Public Class ClassUrlResult
    Private urlValue As String
    Private url2Value As String

    Public Sub New()
        ' Empty strings rather than Nothing, so a new default instance reads as blank.
        url = ""
        url2 = ""
    End Sub

    Public Sub New(ByVal u1 As String, ByVal u2 As String)
        url = u1
        url2 = u2
    End Sub

    Public Property url As String
        Get
            Return urlValue
        End Get
        Set(value As String)
            urlValue = value
        End Set
    End Property

    Public Property url2 As String
        Get
            Return url2Value
        End Get
        Set(value As String)
            url2Value = value
        End Set
    End Property
End Class
