''' <summary>
''' Carries one fee contract record: identifiers, validity dates, pricing, quantity, attachment and
''' creator fields, each with a default so a new instance is usable before it is loaded. dateStr is
''' computed from endDate on every read rather than from the value last assigned to it.
''' </summary>
Public Class ClassFeeContract
    Private dateStrValue As String

    Public Property dateStr As String
        Get
            ' The format pads month and day to two digits and follows the year, month and day with
            ' their characters, so changing endDate changes dateStr.
            Return Me.endDate.ToString("yyyy年MM月dd日")
        End Get
        Set(value As String)
            dateStrValue = value
        End Set
    End Property
    Public Property sn As Integer = -1
    Public Property contractNo As String = ""
    Public Property contractName As String = ""
    ''' <summary>
    ''' startDate, endDate and createDate each take the current time when the instance is created.
    ''' </summary>
    Public Property startDate As DateTime = Now
    ''' <summary>
    ''' 费用明细合同时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property endDate As DateTime = Now
    Public Property totalPrice As Decimal = 0
    Public Property singlePrice As Decimal = 0
    Public Property priceType As EnumFeeContractPriceType = EnumFeeContractPriceType.里程
    Public Property priceModel As EnumFeeContractPriceModel = EnumFeeContractPriceModel.普通按里程
    ''' <summary>
    ''' 总量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property totalNumber As Decimal = 0
    Public Property unit As String = ""
    Public Property isEnd As Boolean = False
    ''' <summary>
    ''' 图片
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property contractPhoto As String = ""
    Public Property memo As String = ""
    Public Property createMan As Integer = -1
    Public Property createDate As DateTime = Now
    ''' <summary>
    ''' 承运方
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property partner As String = ""
End Class
