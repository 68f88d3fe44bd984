''' <summary>
''' Holds the state of one tool site as a serializable record: each public property reads and writes
''' its own private field, with no checks or side effects. The constructor sets every value to a
''' default: -1 for indices and serial numbers, empty names, door and light 关闭, tool status 不在位,
''' site type 工具位, voltage 0 and unchecked. Because the type carries the Serializable attribute,
''' field-based serialization stores these private fields.
''' </summary>
<Serializable()>
Public Class ClassToolsSite
    ''' <summary>
    ''' These backing fields are the whole state of the object, so adding a property without a field
    ''' here means it will not be serialized.
    ''' </summary>
    Private isCheckedValue As Boolean
    Private lockSiteIndexValue As Integer
    Private toolsStatusValue As EnumToolsSiteToolsStatus
    Private toolsBoxSnValue As Integer
    Private toolsBoxNameValue As String
    Private siteTypeValue As EnumToolsSiteType
    Private toolsSnValue As Integer
    Private toolsNameValue As String
    Private siteIndexValue As Integer
    Private snValue As Integer
    Private lightStatusValue As EnumToolsSiteStatus
    Private doorStatusValue As EnumToolsSiteStatus
    Private voltageValue As Decimal

    ''' <summary>
    ''' The value -1 marks an index or serial number as not yet assigned, so a new instance is not
    ''' mistaken for one assigned index 0.
    ''' </summary>
    Public Sub New()
        ' Assigning through the properties here has the same effect as setting the fields, since
        ' every setter only stores the value.
        siteIndex = -1
        sn = -1
        toolsSn = -1
        toolsBoxSn = -1
        ' Names start as empty strings rather than Nothing, so string operations on a fresh
        ' instance do not fail.
        toolsBoxName = ""
        toolsName = ""
        doorStatus = EnumToolsSiteStatus.关闭
        lightStatus = EnumToolsSiteStatus.关闭
        toolsStatus = EnumToolsSiteToolsStatus.不在位
        voltage = 0
        lockSiteIndex = -1
        siteType = EnumToolsSiteType.工具位
        isChecked = False
    End Sub

    Public Property isChecked As Boolean
        Get
            Return isCheckedValue
        End Get
        Set(value As Boolean)
            isCheckedValue = value
        End Set
    End Property

    '锁定位下标
    Public Property lockSiteIndex As Integer
        Get
            Return lockSiteIndexValue
        End Get
        Set(value As Integer)
            lockSiteIndexValue = value
        End Set
    End Property

    Public Property toolsStatus As EnumToolsSiteToolsStatus
        Get
            Return toolsStatusValue
        End Get
        Set(value As EnumToolsSiteToolsStatus)
            toolsStatusValue = value
        End Set
    End Property

    Public Property toolsBoxSn As Integer
        Get
            Return toolsBoxSnValue
        End Get
        Set(value As Integer)
            toolsBoxSnValue = value
        End Set
    End Property

    Public Property toolsBoxName As String
        Get
            Return toolsBoxNameValue
        End Get
        Set(value As String)
            toolsBoxNameValue = value
        End Set
    End Property

    Public Property siteType As EnumToolsSiteType
        Get
            Return siteTypeValue
        End Get
        Set(value As EnumToolsSiteType)
            siteTypeValue = value
        End Set
    End Property

    Public Property toolsSn As Integer
        Get
            Return toolsSnValue
        End Get
        Set(value As Integer)
            toolsSnValue = value
        End Set
    End Property

    Public Property toolsName As String
        Get
            Return toolsNameValue
        End Get
        Set(value As String)
            toolsNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including the -1 default and negative values.
    ''' </summary>
    Public Property siteIndex As Integer
        Get
            Return siteIndexValue
        End Get
        Set(value As Integer)
            siteIndexValue = value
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

    Public Property lightStatus As EnumToolsSiteStatus
        Get
            Return lightStatusValue
        End Get
        Set(value As EnumToolsSiteStatus)
            lightStatusValue = value
        End Set
    End Property

    Public Property doorStatus As EnumToolsSiteStatus
        Get
            Return doorStatusValue
        End Get
        Set(value As EnumToolsSiteStatus)
            doorStatusValue = value
        End Set
    End Property

    ''' <summary>
    ''' The setter takes any Decimal, including negative values, without range checks.
    ''' </summary>
    Public Property voltage As Decimal
        Get
            Return voltageValue
        End Get
        Set(value As Decimal)
            voltageValue = value
        End Set
    End Property
End Class
