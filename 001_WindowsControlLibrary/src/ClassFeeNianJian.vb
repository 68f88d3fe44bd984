''' <summary>
''' Holds one fee record for a vehicle, with dates, company, report and creator fields; dateStr and
''' totalFee are derived from other properties, so assigning them does not change what they return.
''' </summary>
Public Class ClassFeeNianJian
    Private dateStrValue As String
    Private totalFeeValue As Decimal
    Public Property dateStr As String
        Get
            ' Reads njDate and ignores dateStrValue, giving a four-digit year and two-digit month
            ' and day with Chinese unit characters.
            Return njDate.ToString("yyyy年MM月dd日")
        End Get
        Set(ByVal value As String)
            dateStrValue = value
        End Set
    End Property
    Public Property vehicleSn As Integer = -1
    Public Property vehicleNo As String = "" '车辆编号
    Public Property sn As Integer = -1
    Public Property njDate As Date = Now()
    Public Property njCompany As String = ""
    Public Property njFee As Decimal = 0
    Public Property otherFee As Decimal = 0 '绿标，拖车
    Public Property njReport As String = ""
    Public Property createDate As Date = Now()
    Public Property createMan As Integer = -1
    Public Property batchMan As String = ""
    Public Property memo As String = ""
    Public Property totalFee As Decimal
        Get
            ' Always the current sum, so njFee 300 plus otherFee 50 returns 350 even after
            ' totalFee was set to something else.
            Return njFee + otherFee
        End Get
        Set(ByVal value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
