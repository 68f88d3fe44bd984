Namespace ZenriRen
''' <summary>
''' One project's figures for the count report: its contract and the five-sheet orders sent to it.
''' </summary>
Public Class ClassFiveDataCountReport
    Public Property ProjName As String = ""
    Public Property Contract As ClassZenriRenContract
    Public Property FiveDataList As New List(Of ClassFiveData)
End Class
End Namespace
