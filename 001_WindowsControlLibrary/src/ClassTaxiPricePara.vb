''' <summary>
''' Holds one set of taxi fare parameters as day and night pairs, plus a begin date; each property
''' only reads or writes its own backing field, with no validation or calculation, so any Decimal,
''' including zero or a negative value, is stored exactly as given.
''' </summary>
Public Class ClassTaxiPricePara
    ''' <summary>
    ''' Defaults to the clock time when the instance is created, so an object whose date is never
    ''' set still carries a real date rather than Date.MinValue.
    ''' </summary>
    Private paraBeginDateValue As Date = Now()
    ''' <summary>
    ''' Decimal fields start at zero until a caller sets them.
    ''' </summary>
    Private dayWFPriceValue, nightWFPriceValue As Decimal
    Private daySinglePriceValue, nightSinglePriceValue As Decimal '按次数计算
    Private daiKTPriceValue As Decimal, nightKTPriceValue As Decimal '按公里计算
    Private dayInitPriceValue, nightInitPriceValue As Decimal

    Public Property paraBeginDate As Date
        Get
            Return paraBeginDateValue
        End Get
        Set(value As Date)
            paraBeginDateValue = value
        End Set
    End Property
    Public Property dayWFPrice As Decimal
        Get
            Return dayWFPriceValue
        End Get
        Set(value As Decimal)
            dayWFPriceValue = value
        End Set
    End Property
    Public Property nightWFPrice As Decimal
        Get
            Return nightWFPriceValue
        End Get
        Set(value As Decimal)
            nightWFPriceValue = value
        End Set
    End Property
    Public Property daySinglePrice As Decimal
        Get
            Return daySinglePriceValue
        End Get
        Set(value As Decimal)
            daySinglePriceValue = value
        End Set
    End Property
    Public Property nightSinglePrice As Decimal
        Get
            Return nightSinglePriceValue
        End Get
        Set(value As Decimal)
            nightSinglePriceValue = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by daiKTPriceValue, whose spelling differs from this property's name.
    ''' </summary>
    Public Property dayKTPrice As Decimal
        Get
            Return daiKTPriceValue
        End Get
        Set(value As Decimal)
            daiKTPriceValue = value
        End Set
    End Property
    Public Property nightKTPrice As Decimal
        Get
            Return nightKTPriceValue
        End Get
        Set(value As Decimal)
            nightKTPriceValue = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes dayInitPriceValue, the day counterpart of nightInitPrice.
    ''' </summary>
    Public Property datInitPrice As Decimal
        Get
            Return dayInitPriceValue
        End Get
        Set(value As Decimal)
            dayInitPriceValue = value
        End Set
    End Property
    Public Property nightInitPrice As Decimal
        Get
            Return nightInitPriceValue
        End Get
        Set(value As Decimal)
            nightInitPriceValue = value
        End Set
    End Property

End Class
