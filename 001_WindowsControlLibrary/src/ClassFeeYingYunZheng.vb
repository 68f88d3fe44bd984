''' <summary>
''' Holds one record's values as plain read/write properties backed by private fields; the
''' constructor gives every property except dateStr a starting value, and dateStr presents
''' receiptDate as formatted text.
''' </summary>
Public Class ClassFeeYingYunZheng
    Private dateStrValue As String
    Private vehicleNoValue As String
    Private snValue As Integer
    Private vehicleSnValue As Integer
    Private yyzNoValue As String
    Private receiptDateValue As Date
    Private receiptPeriodValue As Integer
    Private batchManValue As String
    Private memoValue As String
    Private createDateValue As Date
    Private createManValue As Integer

    ''' <summary>
    ''' Assigns through the properties, so vehicleNo, yyzNo, batchMan and memo start as empty
    ''' strings rather than Nothing, both dates start at the current local time, receiptPeriod
    ''' starts at 0, and sn, vehicleSn and createMan start at -1.
    ''' </summary>
    Public Sub New()
        batchMan = ""
        createDate = Now
        memo = ""
        receiptDate = Now
        receiptPeriod = 0
        yyzNo = ""
        createMan = -1
        sn = -1
        vehicleSn = -1
        vehicleNo = ""
    End Sub

    Public Property dateStr As String
        Get
            ' The text is built from receiptDate on every read, so it follows any later change to
            ' receiptDate. The pattern gives a four-digit year, a zero-padded two-digit month and
            ' a zero-padded two-digit day, followed by 年, 月 and 日 respectively.
            Return receiptDate.ToString("yyyy年MM月dd日")
        End Get
        Set(value As String)
            dateStrValue = value
        End Set
    End Property

    Public Property vehicleNo As String
        Get
            Return vehicleNoValue
        End Get
        Set(value As String)
            vehicleNoValue = value
        End Set
    End Property

    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    Public Property vehicleSn As Integer
        Get
            Return vehicleSnValue
        End Get
        Set(value As Integer)
            vehicleSnValue = value
        End Set
    End Property

    Public Property yyzNo As String
        Get
            Return yyzNoValue
        End Get
        Set(value As String)
            yyzNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' dateStr reads this value, so setting it also changes the text that dateStr returns.
    ''' </summary>
    Public Property receiptDate As Date
        Get
            Return receiptDateValue
        End Get
        Set(value As Date)
            receiptDateValue = value
        End Set
    End Property

    Public Property receiptPeriod As Integer
        Get
            Return receiptPeriodValue
        End Get
        Set(value As Integer)
            receiptPeriodValue = value
        End Set
    End Property

    Public Property batchMan As String
        Get
            Return batchManValue
        End Get
        Set(value As String)
            batchManValue = value
        End Set
    End Property

    Public Property memo As String
        Get
            Return memoValue
        End Get
        Set(value As String)
            memoValue = value
        End Set
    End Property

    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    Public Property createMan As Integer
        Get
            Return createManValue
        End Get
        Set(value As Integer)
            createManValue = value
        End Set
    End Property
End Class
