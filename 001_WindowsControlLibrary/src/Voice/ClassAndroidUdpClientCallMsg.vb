' Holds one taxi call: the caller's phone number and position, departure and destination with
' their addresses, call type and source, timestamps, and the ack fields. The constructor fills
' strings with empty text and dates with the current time, so a fresh instance formats without
' gaps through ToString. Alongside the plain fields it keeps a synchronized table that maps each
' call index to the list of tids the call went out to. SaveDriverListSendedTo fills that table,
' RemoveSendCallInfoToDriver trims it and GetTidListSendCalInfoToDriver reads it. SetAcked updates
' isAcked under a private lock.
Imports Newtonsoft.Json

Namespace Voice
<Serializable()> _
Public Class ClassAndroidUdpClientCallMsg
    ''' <summary>
    ''' Formats 23 properties as name:value pairs in a fixed order. netCallState, navDistance,
    ''' yuYueDate, personCount, companyID, ackDate, isAcked and ackVno are left out, so logs built
    ''' from this text omit them. String.Format prints Nothing strings as empty text and enums by
    ''' member name.
    ''' </summary>
    Overrides Function ToString() As String
        Dim myThisPoint As ClassAndroidUdpClientCallMsg = Me
        Return String.Format(
            "callContent:{0}, callDate:{1}, callID:{2}, callLat:{3}, callLng:{4}, callPhone:{5}, callSrc:{6}, callType:{7}, createDate:{8}, depAddr:{9}, depLat:{10}, depLng:{11}, destAddr:{12}, destLat:{13}, destLng:{14}, oprState:{15}, sn:{16}, success:{17}, xiaoFei:{18},passengerTid:{19}, startTime:{20}, endTime:{21},ackTid:{22}",
            myThisPoint.callContent, myThisPoint.callDate, myThisPoint.callID, myThisPoint.callLat, myThisPoint.callLng, myThisPoint.callPhone, myThisPoint.callSrc, myThisPoint.callType, myThisPoint.createDate, myThisPoint.depAddr, myThisPoint.depLat, myThisPoint.depLng, myThisPoint.destAddr, myThisPoint.destLat, myThisPoint.destLng, myThisPoint.oprState, myThisPoint.sn, myThisPoint.success, myThisPoint.xiaoFei, myThisPoint.passengerTid, myThisPoint.startTime, myThisPoint.endTime, ackTid
        )
    End Function
    ''' <summary>
    ''' Sets the defaults that the field initialisers leave out: empty strings, zero coordinates, a
    ''' callID of -1, source 未知 and type 及时叫车. startTime and endTime would otherwise be
    ''' DateTime.MinValue and are moved to the current time here. ackVno and netCallState are not
    ''' touched, so ackVno stays Nothing and netCallState keeps the enum's zero value.
    ''' </summary>
    Public Sub New()
        With Me
            .callContent = ""
            ' callDate and createDate already received Now from their field initialisers. These
            ' lines set them again a moment later, when the constructor body runs.
            .callDate = Now()
            .callID = -1
            .callLat = 0
            .callLng = 0
            .callPhone = ""
            .callSrc = EnumAccessDeviceType.未知
            .callType = EnumTaxiCallType.及时叫车
            .createDate = Now()
            .depAddr = ""
            .depLat = 0
            .depLng = 0
            .destAddr = ""
            .xiaoFei = 0
            .destLng = 0
            .destLat = 0
            .companyID = ""
            passengerTid = ""
            startTime = Now()
            endTime = Now()
            .ackTid = ""


        End With
    End Sub


