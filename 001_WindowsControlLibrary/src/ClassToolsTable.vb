''' <summary>
''' Holds one tool record as a plain property bag. Each public property reads and writes its own
''' private backing field with no checks, so any value is accepted. The constructor gives most
''' fields known starting values, but isOnSite, lastUseDate and frequency get theirs from their
''' declarations. Because the class is marked Serializable, runtime serialization works on the
''' backing fields. Renaming or retyping a field therefore changes the serialized shape.
''' </summary>
<Serializable()>
Public Class ClassToolsTable
    ''' <summary>
    ''' A fresh record starts with empty strings rather than Nothing, so callers can call Trim or
    ''' Length on them without a null check. amount starts at 0, serviceInYear at 1 and isInvalidate
    ''' at False.
    ''' </summary>
    Public Sub New()
        ' The constructor gives sn the value -1 rather than the Integer default of 0.
        sn = -1
        toolName = ""
        toolType = ""
        unit = ""
        amount = 0
        place = ""
        cardId = ""
        details = ""
        ' Now is read when the object is built, so storeDate carries the time of day as well as
        ' the date. Two records created one after the other can differ.
        storeDate = Now
        ' serviceInYear is Decimal, so fractional values such as 0.5 are stored exactly, unlike
        ' the Integer amount.
        serviceInYear = 1
        isInvalidate = False
        materialID = ""
        memo = ""
        orgCode = ""
    End Sub
    Public Property orgCode() As String
        Get
            Return _orgCode
        End Get
        Set(value As String)
            _orgCode = value
        End Set
    End Property
    Dim _orgCode As String

    Public Property memo() As String
        Get
            Return _memo
        End Get
        Set(value As String)
            _memo = value
        End Set
    End Property
    Dim _memo As String

    Public Property isOnSite() As Boolean
        Get
            Return _isOnSite
        End Get
        Set(value As Boolean)
            _isOnSite = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not set this field, so it starts at False from the Boolean default.
    ''' </summary>
    Dim _isOnSite As Boolean

    Public Property lastUseDate() As Date
        Get
            Return _lastUseDate
        End Get
        Set(value As Date)
            _lastUseDate = value
        End Set
    End Property
    ''' <summary>
    ''' A field initializer runs before the constructor body. lastUseDate therefore also starts at
    ''' the time of construction, even though New never touches it.
    ''' </summary>
    Dim _lastUseDate As Date = Now

    Public Property frequency() As Integer
        Get
            Return _frequency
        End Get
        Set(value As Integer)
            _frequency = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not set this field either, so it starts at the Integer default of 0.
    ''' </summary>
    Dim _frequency As Integer

    Public Property materialID() As String
        Get
            Return _materialID
        End Get
        Set(value As String)
            _materialID = value
        End Set
    End Property
    Dim _materialID As String

    Public Property isInvalidate() As Boolean
        Get
            Return _isInvalidate
        End Get
        Set(value As Boolean)
            _isInvalidate = value
        End Set
    End Property
    Dim _isInvalidate As Boolean


    Public Property serviceInYear() As Decimal
        Get
            Return _serviceInYear
        End Get
        Set(value As Decimal)
            _serviceInYear = value
        End Set
    End Property
    Dim _serviceInYear As Decimal

    Public Property storeDate() As Date
        Get
            Return _storeDate
        End Get
        Set(value As Date)
            _storeDate = value
        End Set
    End Property
    Dim _storeDate As Date

    Public Property details() As String
        Get
            Return _details
        End Get
        Set(value As String)
            _details = value
        End Set
    End Property
    Dim _details As String


    Public Property cardId() As String
        Get
            Return _cardId
        End Get
        Set(value As String)
            _cardId = value
        End Set
    End Property
    Dim _cardId As String

    Public Property place() As String
        Get
            Return _place
        End Get
        Set(value As String)
            _place = value
        End Set
    End Property
    Dim _place As String

    Public Property amount() As Integer
        Get
            Return _amount
        End Get
        Set(value As Integer)
            _amount = value
        End Set
    End Property
    Dim _amount As Integer

    Public Property unit() As String
        Get
            Return _unit
        End Get
        Set(value As String)
            _unit = value
        End Set
    End Property
    Dim _unit As String

    Public Property toolType() As String
        Get
            Return _toolType
        End Get
        Set(value As String)
            _toolType = value
        End Set
    End Property
    Dim _toolType As String

    Public Property toolName() As String
        Get
            Return _toolName
        End Get
        Set(value As String)
            _toolName = value
        End Set
    End Property
    Dim _toolName As String

    Public Property sn() As Integer
        Get
            Return _sn
        End Get
        Set(value As Integer)
            _sn = value
        End Set
    End Property
    Dim _sn As Integer

End Class
