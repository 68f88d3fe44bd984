''' <summary>
''' Holds one driver's fee record for a date, with pay items, audit fields and a derived total of
''' four expense fees.
''' </summary>
Public Class ClassFeeDriver
    Public Property driverZhengShu As String = ""
    Public Property sn As Int32 = -1
    Public Property driverID As Int32 = -1
    Public Property driverName As String = ""
    Public Property salary As Decimal = 0
    Public Property travelFee As Decimal = 0
    Public Property phoneFee As Decimal = 0
    Public Property bxFee As Decimal = 0
    Public Property bonus As Decimal = 0
    Public Property otherFee As Decimal = 0
    ''' <summary>
    ''' Defaults to the moment the object is constructed, as does createDate.
    ''' </summary>
    Public Property feeDate As DateTime = Now
    Public Property memo As String = ""
    Public Property createDate As DateTime = Now
    Public Property createMan As Int32 = -1
    Public Property totalFee As Decimal
        Get
            ' Recomputed on every read from these four fees only, leaving out salary and bonus;
            ' e.g. bxFee 10, otherFee 5, phoneFee 3, travelFee 2 gives 20.
            Return bxFee + otherFee + phoneFee + travelFee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property

    Private totalFeeValue As Decimal
End Class
