''' <summary>
''' Plain record of an offline entry: who went offline, when and why, plus whether, when and by whom
''' it was batched.
''' </summary>
Public Class ClassOffline
    Public Property BatchDetails As String
    Public Property BatchDate As Date
    Public Property Csn As Integer
    Public Property Username As String
    Public Property IsBatched As Boolean
    Public Property WhyOffline As String
    Public Property OfflineDate As Date
    Public Property Vsn As Integer
    Public Property WhoBatch As String
    Public Property Vno As String
End Class
