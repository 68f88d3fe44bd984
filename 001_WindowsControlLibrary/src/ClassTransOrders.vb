''' <summary>
''' Holds one transport order record: vehicle number, departure and destination addresses, order
''' number, a serial number, creation time and an operation state. Each is a plain property over a
''' private backing field with no validation. ClassTransOrdersManager fills these objects from
''' database rows and reads them back when inserting.
''' </summary>
Public Class ClassTransOrders
    ''' <summary>
    ''' Set only when rows come from the temp table via GetListFromTemp; rows read through
    ''' GetClassFromReader alone keep the enum's default value.
    ''' </summary>
    Private oprStateValue As EnumDatabaseOprState
    ''' <summary>
    ''' Filled from the sn column when reading; Insert does not write it.
    ''' </summary>
    Private snValue As Int32
    Private vehicleNoValue As String
    Private departAddrValue As String
    Private destAddrValue As String
    Private orderNoValue As String
    Private createDateValue As DateTime

    ''' <summary>
    ''' String fields start as empty strings rather than Nothing, and createDate starts at the local
    ''' time of construction; Insert stores its own current time instead of this value.
    ''' </summary>
    Public Sub New()
        createDate = Now()
        departAddr = ""
        destAddr = ""
        orderNo = ""
        vehicleNo = ""
    End Sub


    ''' <summary>
    ''' 操作枚举
    ''' </summary>
    Public Property oprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property


    ''' <summary>
    ''' sn 属性
    ''' </summary>
    Public Property sn() As Int32
        Get
            Return snValue
        End Get
        Set(value As Int32)
            snValue = value
        End Set
    End Property


    ''' <summary>
    ''' vehicleNo 属性
    ''' </summary>
    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(value As String)
            vehicleNoValue = value
        End Set
    End Property


    ''' <summary>
    ''' departAddr 属性
    ''' </summary>
    Public Property departAddr() As String
        Get
            Return departAddrValue
        End Get
        Set(value As String)
            departAddrValue = value
        End Set
    End Property


    ''' <summary>
    ''' destAddr 属性
    ''' </summary>
    Public Property destAddr() As String
        Get
            Return destAddrValue
        End Get
        Set(value As String)
            destAddrValue = value
        End Set
    End Property


    ''' <summary>
    ''' orderNo 属性
    ''' </summary>
    Public Property orderNo() As String
        Get
            Return orderNoValue
        End Get
        Set(value As String)
            orderNoValue = value
        End Set
    End Property


    ''' <summary>
    ''' createDate 属性
    ''' </summary>
    Public Property createDate() As DateTime
        Get
            Return createDateValue
        End Get
        Set(value As DateTime)
            createDateValue = value
        End Set
    End Property
End Class
