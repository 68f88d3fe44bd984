' Converts a vehicle position status word between a packed bit field and a set of per-flag enum
' properties. FromLong picks a bit layout by protocol type and hands the flag to FromLongJt808 or
' FromLongGB905. Those methods read bits from position 0 upward into the properties.
' GetPositionStatus does the reverse, always packing the properties into a UInt32 using the JT808
' positions, while ToString and ToStringTrace render the same properties as text. The properties
' are the only shared state, so a decode overwrites just the flags its layout contains and keeps
' the rest from earlier calls. Each method catches and logs its own exceptions and then returns
' False, a partial value or an empty string instead of throwing.
Imports CommonDll
Namespace GBPlatform
Public Class ClassGBPositionStatus
    ''' <summary>
    ''' 对讲状态
    ''' </summary>
    Private 对讲状态Value As EnumGBVoiceOpenStatus
    ''' <summary>
    ''' Filled from bit 31 by FromLongJt808 and written back to bit 31 by GetPositionStatus.
    ''' </summary>
    Public Property 对讲状态() As EnumGBVoiceOpenStatus
        Get
            Return 对讲状态Value
        End Get
        Set(Value As EnumGBVoiceOpenStatus)
            对讲状态Value = Value
        End Set
    End Property
    ''' <summary>
    ''' 拼车模式
    ''' </summary>
    Private 拼车模式Value As EnumGBVoiceOpenStatus

    ''' <summary>
    ''' Filled from bit 30 by FromLongJt808 only; GetPositionStatus does not pack it, so it does not
    ''' survive an encode and decode round trip.
    ''' </summary>
    Public Property 拼车模式() As EnumGBVoiceOpenStatus
        Get
            Return 拼车模式Value
        End Get
        Set(Value As EnumGBVoiceOpenStatus)
            拼车模式Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the decoder's own True or False result, so False means either an unhandled protocol
    ''' type or a decode that threw.
    ''' </summary>
    Public Function FromLong(pssFlag As Long, is24BitLoadOn As Boolean, gbProtocolType As EnumGbProtocolType) As Boolean
        Try
            Select Case gbProtocolType
                Case EnumGbProtocolType.jt808
                    Return FromLongJt808(pssFlag, is24BitLoadOn)
                Case EnumGbProtocolType.gb905
                    Return FromLongGB905(pssFlag, is24BitLoadOn)
                ' Any other protocol type leaves the Select without returning, so the call falls
                ' to the final False and no property is touched.
                Case Else
            End Select

        Catch ex As Exception
            ' Failures in the dispatch are logged under the tag GetPositionStatus, not FromLong.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPositionStatus")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the GB905 layout: bit 0 positioning, 1 latitude, 2 longitude, 3 operating state, 4 to
    ''' 7 unused, 8 ACC, 9 load, 10 oil circuit, 11 electric circuit, 12 door lock. For example, a
    ''' flag of 257 (bits 0 and 8) sets 定位状态 and ACC状态 to 1, leaves the other decoded flags at 0 and
    ''' sets the load to 空载.
    ''' </summary>
    Public Function FromLongGB905(pssFlag As Long, is24BitLoadOn As Boolean) As Boolean
        Try
            Dim index As Integer = 0

            ' Shift binds tighter than And, so each read is (flag >> index) And 1, giving 0 or 1,
            ' which is stored in the enum property by its numeric value.
            Me.定位状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.纬向 = CByte(pssFlag >> index And 1)
            index += 1

            Me.经向 = CByte(pssFlag >> index And 1)
            index += 1

            Me.运营状态 = CByte(pssFlag >> index And 1)
            index += 1

            ' Bits 4 through 7 are stepped over unread.
            index += 1
            index += 1
            index += 1
            index += 1
            Me.ACC状态 = CByte(pssFlag >> index And 1)
            index += 1
            ' This layout has one load bit: 0 maps to 空载 and 1 to 超载.
            Dim loadOn As Byte = CByte(pssFlag >> index And 1)
            Select Case loadOn
                Case 0
                    LoadOnStatus = EnumLoadOnState.空载
                Case 1
                    LoadOnStatus = EnumLoadOnState.超载
            End Select
            index += 1


            Me.油路状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.电路状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.车门锁状态 = CByte(pssFlag >> index And 1)
            index += 1
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FromLongGB905")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads the JT808 layout: bits 0 to 5 are ACC, positioning, latitude, longitude, operating
    ''' state and encryption, 8 and 9 the load code, 10 to 12 oil, circuit and door lock, 13 to 17
    ''' the five doors, 18 to 21 the four satellite systems, then optional bit 24 and bits 30 and
    ''' 31. For example, 259 (bits 0, 1 and 8) gives ACC 1, positioning 1 and 半载.
    ''' </summary>
    Public Function FromLongJt808(pssFlag As Long, is24BitLoadOn As Boolean) As Boolean
        Try
            Dim index As Integer = 0

            Me.ACC状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.定位状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.纬向 = CByte(pssFlag >> index And 1)
            index += 1

            Me.经向 = CByte(pssFlag >> index And 1)
            index += 1

            Me.运营状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.经纬度加密状态 = CByte(pssFlag >> index And 1)
            index += 1

            ' Bits 6 and 7 are not read.
            index += 1
            index += 1
            ' Bits 8 and 9 form a two-bit code, low bit first: bit 8 alone gives 1 (半载), bit 9
            ' alone gives 2 (重载) and both give 3 (超载), so the sum never exceeds 3.
            Dim loadOn As Byte = CByte(pssFlag >> index And 1)
            index += 1
            loadOn += (pssFlag >> index And 1) * 2
            index += 1
            Select Case loadOn
                Case 0
                    LoadOnStatus = EnumLoadOnState.空载
                Case 1
                    LoadOnStatus = EnumLoadOnState.半载
                Case 2
                    LoadOnStatus = EnumLoadOnState.重载
                Case 3
                    LoadOnStatus = EnumLoadOnState.超载
                Case 4
                    LoadOnStatus = EnumLoadOnState.满载
                Case 5
                    LoadOnStatus = EnumLoadOnState.装载
            End Select

            ' Index is now 10, after the two load bits.
            Me.油路状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.电路状态 = CByte(pssFlag >> index And 1)
            index += 1

            Me.车门锁状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.前门状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.中门状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.后门状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.驾驶室门状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.自定义门状态 = CByte(pssFlag >> index And 1)
            index += 1
            Me.GpsStatus = CByte(pssFlag >> index And 1)
            index += 1
            Me.BdGpsStatus = CByte(pssFlag >> index And 1)
            index += 1
            Me.GLONASSStatus = CByte(pssFlag >> index And 1)
            index += 1
            Me.GalileoStatus = CByte(pssFlag >> index And 1)
            index += 1

            ' Bits 22 and 23 are not read; index jumps straight to 24.
            index = 24
            ' When the caller asks for the 24-bit load flag, bit 24 replaces the two-bit result,
            ' so LoadOnStatus becomes the member whose value is 0 or 1.
            If is24BitLoadOn = True Then
                LoadOnStatus = CByte(pssFlag >> index And 1)
            End If

            ' Bits 25 to 29 are not read.
            index = 30
            Me.拼车模式 = CByte(pssFlag >> index And 1)
            index = 31
            Me.对讲状态 = CByte(pssFlag >> index And 1)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FromLongJt808")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Packs the JT808 layout whatever protocol the properties came from, so values decoded by
    ''' FromLongGB905 land at JT808 positions. Each term is value times 2 ^ index, which is computed
    ''' as a Double and converted back to Long by the addition. For example, ACC 1, positioning 1
    ''' and 半载 give 1 + 2 + 256 = 259.
    ''' </summary>
    Public Function GetPositionStatus() As UInt32
        Dim pssFlag As Long = 0
        Try
            Dim index As Integer = 0

            pssFlag += Me.ACC状态 * 2 ^ index
            index += 1
            pssFlag += Me.定位状态 * 2 ^ index
            index += 1
            pssFlag += Me.纬向 * 2 ^ index
            index += 1
            pssFlag += Me.经向 * 2 ^ index
            index += 1
            pssFlag += Me.运营状态 * 2 ^ index
            index += 1

            pssFlag += Me.经纬度加密状态 * 2 ^ index
            index += 1
            ' Bits 6 and 7 stay zero.
            index += 1
            index += 1

            ' Only 半载 writes a bit: it adds 256 for bit 8 and leaves bit 9 clear. Every other load
            ' state adds nothing and just moves index past bits 8 and 9.
            Select Case LoadOnStatus
                Case EnumLoadOnState.未知, EnumLoadOnState.空载, EnumLoadOnState.重载
                    index += 2
                Case EnumLoadOnState.半载
                    pssFlag += 1 * 2 ^ index
                    index += 1
                    pssFlag += 0 * 2 ^ index
                    index += 1
                Case Else
                    index += 2
            End Select

            ' Index is 10 here in every branch, so the following flags keep the same positions
            ' that FromLongJt808 reads.
            pssFlag += Me.油路状态 * 2 ^ index
            index += 1

            pssFlag += Me.电路状态 * 2 ^ index
            index += 1

            pssFlag += Me.车门锁状态 * 2 ^ index
            index += 1

            pssFlag += Me.前门状态 * 2 ^ index
            index += 1
            pssFlag += Me.中门状态 * 2 ^ index
            index += 1
            pssFlag += Me.后门状态 * 2 ^ index
            index += 1
            pssFlag += Me.驾驶室门状态 * 2 ^ index
            index += 1
            pssFlag += Me.自定义门状态 * 2 ^ index
            index += 1
            pssFlag += Me.GpsStatus * 2 ^ index
            index += 1
            pssFlag += Me.BdGpsStatus * 2 ^ index
            index += 1
            pssFlag += Me.GLONASSStatus * 2 ^ index
            index += 1
            pssFlag += Me.GalileoStatus * 2 ^ index
            index += 1


            ' Bits 22 to 30 stay zero. Bit 31 adds 2147483648 when 对讲状态 is 1, which still fits the
            ' UInt32 result.
            index = 31
            pssFlag += Me.对讲状态 * 2 ^ index


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPositionStatus1")
        End Try
        ' The return sits outside the Try, so after an exception the caller receives the bits
        ' accumulated so far rather than zero.
        Return pssFlag
    End Function

#Region "车辆信息属性"

    Private ACC状态Value As EnumGBACCStatus
    Public Property ACC状态() As EnumGBACCStatus
        Get
            Return ACC状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            ACC状态Value = Value
        End Set
    End Property

    Private 定位状态Value As EnumGBPosStatus
    Public Property 定位状态() As EnumGBPosStatus
        Get
            Return 定位状态Value
        End Get
        Set(Value As EnumGBPosStatus)
            定位状态Value = Value
        End Set
    End Property

    Private 纬向Value As EnumGBWeiduStatus
    Public Property 纬向() As EnumGBWeiduStatus
        Get
            Return 纬向Value
        End Get
        Set(Value As EnumGBWeiduStatus)
            纬向Value = Value
        End Set
    End Property

    Private 经向Value As EnumGBJingDuStatus
    Public Property 经向() As EnumGBJingDuStatus
        Get
            Return 经向Value
        End Get
        Set(Value As EnumGBJingDuStatus)
            经向Value = Value
        End Set
    End Property

    Private 运营状态Value As EnumGBYunYingStatus
    Public Property 运营状态() As EnumGBYunYingStatus
        Get
            Return 运营状态Value
        End Get
        Set(Value As EnumGBYunYingStatus)
            运营状态Value = Value
        End Set
    End Property

    Private 经纬度加密状态Value As EnumGBJingWeiEncryptStatus
    Public Property 经纬度加密状态() As EnumGBJingWeiEncryptStatus
        Get
            Return 经纬度加密状态Value
        End Get
        Set(Value As EnumGBJingWeiEncryptStatus)
            经纬度加密状态Value = Value
        End Set
    End Property

    Private 油路状态Value As EnumGBYouLuStatus
    Public Property 油路状态() As EnumGBYouLuStatus
        Get
            Return 油路状态Value
        End Get
        Set(Value As EnumGBYouLuStatus)
            油路状态Value = Value
        End Set
    End Property

    Private 电路状态Value As EnumGBDianLuStatus
    Public Property 电路状态() As EnumGBDianLuStatus
        Get
            Return 电路状态Value
        End Get
        Set(Value As EnumGBDianLuStatus)
            电路状态Value = Value
        End Set
    End Property

    ''' <summary>
    ''' This field backs 车门锁状态 despite its shorter name.
    ''' </summary>
    Private 车门状态Value As EnumGBDoorLockStatus
    Public Property 车门锁状态() As EnumGBDoorLockStatus
        Get
            Return 车门状态Value
        End Get
        Set(Value As EnumGBDoorLockStatus)
            车门状态Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The door and satellite flags share EnumGBACCStatus as their type and hold the 0 or 1 read
    ''' from their own bit.
    ''' </summary>
    Private 前门状态Value As EnumGBACCStatus
    Public Property 前门状态() As EnumGBACCStatus
        Get
            Return 前门状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            前门状态Value = Value
        End Set
    End Property

    Private 中门状态Value As EnumGBACCStatus
    Public Property 中门状态() As EnumGBACCStatus
        Get
            Return 中门状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            中门状态Value = Value
        End Set
    End Property
    Private 后门状态Value As EnumGBACCStatus
    Public Property 后门状态() As EnumGBACCStatus
        Get
            Return 后门状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            后门状态Value = Value
        End Set
    End Property
    Private 驾驶室门状态Value As EnumGBACCStatus
    Public Property 驾驶室门状态() As EnumGBACCStatus
        Get
            Return 驾驶室门状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            驾驶室门状态Value = Value
        End Set
    End Property
    Private 自定义门状态Value As EnumGBACCStatus
    Public Property 自定义门状态() As EnumGBACCStatus
        Get
            Return 自定义门状态Value
        End Get
        Set(Value As EnumGBACCStatus)
            自定义门状态Value = Value
        End Set
    End Property
    Private gpsStatusValue As EnumGBACCStatus
    Public Property GpsStatus() As EnumGBACCStatus
        Get
            Return gpsStatusValue
        End Get
        Set(Value As EnumGBACCStatus)
            gpsStatusValue = Value
        End Set
    End Property
    Private bdGpsStatusValue As EnumGBACCStatus
    Public Property BdGpsStatus() As EnumGBACCStatus
        Get
            Return bdGpsStatusValue
        End Get
        Set(Value As EnumGBACCStatus)
            bdGpsStatusValue = Value
        End Set
    End Property

    Private GLONASSStatusValue As EnumGBACCStatus
    Public Property GLONASSStatus() As EnumGBACCStatus
        Get
            Return GLONASSStatusValue
        End Get
        Set(Value As EnumGBACCStatus)
            GLONASSStatusValue = Value
        End Set
    End Property

    Private GalileoStatusValue As EnumGBACCStatus
    Public Property GalileoStatus() As EnumGBACCStatus
        Get
            Return GalileoStatusValue
        End Get
        Set(Value As EnumGBACCStatus)
            GalileoStatusValue = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Set by both decoders, from one bit in GB905 and from two bits or bit 24 in JT808.
    ''' GetPositionStatus reads it only to decide bit 8.
    ''' </summary>
    Private loadOnStatusValue As EnumLoadOnState
    Public Property LoadOnStatus() As EnumLoadOnState
        Get
            Return loadOnStatusValue
        End Get
        Set(Value As EnumLoadOnState)
            loadOnStatusValue = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Concatenating with & turns each enum into its numeric value, giving a comma list of
        ' digits in a fixed order unrelated to bit order. The doubled comma leaves an empty field
        ' after 运营状态.
        Return Me.ACC状态 & "," & Me.车门锁状态 & "," & Me.电路状态 & "," & Me.定位状态 & "," & Me.经纬度加密状态 & "," & Me.经向 & "," & Me.纬向 & "," & Me.油路状态 & "," & Me.运营状态 & ",," & Me.前门状态 & "," & Me.中门状态 & "," & Me.后门状态 & "," & Me.驾驶室门状态 & "," & Me.自定义门状态 & "," & Me.GpsStatus & "," & Me.BdGpsStatus & "," & Me.GLONASSStatus & "," & Me.GalileoStatus & "," & Me.对讲状态
    End Function

    Public Function ToStringTrace() As String
        Try
            ' String.Format prints each enum by member name rather than number, unlike ToString.
            ' Placeholders 9 and 10 always receive 0.
            Return String.Format("ACC状态 {0},车门锁状态 {1},电路状态 {2},定位状态 {3},经纬度加密状态 {4},经向 {5},纬向 {6},油路状态 {7},运营状态 {8},警笛状态 {9},警灯状态 {10},.前门状态{11}, .中门状态{12}, .后门状态{13}, .驾驶室门状态{14}, .自定义门状态{15},.GpsStatus{16}, .BdGpsStatus{17}, .GLONASSStatus{18}, .GalileoStatus{19},对讲状态:{20}",
                                 ACC状态,
                                 车门锁状态,
                                 电路状态,
                                 定位状态,
                                 经纬度加密状态,
                                 经向,
                                 纬向,
                                 油路状态,
                                 运营状态,
                                 0,
                                 0,
                                 前门状态,
                                 中门状态,
                                 后门状态,
                                 驾驶室门状态,
                                 自定义门状态,
                                 GpsStatus,
                                 BdGpsStatus,
                                 GLONASSStatus,
                                 GalileoStatus,
                                 对讲状态)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToStringTrace")
        End Try
        ' Reached only when formatting throws.
        Return String.Empty
    End Function
End Class

End Namespace
