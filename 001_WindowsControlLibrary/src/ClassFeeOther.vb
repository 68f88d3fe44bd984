''' <summary>
''' Holds one vehicle fee record as settable properties, with strings starting empty, integer ids at
''' -1 and the amount at zero.
''' </summary>
Public Class ClassFeeOther
    Private totalFeeValue As Decimal

    Public Property feeContent As String = ""
    Public Property vehicleNo As String = ""
    Public Property sn As Integer = -1
    Public Property vehicleSn As Integer = -1
    ''' <summary>
    ''' Now is read as each instance is constructed, so this defaults to the creation time.
    ''' </summary>
    Public Property feeDate As Date = Now
    Public Property feeAddr As String = ""
    Public Property fee As Decimal = 0.00D
    Public Property feePhoto As String = ""
    Public Property currentTask As String = ""
    Public Property memo As String = ""
    Public Property batchMan As String = ""
    Public Property createMan As Integer = -1
    ''' <summary>
    ''' With no initializer, this starts at Date's default value of 1/1/0001.
    ''' </summary>
    Public Property createDate As Date
    Public Property totalFee As Decimal
        Get
            Return fee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
