''' <summary>
''' Holds one deny record: the target string, its object type, the deny type, begin and end dates
''' and times kept as separate values, operator, creation and operation timestamps, reason, and the
''' serial number `sn`. ClassDenyObjManager fills each property from the `denyTable` column of the
''' same name and writes them back with Insert and Update.
''' </summary>
Public Class ClassDenyObj

    Private snValue As Integer
    Private beginTimeValue As Date
    Private endTimeValue As Date
    Private beginDateValue As Date
    Private endDateValue As Date
    Private denyTypeValue As EnumDenyType
    Private denyObjValue As String
    Private oprDateValue As Date
    Private createDateValue As Date
    Private oprManValue As String
    Private denyObjTypeValue As EnumDenyObjectType
    Private reasonValue As String

    ''' <summary>
    ''' Every field gets a value, so the manager's Trim and Replace calls never meet a Nothing
    ''' string on a new object. Each date is read from its own call to Now, so the dates may differ
    ''' by a few ticks. `sn` starts at -1. Insert does not write `sn`, so a new object keeps -1
    ''' until a row is read back through GetClassFromReader.
    ''' </summary>
    Public Sub New()
        beginDate = Now
        beginTime = Now
        createDate = Now
        denyObj = ""
        denyObjType = EnumDenyObjectType.车辆
        denyType = EnumDenyType.不禁用
        endDate = Now
        endTime = Now
        oprDate = Now
        oprMan = ""
        reason = ""
        sn = -1
    End Sub

    ''' <summary>
    ''' Row key: Delete and Update match the table row on this value alone.
    ''' </summary>
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    Public Property beginTime() As Date
        Get
            Return beginTimeValue
        End Get
        Set(ByVal value As Date)
            beginTimeValue = value
        End Set
    End Property
    Public Property endTime() As Date
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As Date)
            endTimeValue = value
        End Set
    End Property
    Public Property beginDate() As Date
        Get
            Return beginDateValue
        End Get
        Set(ByVal value As Date)
            beginDateValue = value
        End Set
    End Property
    Public Property endDate() As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Insert and Update first copy this to an Integer, so the SQL holds the numeric value of the
    ''' enum.
    ''' </summary>
    Public Property denyType() As EnumDenyType
        Get
            Return denyTypeValue
        End Get
        Set(ByVal value As EnumDenyType)
            denyTypeValue = value
        End Set
    End Property
    Public Property denyObj() As String
        Get
            Return denyObjValue
        End Get
        Set(ByVal value As String)
            denyObjValue = value
        End Set
    End Property
    ''' <summary>
    ''' Update writes Now to the `oprDate` column and ignores this property; only Insert stores the
    ''' value set here.
    ''' </summary>
    Public Property oprDate() As Date
        Get
            Return oprDateValue
        End Get
        Set(ByVal value As Date)
            oprDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Only Insert writes this. Update leaves the column unchanged, so the stored creation date
    ''' stays fixed after the first insert.
    ''' </summary>
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
    Public Property oprMan() As String
        Get
            Return oprManValue
        End Get
        Set(ByVal value As String)
            oprManValue = value
        End Set
    End Property
    Public Property denyObjType() As EnumDenyObjectType
        Get
            Return denyObjTypeValue
        End Get
        Set(ByVal value As EnumDenyObjectType)
            denyObjTypeValue = value
        End Set
    End Property
    Public Property reason() As String
        Get
            Return reasonValue
        End Get
        Set(ByVal value As String)
            reasonValue = value
        End Set
    End Property
End Class
