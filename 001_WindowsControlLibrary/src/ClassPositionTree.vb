''' <summary>
''' Plain data record for a tree node. Vsn is numeric, while Vno and Tid are kept as text, with no
''' checks.
''' </summary>
Public Class ClassPositionTree
    Private vsnValue As Integer

    Public Property Vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property
    Private vnoValue As String
    Public Property Vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property
    Private tidValue As String
    Public Property Tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property

End Class
