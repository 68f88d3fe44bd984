''' <summary>
''' Holds one fuel-purchase record (driver, vehicle, fuel amounts, distances, station, photo and
''' audit fields), with the total fee derived from price and actual fuel.
''' </summary>
Public Class ClassFeeFuelAdd

    Public Property driverZhengShu As String = ""

    Public Property driverName As String = ""

    Public Property vehicleNo As String = ""


    Public Property sn As Integer = -1


    Public Property vehicleSn As Integer = -1


    Public Property driverId As Integer = -1


    ''' <summary>
    ''' Now is read when each instance is created, so every new object starts with its own
    ''' construction time; the same holds for lastFuelAddDate and createDate.
    ''' </summary>
    Public Property fuelDate As Date = Now

    Public Property actFuel As Decimal = 0


    Public Property price As Decimal = 0


    Public Property fuelStation As String = ""

    Public Property FeePhoto As String = ""

    Public Property lastFuelAddDate As Date = Now

    ''' <summary>
    ''' 报销油量
    ''' </summary>
    Public Property reportFuel As Decimal = 0

    Public Property actDistance As Decimal = 0

    Public Property reportDistance As Decimal = 0

    Public Property currentTask As String = ""

    Public Property batchMan As String = ""


    Public Property createMan As Integer = -1

    Public Property memo As String = ""

    Public Property createDate As Date = Now

    Property totalFee As Decimal
        Get
            ' Worked out on every read from the current price and actFuel, e.g. price 7.5 and
            ' actFuel 40 give 300.
            Return price * actFuel
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property
    Private totalFeeValue As Decimal
End Class
