' Holds the values for one vehicle's response to a call: caller and driver phone numbers, driver
' name, a call index, raw bytes, a NetLibrary.TITCP object, coordinates, a timestamp, vno and tid.
' Beyond storing these properties, it provides only a text form and constructor defaults.
Namespace Voice
Public Class ClassCallAckVehicle
    Private callPhoneNumValue As String
    Private driverNameValue As String
    Private driverPhoneNumValue As String
    Private callIndexValue As UShort
    Private oriDataValue As Byte()
    Private itcpValue As NetLibrary.TITCP
    Private latValue As Decimal
    Private lngValue As Decimal

    ''' <summary>
    ''' The text form is just vno and tid separated by a space, e.g. vno "A1" and tid "77" give "A1
    ''' 77". Both start as empty strings, so a fresh instance yields a single space.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return String.Format("{0} {1}", vno, tid)
    End Function

    Property callPhoneNum() As String
        Get
            Return Me.callPhoneNumValue
        End Get
        Set(ByVal Value As String)
            Me.callPhoneNumValue = Value
        End Set
    End Property

    Property driverName() As String
        Get
            Return Me.driverNameValue
        End Get
        Set(ByVal Value As String)
            Me.driverNameValue = Value
        End Set
    End Property

    Property driverPhoneNum() As String
        Get
            Return Me.driverPhoneNumValue
        End Get
        Set(ByVal Value As String)
            Me.driverPhoneNumValue = Value
        End Set
    End Property

    Property callIndex() As UShort
        Get
            Return Me.callIndexValue
        End Get
        Set(ByVal Value As UShort)
            Me.callIndexValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the array reference as given, so later changes to the caller's array show through
    ''' here.
    ''' </summary>
    Property oriData() As Byte()
        Get
            Return Me.oriDataValue
        End Get
        Set(ByVal Value As Byte())
            Me.oriDataValue = Value
        End Set
    End Property

    Property itcp() As NetLibrary.TITCP
        Get
            Return Me.itcpValue
        End Get
        Set(ByVal Value As NetLibrary.TITCP)
            Me.itcpValue = Value
        End Set
    End Property

    Property lat() As Decimal
        Get
            Return Me.latValue
        End Get
        Set(ByVal Value As Decimal)
            Me.latValue = Value
        End Set
    End Property

    Property lng() As Decimal
        Get
            Return Me.lngValue
        End Get
        Set(ByVal Value As Decimal)
            Me.lngValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The strings used by ToString and the driver fields start empty, and ackDate is stamped with
    ''' the local time of construction. callPhoneNum, oriData and itcp stay Nothing, and lat, lng
    ''' and callIndex stay zero until set.
    ''' </summary>
    Public Sub New()
        Me.vno = ""
        Me.tid = ""
        Me.ackDate = DateAndTime.Now
        Me.driverName = ""
        Me.driverPhoneNum = ""
    End Sub
    Private ackDateValue As DateTime
    Property ackDate() As DateTime
        Get
            Return Me.ackDateValue
        End Get
        Set(ByVal Value As DateTime)
            Me.ackDateValue = Value
        End Set
    End Property
    Private vnoValue As String
    Property vno() As String
        Get
            Return Me.vnoValue
        End Get
        Set(ByVal Value As String)
            Me.vnoValue = Value
        End Set
    End Property
    Private tidValue As String
    Property tid() As String
        Get
            Return Me.tidValue
        End Get
        Set(ByVal Value As String)
            Me.tidValue = Value
        End Set
    End Property
End Class
End Namespace
