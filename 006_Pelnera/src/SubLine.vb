''' <summary>
''' Holds one numbered fragment of a line's text. LnSN gives the fragment its place and identity
''' inside ClassLn, which orders, replaces and gap-checks fragments by that number.
''' </summary>
Public Class SubLine
    Private lnSnValue As Integer
    Private lnStrValue As String
    Public Property LnSN() As Integer
        Get
            Return Me.lnSnValue
        End Get
        Set(ByVal value As Integer)
            Me.lnSnValue = value
        End Set
    End Property
    Public Property LnStr() As String
        Get
            Return Me.lnStrValue
        End Get
        Set(ByVal value As String)
            Me.lnStrValue = value
        End Set
    End Property
    Sub New(ByVal sn As Integer, ByVal lnString As String)
        Me.LnSN = sn
        Me.LnStr = lnString
    End Sub
End Class
