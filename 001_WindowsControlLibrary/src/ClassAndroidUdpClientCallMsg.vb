''' <summary>
''' Holds one taxi call request as it passes between server and phone clients: passenger, departure
''' and destination positions, call timing, the acknowledging driver, and which driver terminals
''' each push of the call reached. Binary serialization goes through ISerializable: GetObjectData
''' writes each field under a fixed key, storing enums as single bytes, and the protected
''' constructor reads the same keys back and casts the bytes to the enums, so a field added on one
''' side needs the same key on the other. Per-push driver lists live in a private table keyed by the
''' push index as text, filled by SaveDriverListSendedTo, trimmed by RemoveSendCallInfoToDriver and
''' read by GetTidListSendCalInfoToDriver. ClassSimplePosition, in the same file, carries a compact
''' vehicle position and converts to and from ClassSendMsg.
''' </summary>
<Serializable()> Public Class ClassAndroidUdpClientCallMsg : Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Deserialization constructor: every entry is read by the exact key GetObjectData writes, so a
    ''' key that is missing or renamed makes GetValue throw and the object cannot be rebuilt.
    ''' Property initializers such as yuYueDate = Now run first and are then overwritten here.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)

        If (info Is Nothing) Then

            Throw New System.ArgumentNullException("info")

        End If

        ackDate = CType(info.GetValue("ackDate", GetType(System.DateTime)), System.DateTime)
        ackLockedObject = info.GetValue("ackLockedObject", GetType(Object))
        ackTid = CStr(info.GetValue("ackTid", GetType(String)))
        ackVno = CStr(info.GetValue("ackVno", GetType(String)))
        callContent = CStr(info.GetValue("callContent", GetType(String)))
        callDate = CType(info.GetValue("callDate", GetType(System.DateTime)), System.DateTime)
        callID = CInt(info.GetValue("callID", GetType(Integer)))
        callLat = CDbl(info.GetValue("callLat", GetType(Double)))
        callLng = CDbl(info.GetValue("callLng", GetType(Double)))
        callPhone = CStr(info.GetValue("callPhone", GetType(String)))
        ' Enum fields arrive as Byte because GetObjectData wrote them with CByte, so they are read
        ' as Byte and cast back to their enum types.
        callSrc = CType(CByte(info.GetValue("callSrc", GetType(Byte))), EnumAccessDeviceType)
        callType = CType(CByte(info.GetValue("callType", GetType(Byte))), EnumTaxiCallType)
        companyID = CStr(info.GetValue("companyID", GetType(String)))
        createDate = CType(info.GetValue("createDate", GetType(System.DateTime)), System.DateTime)
        depAddr = CStr(info.GetValue("depAddr", GetType(String)))
        depLat = CDbl(info.GetValue("depLat", GetType(Double)))
        depLng = CDbl(info.GetValue("depLng", GetType(Double)))
        destAddr = CStr(info.GetValue("destAddr", GetType(String)))
        destLat = CDbl(info.GetValue("destLat", GetType(Double)))
        destLng = CDbl(info.GetValue("destLng", GetType(Double)))
        DriverListSendedToHash = CType(info.GetValue("DriverListSendedToHash", GetType(Hashtable)), CommonDll.ClassHashtableHelper(Of List(Of String)))
        endTime = CType(info.GetValue("endTime", GetType(System.DateTime)), System.DateTime)
        isAcked = CType(CByte(info.GetValue("isAcked", GetType(Byte))), Voice.EnumTaxiCallAckResult)
        navDistance = CDec(info.GetValue("navDistance", GetType(Decimal)))
        netCallState = CType(CByte(info.GetValue("netCallState", GetType(Byte))), EnumAppUdpCmd)
        oprState = CType(CByte(info.GetValue("oprState", GetType(Byte))), EnumDatabaseOprState)
        passengerTid = CStr(info.GetValue("passengerTid", GetType(String)))
        personCount = CInt(info.GetValue("personCount", GetType(Integer)))
        sn = CInt(info.GetValue("sn", GetType(Integer)))
        startTime = CType(info.GetValue("startTime", GetType(System.DateTime)), System.DateTime)
        success = CBool(info.GetValue("success", GetType(Boolean)))
        xiaoFei = CDbl(info.GetValue("xiaoFei", GetType(Double)))
        yuYueDate = CType(info.GetValue("yuYueDate", GetType(System.DateTime)), System.DateTime)
    End Sub

    ''' <summary>
    ''' Writes each public property plus the two private fields, DriverListSendedToHash and
    ''' ackLockedObject, under the key names the protected constructor expects. The LinkDemand
    ''' limits direct callers to code holding the serialization-formatter permission.
    ''' </summary>
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext) _
                        Implements System.Runtime.Serialization.ISerializable.GetObjectData
        If (info Is Nothing) Then

            Throw New System.ArgumentNullException("info")

        End If
        info.AddValue("ackDate", ackDate)
        info.AddValue("ackLockedObject", ackLockedObject)
        info.AddValue("ackTid", ackTid)
        info.AddValue("ackVno", ackVno)
        info.AddValue("callContent", callContent)
        info.AddValue("callDate", callDate)
        info.AddValue("callID", callID)
        info.AddValue("callLat", callLat)
        info.AddValue("callLng", callLng)
        info.AddValue("callPhone", callPhone)
        ' CByte throws OverflowException for an enum value outside 0 to 255, so every enum stored
        ' this way must stay in that range for the call to serialize.
        info.AddValue("callSrc", CByte(callSrc))
        info.AddValue("callType", CByte(callType))
        info.AddValue("companyID", companyID)
        info.AddValue("createDate", createDate)
        info.AddValue("depAddr", depAddr)
        info.AddValue("depLat", depLat)
        info.AddValue("depLng", depLng)
        info.AddValue("destAddr", destAddr)
        info.AddValue("destLat", destLat)
        info.AddValue("destLng", destLng)
        ' The driver-list table is added as a single entry under its own key, so the per-push
        ' lists are serialized with the call.
        info.AddValue("DriverListSendedToHash", DriverListSendedToHash)
        info.AddValue("endTime", endTime)
        info.AddValue("isAcked", CByte(isAcked))
        info.AddValue("navDistance", navDistance)
        info.AddValue("netCallState", CByte(netCallState))
        info.AddValue("oprState", CByte(oprState))
        info.AddValue("passengerTid", passengerTid)
        info.AddValue("personCount", personCount)
        info.AddValue("sn", sn)
        info.AddValue("startTime", startTime)
        info.AddValue("success", success)
        info.AddValue("xiaoFei", xiaoFei)
        info.AddValue("yuYueDate", yuYueDate)
    End Sub

    ''' <summary>
    ''' Builds a one-line diagnostic string from placeholders {0} to {22}, whose order must match
    ''' the argument list. companyID, navDistance, personCount, yuYueDate, isAcked, ackVno and the
    ''' driver lists are not shown.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("callContent:{0}, callDate:{1}, callID:{2}, " & _
                             "callLat:{3}, callLng:{4}, callPhone:{5}, callSrc:{6}, " & _
                             "callType:{7}, createDate:{8}, depAddr:{9}, depLat:{10}, " & _
                             "depLng:{11}, destAddr:{12}, destLat:{13}, destLng:{14}, oprState:{15}, sn:{16}, success:{17}, xiaoFei:{18},passengerTid:{19}, startTime:{20}, endTime:{21},ackTid:{22}", _
                             Me.callContent, Me.callDate, Me.callID, _
                             Me.callLat, Me.callLng, Me.callPhone, Me.callSrc, _
                             Me.callType, Me.createDate, Me.depAddr, Me.depLat, _
                             Me.depLng, Me.destAddr, Me.destLat, Me.destLng, _
                             Me.oprState, Me.sn, Me.success, Me.xiaoFei, Me.passengerTid, Me.startTime, Me.endTime, Me.ackTid)
    End Function

    ''' <summary>
    ''' Gives every field a known start: callID and sn are -1, coordinates and counts 0, strings
    ''' empty, and the acknowledgement result the unknown/failed member. These assignments run after
    ''' the property initializers, so endTime and startTime end up as the current time rather than
    ''' the Nothing their declarations give.
    ''' </summary>
    Public Sub New()
        ackDate = Now
        ackLockedObject = New Object
        ackTid = ""
        ackVno = ""
        callContent = ""
        callDate = Now
        callID = -1
        callLat = 0
        callLng = 0
        callPhone = ""
        callSrc = EnumAccessDeviceType.未知
        callType = EnumTaxiCallType.及时叫车
        companyID = ""
        createDate = Now
        depAddr = ""
        depLat = 0
        depLng = 0
        destAddr = ""
        destLat = 0
        destLng = 0
        DriverListSendedToHash = New CommonDll.ClassHashtableHelper(Of List(Of String))
        endTime = Now
        isAcked = Voice.EnumTaxiCallAckResult.未知_失败
        navDistance = 0D
        netCallState = EnumAppUdpCmd.心跳
        oprState = EnumDatabaseOprState.更新
        passengerTid = ""
        personCount = 0
        sn = -1
        startTime = Now
        success = False
        xiaoFei = 0
        yuYueDate = Now
    End Sub

    Public Property netCallState As EnumAppUdpCmd
    Public Property navDistance As Decimal
    Public Property yuYueDate As DateTime = Now
    Public Property personCount As Integer
    Public Property companyID As String

    ''' <summary>
    ''' 播放叫车的时间
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ackDate As DateTime = Now

    ''' <summary>
    ''' 司机是否确认了系统呼叫
    ''' </summary>
    ''' <remarks></remarks>
    Public Property isAcked As Voice.EnumTaxiCallAckResult

    ''' <summary>
    ''' 确认叫车信息的车牌号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ackVno As String = ""

    ''' <summary>
    ''' 确认叫车的司机终端ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ackTid As String

    Public Property oprState As EnumDatabaseOprState

    ''' <summary>
    ''' 是否叫车成功
    ''' </summary>
    ''' <remarks></remarks>
    Public Property success As Boolean

    ''' <summary>
    ''' 目的地纬度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property destLat As Double

    ''' <summary>
    ''' 目的地经度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property destLng As Double

    ''' <summary>
    ''' 编号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property sn As Integer

    ''' <summary>
    ''' 出发地地名
    ''' </summary>
    ''' <remarks></remarks>
    Public Property depAddr As String

    ''' <summary>
    ''' 出发地经度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property depLng As Double

    ''' <summary>
    ''' 出发地纬度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property depLat As Double

    ''' <summary>
    ''' 目的地地名
    ''' </summary>
    ''' <remarks></remarks>
    Public Property destAddr As String

    ''' <summary>
    ''' 乘客电话
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callPhone As String

    ''' <summary>
    ''' 叫车内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callContent As String

    ''' <summary>
    ''' 叫车类型：即时|预约
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callType As EnumTaxiCallType

    ''' <summary>
    ''' 计划叫车时间
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callDate As DateTime = Now

    ''' <summary>
    ''' 数据库中的创建时间
    ''' </summary>
    ''' <remarks></remarks>
    Public Property createDate As DateTime = Now

    ''' <summary>
    ''' 叫车来源类型，业务员、APP等
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callSrc As EnumAccessDeviceType

    ''' <summary>
    ''' 乘客位置，经度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callLng As Double

    ''' <summary>
    ''' 乘客位置，纬度
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callLat As Double

    ''' <summary>
    ''' 乘客设置的消费
    ''' </summary>
    ''' <remarks></remarks>
    Public Property xiaoFei As Double

    ''' <summary>
    ''' 编号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property callID As Integer

    ''' <summary>
    ''' Maps a push index, written as decimal text, to the list of driver terminal IDs the call was
    ''' sent to in that push. It is created here, created again by the parameterless constructor,
    ''' and replaced by the deserialization constructor.
    ''' </summary>
    Private DriverListSendedToHash As New CommonDll.ClassHashtableHelper(Of List(Of String))

    ''' <summary>
    ''' 保存推送过的驾驶员列表
    ''' </summary>
    ''' <param name="callIndex"></param>
    ''' <param name="tidList"></param>
    ''' <remarks></remarks>
    Public Sub SaveDriverListSendedTo(ByVal callIndex As UInt16, ByVal tidList As List(Of String))

        ' The key is callIndex as text, so callIndex 3 becomes "3". The remove and lookup methods
        ' use the same conversion, so all three agree on keys.
        DriverListSendedToHash.Add(CStr(callIndex), tidList, 0)

    End Sub

    ''' <summary>
    ''' 从推送列表中删除指定的驾驶员
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="callIndex"></param>
    ''' <remarks></remarks>
    Public Sub RemoveSendCallInfoToDriver(ByVal tid As String, ByVal callIndex As UInt16)

        ' When no list was saved for this push index, the method changes nothing.
        Dim doVar = DriverListSendedToHash.GetValue(CStr(callIndex))

        If Not IsNothing(doVar) Then
            ' List.Remove drops only the first matching terminal ID and does nothing if tid is
            ' absent. The list is then stored again under the same key.
            doVar.Remove(tid)
            DriverListSendedToHash.Add(CStr(callIndex), doVar, 0)
        End If

    End Sub

    ''' <summary>
    ''' 获取推送叫车信息的司机列表,可能会返回Nothing
    ''' </summary>
    ''' <param name="callIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTidListSendCalInfoToDriver(ByVal callIndex As UInt16) As List(Of String)

        ' Uses the same decimal-text key as SaveDriverListSendedTo, so a list saved for index 3 is
        ' found only by passing 3 here.
        Return DriverListSendedToHash.GetValue(CStr(callIndex))

    End Function

    ''' <summary>
    ''' The lock object for SetAcked. It is also written and read back by the serialization members.
    ''' </summary>
    Private ackLockedObject = New Object

    ''' <summary>
    ''' 设置司机回应情况，应该一锁定，防止线程冲突
    ''' </summary>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Public Sub SetAcked(ByVal b As Voice.EnumTaxiCallAckResult)

        ' The lock only orders SetAcked calls against each other. Assigning isAcked through its
        ' property takes no lock.
        SyncLock ackLockedObject
            Me.isAcked = b
        End SyncLock

    End Sub

    ''' <summary>
    ''' 结束时间
    ''' </summary>
    ''' <remarks></remarks>
    Public Property endTime As Date = Nothing

    ''' <summary>
    ''' 开始时间
    ''' </summary>
    ''' <remarks></remarks>
    Public Property startTime As DateTime = Nothing

    ''' <summary>
    ''' 乘客终端id，也就是手机id
    ''' </summary>
    ''' <remarks></remarks>
    Public Property passengerTid As String

