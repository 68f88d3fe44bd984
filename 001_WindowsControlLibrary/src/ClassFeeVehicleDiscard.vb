''' <summary>
''' One scrapped-vehicle record; property names mirror the web service's JSON keys shown below.
''' </summary>
Public Class ClassFeeVehicleDiscard

    '==========api-----
    '{
    '	"vehicleNo" : "",
    '	"discardDate" : "2016/8/1",
    '	"discardPhoto" : "",
    '	"discardCompany" : "测试公司名字",
    '	"subsidiesFee" : 0,
    '	"otherFee" : 902,
    '	"feePhoto" : "",
    '	"memo" : ""
    '}


    ' {
    '	"discardCompany" : "测试公司名字",
    '	"batchMan" : "",
    '	"discardDate" : "2016/8/23",
    '	"createDate" : "2016/8/23",
    '	"sn" : 14,
    '	"otherFee" : 902,
    '	"memo" : "",
    '	"vehicleSn" : 17,
    '	"subsidiesFee" : 0,
    '	"createMan" : -1,
    '	"vehicleNo" : ""
    '}

    Private totalFeeValue As Decimal

    Property vehicleNo As String = ""

    Property sn As Integer = -1
    Property vehicleSn As Integer = -1 '客货车辆的序号
    ''' <summary>
    ''' Defaults to the local time at object creation, as does createDate.
    ''' </summary>
    Property discardDate As Date = Now() '报废时间

    Property discardPhoto As String = "" '报废照片路径
    Property discardCompany As String = "" '报废公司名称
    Property subsidiesFee As Decimal = 0 '政府补贴费用

    Property otherFee As Decimal = 0 '其他费用（公司垫支费用）
    Property feePhoto As String = "" '其他费用发票路径

    ''' <summary>
    ''' Read value is always otherFee + subsidiesFee, e.g. 902 + 0 = 902.
    ''' </summary>
    Property totalFee As Decimal
        Get
            Return otherFee + subsidiesFee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property

    Property memo As String = "" '备注

    Property batchMan As String = "" '经办人

    Property createMan As Integer = -1

    Property createDate As Date = Now() '创建时间

End Class
