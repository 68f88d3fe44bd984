''' <summary>
''' Holds one driver-card review fee record: the driver, the review date, the fees, the docked
''' points, a photo reference, a memo and who created it. Most properties just wrap a private
''' backing field. Two getters are computed instead: dateStr formats reviewDate, and totalFee adds
''' up the three fees. The constructor sets defaults so a new record starts with no Nothing strings
''' and zero fees.
''' </summary>
Public Class ClassFeeDriverCardReview
    ''' <summary>
    ''' The getter ignores whatever was assigned and always returns reviewDate as a four-digit year
    ''' plus zero-padded two-digit month and day, each followed by its Chinese unit character.
    ''' </summary>
    Public Property dateStr As String
        Set(value As String)
            dateStrValue = value
        End Set
        Get
            Return reviewDate.ToString("yyyy年MM月dd日")
        End Get
    End Property

    ''' <summary>
    ''' Written by the dateStr setter but never read, so assigning dateStr has no visible effect.
    ''' </summary>
    Private dateStrValue As String
    Public Property zhengShu As String
        Set(value As String)
            zhengShuValue = value
        End Set
        Get
            Return zhengShuValue
        End Get
    End Property

    Private zhengShuValue As String
    Public Property driverName As String
        Set(value As String)
            driverNameValue = value
        End Set
        Get
            Return driverNameValue
        End Get
    End Property

    Private driverNameValue As String
    Public Property batchMan As String
        Set(value As String)
            batchManValue = value
        End Set
        Get
            Return batchManValue
        End Get
    End Property

    Private batchManValue As String
    Public Property sn As Integer
        Set(value As Integer)
            snValue = value
        End Set
        Get
            Return snValue
        End Get
    End Property

    Private snValue As Integer
    Public Property driverID As Integer
        Set(value As Integer)
            driverIDValue = value
        End Set
        Get
            Return driverIDValue
        End Get
    End Property

    Private driverIDValue As Integer
    Public Property reviewDate As Date
        Set(value As Date)
            reviewDateValue = value
        End Set
        Get
            Return reviewDateValue
        End Get
    End Property

    Private reviewDateValue As Date
    ''' <summary>
    ''' One of the three amounts that totalFee adds together.
    ''' </summary>
    Public Property reviewFee As Decimal
        Set(value As Decimal)
            reviewFeeValue = value
        End Set
        Get
            Return reviewFeeValue
        End Get
    End Property

    Private reviewFeeValue As Decimal
    Public Property dockPoints As Integer
        Set(value As Integer)
            dockPointsValue = value
        End Set
        Get
            Return dockPointsValue
        End Get
    End Property

    Private dockPointsValue As Integer
    Public Property fineFee As Decimal
        Set(value As Decimal)
            fineFeeValue = value
        End Set
        Get
            Return fineFeeValue
        End Get
    End Property

    Private fineFeeValue As Decimal
    Public Property otherFee As Decimal
        Set(value As Decimal)
            otherFeeValue = value
        End Set
        Get
            Return otherFeeValue
        End Get
    End Property

    Private otherFeeValue As Decimal
    Public Property reviewPhoto As String
        Set(value As String)
            reviewPhotoValue = value
        End Set
        Get
            Return reviewPhotoValue
        End Get
    End Property

    Private reviewPhotoValue As String
    Public Property memo As String
        Set(value As String)
            memoValue = value
        End Set
        Get
            Return memoValue
        End Get
    End Property

    Private memoValue As String
    Public Property createDate As Date
        Set(value As Date)
            createDateValue = value
        End Set
        Get
            Return createDateValue
        End Get
    End Property

    Private createDateValue As Date
    Public Property createMan As Integer
        Set(value As Integer)
            createManValue = value
        End Set
        Get
            Return createManValue
        End Get
    End Property

    Private createManValue As Integer
    ''' <summary>
    ''' Computed from fineFee, otherFee and reviewFee, so changing any of those changes the total at
    ''' once.
    ''' </summary>
    Public Property totalFee As Decimal
        Set(value As Decimal)
            totalFeeValue = value
        End Set
        Get
            ' For example, fineFee 50, otherFee 20 and reviewFee 30 give 100, whatever value was
            ' last assigned to totalFee.
            Return fineFee + otherFee + reviewFee
        End Get
    End Property

    ''' <summary>
    ''' Stored by the totalFee setter but never read back.
    ''' </summary>
    Private totalFeeValue As Decimal
    ''' <summary>
    ''' The fees and dockPoints start at zero, so totalFee is 0 on a new record. The integer
    ''' identifiers start at -1, and the text fields start as empty strings.
    ''' </summary>
    Public Sub New()
        dockPoints = 0
        fineFee = 0
        memo = ""
        otherFee = 0
        ' Now is read here and again for createDate. The two timestamps can differ slightly, and
        ' dateStr defaults to the current day.
        reviewDate = Now
        reviewFee = 0
        reviewPhoto = ""
        batchMan = ""
        driverName = ""
        zhengShu = ""
        createDate = Now
        ' createMan, driverID and sn all start at -1 rather than the Integer default of 0.
        createMan = -1
        driverID = -1
        sn = -1

    End Sub
End Class