End Class


''' <summary>
''' 传递简单的位置信息，用于网络传输计算小汽车方位时降低传送的数据量
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ClassSimplePosition
    ''' <summary>
    ''' bdLat and bdLng are copied to and from ClassSendMsg unchanged. Unlike lat and lng, they are
    ''' never rounded or passed through CorrectLngLat.
    ''' </summary>
    Public Property bdLat As Decimal
    Public Property bdLng As Decimal
    Public Property vt As EnumGBVehicleType
    ''' <summary>
    ''' 这是辆车的位置，传给手机端估算小汽车拨杆
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="dis")>
    Public Property dis As Decimal

    ''' <summary>
    ''' 车辆是否在线
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="online")>
    Public Property online As Boolean

    ''' <summary>
    ''' 超市用到
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="compId")>
    Public Property compId As String = ""

    ''' <summary>
    ''' GPS定位时间
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="dt")>
    Public Property dt As Date = Now

    ''' <summary>
    ''' 是否是有效的gps数据
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="isValid")>
    Public Property isValid As CommonDll.EnumIsValideGps

    ''' <summary>
    ''' 载客状态
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="loadOn")>
    Public Property loadOn As CommonDll.EnumLoadOnState

    ''' <summary>
    ''' 行驶方向
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="angle")>
    Public Property angle As Int16

    ''' <summary>
    ''' GPS定位时瞬时速度
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="spd")>
    Public Property spd As Int16

    ''' <summary>
    ''' Keeps the full-precision latitude. The lat getter rounds it, so XML output, FromSendMsg and
    ''' ToSendMsg all see the rounded value.
    ''' </summary>
    Private latValue As Double

    <System.Xml.Serialization.XmlElement(ElementName:="lat")>
    Public Property lat As Double
        Get
            ' Rounds to five decimal places. For 30.1234567, scaling gives 3012345.67, CLng rounds
            ' that to 3012346 (to even on an exact .5), the integer division by 1 leaves it
            ' unchanged, and dividing by 100000 gives 30.12346. CLng throws OverflowException if
            ' the scaled value leaves the Long range.
            Return (CLng(latValue * 100000) \ 1) / 100000
        End Get
        Set(value As Double)
            latValue = value
        End Set
    End Property

    Private lngValue As Double

    <System.Xml.Serialization.XmlElement(ElementName:="lng")>
    Public Property lng As Double
        Get
            ' Uses the same five-decimal rounding as lat. For 120.000004, scaling gives
            ' 12000000.4, CLng gives 12000000, and the result is 120.
            Return (CLng(lngValue * 100000) \ 1) / 100000
        End Get
        Set(value As Double)
            lngValue = value
        End Set
    End Property

    ''' <summary>
    ''' 车辆编号
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="vsn")>
    Public Property vsn As Int32

    ''' <summary>
    ''' 司机编号
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="tid")>
    Public Property tid As String = ""

    ''' <summary>
    ''' 车牌号码
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement(ElementName:="vno")>
    Public Property vno As String = ""

    ''' <summary>
    ''' 从SendMsg进行传值，于服务器上
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromSendMsg(ByVal sm As ClassSendMsg) As Boolean
        ' lat and lng are set through their setters and then read back through the rounding
        ' getters, so CorrectLngLat receives five-decimal values.
        Me.lat = sm.MyRecLatitude
        Me.lng = sm.MyRecLongtitude
        Me.tid = sm.MyTerminalID
        Me.vno = sm.Vno
        Me.vsn = sm.vehicleSn
        Me.spd = sm.MyRecSpeed
        Me.angle = sm.MyRecAngel
        Me.isValid = sm.IsValideGpsInfo
        Me.loadOn = sm.IsLoadOn
        Me.dt = sm.MyRecDate
        Me.dis = sm.Distance
        Me.online = sm.isOnline
        Me.bdLat = sm.bdLat
        Me.bdLng = sm.bdLng

        ' The rounded values are copied into locals and passed to CorrectLngLat with its first
        ' optional argument omitted, longitude before latitude. Whatever the locals hold
        ' afterwards is written back as lat and lng.
        Dim lngv = Me.lng
        Dim latV = Me.lat
        NetLibrary.Mapx.ModuleMapx.CorrectLngLat(, lngv, latV)
        Me.lat = latV
        Me.lng = lngv

        ' Always returns True. A null sm raises NullReferenceException on the first assignment
        ' instead.
        Return True
    End Function

    ''' <summary>
    ''' Builds a new ClassSendMsg from this position, tagged with the RecIntervalPosition protocol
    ''' number. lat and lng go out already rounded to five decimals, and compId is not carried over.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Dim ret As New ClassSendMsg

        ret.Vno = Me.vno
        ret.vehicleSn = Me.vsn
        ret.MyTerminalID = Me.tid
        ret.MyRecLongtitude = Me.lng
        ret.MyRecLatitude = Me.lat
        ret.MyRecSpeed = Me.spd
        ret.MyRecAngel = Me.angle
        ret.IsValideGpsInfo = Me.isValid
        ret.IsLoadOn = Me.loadOn
        ret.MyRecDate = Me.dt
        ret.MyProtocolNo = AckInfo.RecIntervalPosition
        ret.Distance = Me.dis
        ret.isOnline = Me.online
        ret.bdLat = Me.bdLat
        ret.bdLng = Me.bdLng

        Return ret
    End Function

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to build this type for its
    ''' XmlElement-mapped properties, and this one provides it.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
