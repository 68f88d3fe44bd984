''' <summary>
''' One numbered text piece, which ClassLn stores, replaces and orders by LnSN.
''' </summary>
Public Class SubLine
    Public Property LnSN As Integer
    Public Property LnStr As String

    Public Sub New(sn As Integer, lnStr As String)
        Me.LnSN = sn
        Me.LnStr = lnStr
    End Sub

End Class
