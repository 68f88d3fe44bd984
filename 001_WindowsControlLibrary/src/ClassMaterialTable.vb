''' <summary>
''' Holds one material record as a serializable set of plain fields with public get/set properties,
''' and the constructor fills every field with a default. No property checks or links its value to
''' another, so keeping remainCount, inboundCount and the rest consistent is left to callers.
''' Formatter-based serialization works on the private fields, so their names and types set the
''' stored shape.
''' </summary>
<Serializable>
Public Class ClassMaterialTable

    ''' <summary>
    ''' Under formatter-based serialization these private field names, not the property names, are
    ''' written out, so renaming or retyping one changes what older stored data maps onto.
    ''' </summary>
    Private remainCountValue As Decimal
    Private orgCodeValue As String
    Private memoValue As String
    Private materialIDValue As String
    Private isInvalidateValue As Boolean
    Private serviceInYearValue As Decimal
    Private inBoudDateValue As Date
    Private detailsValue As String
    Private cardIdValue As String
    Private placeValue As String
    Private inboundCountValue As Decimal
    Private unitValue As String
    Private materialTypeValue As String
    Private materialNameValue As String
    ''' <summary>
    ''' Backs sn. Its property sits after the constructor, but it is the first value the constructor
    ''' assigns.
    ''' </summary>
    Private snValue As Integer

    ''' <summary>
    ''' Each property is a plain get/set pair with no checks. Any Decimal, including negatives, is
    ''' accepted here and in inboundCount.
    ''' </summary>
    Public Property remainCount As Decimal
        Get
            Return remainCountValue
        End Get
        Set(value As Decimal)
            remainCountValue = value
        End Set
    End Property
    ''' <summary>
    ''' Only the constructor sets the string fields to ""; a caller can still assign Nothing through
    ''' any string property afterwards.
    ''' </summary>
    Public Property orgCode As String
        Get
            Return orgCodeValue
        End Get
        Set(value As String)
            orgCodeValue = value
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

    Public Property materialID As String
        Get
            Return materialIDValue
        End Get
        Set(value As String)
            materialIDValue = value
        End Set
    End Property
    Public Property isInvalidate As Boolean
        Get
            Return isInvalidateValue
        End Get
        Set(value As Boolean)
            isInvalidateValue = value
        End Set
    End Property
    Public Property serviceInYear As Decimal
        Get
            Return serviceInYearValue
        End Get
        Set(value As Decimal)
            serviceInYearValue = value
        End Set
    End Property

    Public Property inBoudDate As Date
        Get
            Return inBoudDateValue
        End Get
        Set(value As Date)
            inBoudDateValue = value
        End Set
    End Property
    Public Property details As String
        Get
            Return detailsValue
        End Get
        Set(value As String)
            detailsValue = value
        End Set
    End Property
    Public Property cardId As String
        Get
            Return cardIdValue
        End Get
        Set(value As String)
            cardIdValue = value
        End Set
    End Property
    Public Property place As String
        Get
            Return placeValue
        End Get
        Set(value As String)
            placeValue = value
        End Set
    End Property
    Public Property inboundCount As Decimal
        Get
            Return inboundCountValue
        End Get
        Set(value As Decimal)
            inboundCountValue = value
        End Set
    End Property
    Public Property unit As String
        Get
            Return unitValue
        End Get
        Set(value As String)
            unitValue = value
        End Set
    End Property
    Public Property materialType As String
        Get
            Return materialTypeValue
        End Get
        Set(value As String)
            materialTypeValue = value
        End Set
    End Property
    Public Property materialName As String
        Get
            Return materialNameValue
        End Get
        Set(value As String)
            materialNameValue = value
        End Set
    End Property
    ''' <summary>
    ''' Assigns through the properties, so each field starts with a known value. Strings start as ""
    ''' rather than Nothing, sn starts as -1, and serviceInYear starts as 1.
    ''' </summary>
    Public Sub New()
        sn = -1
        materialName = ""
        materialType = ""
        unit = ""
        inboundCount = 0D
        place = ""
        cardId = ""
        details = ""
        ' Takes the local clock at construction. Formatter deserialization does not run this
        ' constructor, so restored objects keep their stored date instead.
        inBoudDate = Now
        serviceInYear = 1D
        isInvalidate = False
        materialID = ""
        memo = ""
        orgCode = ""
        remainCount = 0D
    End Sub
    ''' <summary>
    ''' Declared after the constructor, but the constructor still sets it to -1.
    ''' </summary>
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property
End Class
