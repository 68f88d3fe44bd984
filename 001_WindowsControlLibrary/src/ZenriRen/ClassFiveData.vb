Namespace ZenriRen
''' <summary>五联单表头，明细在 FiveDetailDataList</summary>
Public Class ClassFiveData
    Public Property Header_Id As String = ""
    Public Property Doc_Number As String = ""
    Public Property Send_Name As String = ""
    Public Property Send_Site_Name As String = ""
    Public Property FiveDetailDataList As New List(Of ClassFiveDetailData)
End Class
End Namespace
