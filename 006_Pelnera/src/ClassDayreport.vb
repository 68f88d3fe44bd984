''' <summary>
''' Pairs a Vno string with a list of ClassDayReportBasic records, which starts empty when the
''' object is created.
''' </summary>
Public Class ClassDayreport
    Public Property Vno As String
    Public Property DRBasicList As New List(Of ClassDayReportBasic)
End Class