#Region "fields"

    Private netCallStateValue As EnumAppUdpCmd
    Public Property netCallState() As EnumAppUdpCmd
        Get
            Return netCallStateValue
        End Get
        Set(ByVal value As EnumAppUdpCmd)
            netCallStateValue = value
        End Set
    End Property

    Private navDistanceValue As Decimal '行驶里程
    Public Property navDistance() As Decimal
        Get
            Return navDistanceValue
        End Get
        Set(ByVal value As Decimal)
            navDistanceValue = value
        End Set
    End Property

    ''' <summary>
    ''' Set to the moment of construction by the initialiser. The constructor does not set it again.
    ''' </summary>
    Private yuYueDateValue As DateTime = Now '预约时间
    Public Property yuYueDate() As DateTime
        Get
            Return yuYueDateValue
        End Get
        Set(ByVal value As DateTime)
            yuYueDateValue = value
        End Set
    End Property

    Private personCountValue As Integer
    Public Property personCount() As Integer
        Get
            Return personCountValue
        End Get
        Set(ByVal value As Integer)
            personCountValue = value
        End Set
    End Property

    Private companyIDValue As String
    Public Property companyID() As String
        Get
            Return companyIDValue
        End Get
        Set(ByVal value As String)
            companyIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Like yuYueDate, this holds the construction time until a caller assigns a real ack time.
    ''' </summary>
    Private ackDateValue As Date = Now
    Public Property ackDate() As Date
        Get
            Return ackDateValue
        End Get
        Set(ByVal value As Date)
            ackDateValue = value
        End Set
    End Property

    Private isAckedValue As EnumTaxiCallAckResult
    Public Property isAcked() As EnumTaxiCallAckResult
        Get
            Return isAckedValue
        End Get
        Set(ByVal value As EnumTaxiCallAckResult)
            isAckedValue = value
        End Set
    End Property

    Private ackVnoValue As System.String
    Public Property ackVno() As System.String
        Get
            Return ackVnoValue
        End Get
        Set(ByVal value As System.String)
            ackVnoValue = value
        End Set
    End Property


    Private ackTidValue As System.String
    Public Property ackTid() As System.String
        Get
            Return ackTidValue
        End Get
        Set(ByVal value As System.String)
            ackTidValue = value
        End Set
    End Property

    Private oprStateValue As EnumDatabaseOprState
    Public Property oprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    Private successValue As Boolean
    Public Property success() As Boolean
        Get
            Return successValue
        End Get
        Set(ByVal value As Boolean)
            successValue = value
        End Set
    End Property

    Private destLatValue As Double
    Public Property destLat() As Double
        Get
            Return destLatValue
        End Get
        Set(ByVal value As Double)
            destLatValue = value
        End Set
    End Property

    Private destLngValue As Double
    Public Property destLng() As Double
        Get
            Return destLngValue
        End Get
        Set(ByVal value As Double)
            destLngValue = value
        End Set
    End Property

    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property


    Private depAddrValue As System.String
    Public Property depAddr() As System.String
        Get
            Return depAddrValue
        End Get
        Set(ByVal value As System.String)
            depAddrValue = value
        End Set
    End Property

    Private depLngValue As System.Double
    Public Property depLng() As System.Double
        Get
            Return depLngValue
        End Get
        Set(ByVal value As System.Double)
            depLngValue = value
        End Set
    End Property

    Private depLatValue As System.Double
    Public Property depLat() As System.Double
        Get
            Return depLatValue
        End Get
        Set(ByVal value As System.Double)
            depLatValue = value
        End Set
    End Property


    Private destAddrValue As System.String
    Public Property destAddr() As System.String
        Get
            Return destAddrValue
        End Get
        Set(ByVal value As System.String)
            destAddrValue = value
        End Set
    End Property


    Private callPhoneValue As System.String
    Public Property callPhone() As System.String
        Get
            Return callPhoneValue
        End Get
        Set(ByVal value As System.String)
            callPhoneValue = value
        End Set
    End Property

    Private callContentValue As System.String
    Public Property callContent() As System.String
        Get
            Return callContentValue
        End Get
        Set(ByVal value As System.String)
            callContentValue = value
        End Set
    End Property

    Private callTypeValue As EnumTaxiCallType
    Public Property callType() As EnumTaxiCallType
        Get
            Return callTypeValue
        End Get
        Set(ByVal value As EnumTaxiCallType)
            callTypeValue = value
        End Set
    End Property

    Private callDateValue As System.DateTime = Now
    Public Property callDate() As System.DateTime
        Get
            Return callDateValue
        End Get
        Set(ByVal value As System.DateTime)
            callDateValue = value
        End Set
    End Property

    Private createDateValue As System.DateTime = Now
    Public Property createDate() As System.DateTime
        Get
            Return createDateValue
        End Get
        Set(ByVal value As System.DateTime)
            createDateValue = value
        End Set
    End Property

    Private callSrcValue As EnumAccessDeviceType
    Public Property callSrc() As EnumAccessDeviceType
        Get
            Return callSrcValue
        End Get
        Set(ByVal value As EnumAccessDeviceType)
            callSrcValue = value
        End Set
    End Property

    Private callLngValue As System.Double
    Public Property callLng() As System.Double
        Get
            Return callLngValue
        End Get
        Set(ByVal value As System.Double)
            callLngValue = value
        End Set
    End Property

    Private callLatValue As System.Double
    Public Property callLat() As System.Double
        Get
            Return callLatValue
        End Get
        Set(ByVal value As System.Double)
            callLatValue = value
        End Set
    End Property

    Private xiaoFeiValue As System.Double
    Public Property xiaoFei() As System.Double
        Get
            Return xiaoFeiValue
        End Get
        Set(ByVal value As System.Double)
            xiaoFeiValue = value
        End Set
    End Property

    Private callIDValue As System.Int32
    Public Property callID() As System.Int32
        Get
            Return callIDValue
        End Get
        Set(ByVal value As System.Int32)
            callIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Hashtable.Synchronized makes each single read or write on the table thread-safe. Keys are
    ''' boxed UShort values, and Hashtable compares keys with Equals. A boxed UShort 5 does not
    ''' equal a boxed Integer 5, so every access must pass a UShort, as the three methods below do.
    ''' </summary>
    Private DriverListSendedToHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Both branches store tidList, so any list saved earlier for callIndex is replaced rather than
    ''' merged. The caller's list object itself is kept, so changes the caller makes later are
    ''' visible through GetTidListSendCalInfoToDriver.
    ''' </summary>
    Public Sub SaveDriverListSendedTo(ByVal callIndex As UShort, ByVal tidList As List(Of String))
        Dim myList = CType(DriverListSendedToHash(callIndex), List(Of String))

        If myList Is Nothing Then
            DriverListSendedToHash(callIndex) = tidList
        Else
            DriverListSendedToHash(callIndex) = tidList
        End If

    End Sub

    ''' <summary>
    ''' Removes one tid from the list saved for callIndex, working on that list in place. An unknown
    ''' callIndex, or a tid not in the list, leaves everything as it was. If the tid appears twice,
    ''' List.Remove drops only the first occurrence.
    ''' </summary>
    Public Sub RemoveSendCallInfoToDriver(ByVal tid As String, ByVal callIndex As UShort)

        Dim myList = CType(DriverListSendedToHash(callIndex), List(Of String))

        If myList IsNot Nothing Then

            myList.Remove(tid)
            ' The removal has already changed the shared list object, so writing it back leaves
            ' the table entry pointing at the same list.
            DriverListSendedToHash(callIndex) = myList

        End If

    End Sub
    ''' <summary>
    ''' Returns the stored list itself, or Nothing when nothing was saved for callIndex, so callers
    ''' must test for Nothing. Removing items from the returned list changes the saved one.
    ''' </summary>
    Public Function GetTidListSendCalInfoToDriver(ByVal callIndex As UShort) As List(Of String)

        Return CType(DriverListSendedToHash(callIndex), List(Of String))

    End Function

    Private ackLockedObject As New Object

    ''' <summary>
    ''' Only this path takes ackLockedObject. Reads and writes through the isAcked property skip the
    ''' lock, so it orders SetAcked calls only among themselves.
    ''' </summary>
    Public Sub SetAcked(ByVal value As EnumTaxiCallAckResult)
        SyncLock ackLockedObject
            isAcked = value
        End SyncLock
    End Sub


    ''' <summary>
    ''' New DateTime gives DateTime.MinValue, which the constructor replaces with Now.
    ''' </summary>
    Private endTimeValue As New DateTime
    Public Property endTime() As DateTime
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As DateTime)
            endTimeValue = value
        End Set
    End Property


    Private startTimeValue As New DateTime
    Public Property startTime() As DateTime
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As DateTime)
            startTimeValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The constructor sets this to empty text, and ToString prints it as passengerTid.
    ''' </summary>
    Private passengerTidValue As String

    Public Property passengerTid As String
        Get
            Return passengerTidValue
        End Get
        Set(value As String)
            passengerTidValue = value
        End Set
    End Property
End Class
End Namespace
