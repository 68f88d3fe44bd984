Public Class ClassFeeViolation
    Public Property driverZhengShu As String = ""
    Public Property vehicleNo As String = ""
    Public Property violationActType As EnumViolationActType = EnumViolationActType.违章
    Public Property driverName As String = ""
    Public Property memo As String = ""
    ''' <summary>
    ''' createMan, sn, driverID and vehicleSn all start at -1 rather than 0 until a caller assigns
    ''' them.
    ''' </summary>
    Public Property createMan As Integer = -1
    ''' <summary>
    ''' Property initializers run at construction, so this and violationDate hold the moment the
    ''' instance was created.
    ''' </summary>
    Public Property createDate As Date = Now
    Public Property batchMan As String = ""
    Public Property sn As Integer = -1
    Public Property driverID As Integer = -1
    Public Property vehicleSn As Integer = -1
    Public Property violationDate As Date = Now
    Public Property violationType As String = ""
    Public Property violationAddr As String = ""
    Public Property dockPoints As Integer = 0
    ''' <summary>
    ''' With both fees starting at 0, a fresh instance reports a totalFee of 0.
    ''' </summary>
    Public Property fineFee As Decimal = 0
    Public Property otherFee As Decimal = 0
    Public Property finePhoto As String = ""
    Public Property currentTask As String = ""
    Public Property bxNo As String = ""
    Private totalFeeValue As Decimal
    Public Property totalFee As Decimal
        Get
            ' Recomputed from the two fee properties on every read, so later fee changes show up
            ' here; for example fineFee 200 and otherFee 50 give 250.
            Return fineFee + otherFee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property   '总费用
End Class
