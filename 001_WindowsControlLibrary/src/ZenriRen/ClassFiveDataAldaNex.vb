Namespace ZenriRen
Public Class ClassFiveDataAldaNex
    Public Property success As Boolean
    ''' <summary>
    ''' '五大件信息表
    ''' </summary>
    Public Property five_sheet As New ClassFiveData

    ''' <summary>
    ''' Backing list held by reference in five_sheet.FiveDetailDataList too, so details added
    ''' through either property show up in both.
    ''' </summary>
    Private five_sheets_detailsValue As New List(Of ClassFiveDetailData)

    Public Sub New()
        ' Links the two at construction; without this five_sheet starts without this shared list.
        five_sheet.FiveDetailDataList = five_sheets_detailsValue
    End Sub
    ''' <summary>
    ''' '五大件信息表详情
    ''' </summary>
    Public Property five_sheets_details As List(Of ClassFiveDetailData)
        Get
            Return five_sheets_detailsValue
        End Get
        Set(ByVal value As List(Of ClassFiveDetailData))
            five_sheets_detailsValue = value
            ' Re-links five_sheet so it does not keep the replaced list.
            five_sheet.FiveDetailDataList = value
        End Set
    End Property
End Class
End Namespace
