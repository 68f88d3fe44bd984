' Unpacks the low 31 bits of an unsigned 64-bit flag word into 31 properties of type
' EnumGBIsBitAlert, one property per bit, and packs them back into an Integer. FromInt fills the
' backing fields from bit 0 upward, and ToInt rebuilds the word in the same bit order. Calling
' FromInt and then ToInt therefore gives back the input with only bits 0 to 30 kept. ToString and
' ToStringTrace only read the properties, producing text for logs. Both conversion methods log
' failures through WriteException and report them through their return value instead of throwing.
Imports CommonDll.ClassMyLog
Imports CommonDll.ClassMyJson
Imports System.Diagnostics.TraceEventType

Namespace GBPlatform
''' <summary>
''' None of the methods resets flags on its own. Reusing an instance therefore relies on a
''' successful FromInt, which overwrites all 31 fields.
''' </summary>
Public Class ClassGBPositionAlert

    ''' <summary>
    ''' The backing fields are declared in bit order: this field is bit 0, each following field is
    ''' the next bit, and 侧翻报警Value is bit 30. Keep this list, FromInt and ToInt in step when a flag
    ''' is added or moved.
    ''' </summary>
    Private 紧急报警Value As EnumGBIsBitAlert
    Private 超速报警Value As EnumGBIsBitAlert
    Private 疲劳驾驶Value As EnumGBIsBitAlert
    ''' <summary>
    ''' FromInt writes this field directly instead of going through 危险驾驶行为预警. The setter does
    ''' nothing but assign, so the result is the same.
    ''' </summary>
    Private 危险驾驶行为预警value As EnumGBIsBitAlert
    Private GNSS模块发生故障Value As EnumGBIsBitAlert
    Private GNSS天线未接或被剪断Value As EnumGBIsBitAlert
    Private GNSS天线短路Value As EnumGBIsBitAlert
    Private 终端主电源欠压Value As EnumGBIsBitAlert
    Private 终端主电源掉电Value As EnumGBIsBitAlert
    Private 终端LCD或显示器故障Value As EnumGBIsBitAlert
    Private TTS模块故障Value As EnumGBIsBitAlert
    Private 摄像头故障Value As EnumGBIsBitAlert
    Private 道路运输证IC卡模块故障Value As EnumGBIsBitAlert
    Private 超速预警Value As EnumGBIsBitAlert
    Private 疲劳驾驶预警Value As EnumGBIsBitAlert
    Private 违规行驶报警Value As EnumGBIsBitAlert
    Private 胎压预警Value As EnumGBIsBitAlert
    Private 右转盲区异常报警Value As EnumGBIsBitAlert
    Private 当天累计驾驶超时Value As EnumGBIsBitAlert
    Private 超时停车Value As EnumGBIsBitAlert
    Private 进出区域Value As EnumGBIsBitAlert
    Private 进出路线Value As EnumGBIsBitAlert
    Private 路段行驶时间不足或过长Value As EnumGBIsBitAlert
    Private 路线偏离报警Value As EnumGBIsBitAlert
    Private 车辆VSS故障Value As EnumGBIsBitAlert
    Private 车辆油量异常Value As EnumGBIsBitAlert
    Private 车辆被盗Value As EnumGBIsBitAlert
    Private 车辆非法点火Value As EnumGBIsBitAlert
    Private 车辆非法位移Value As EnumGBIsBitAlert
    Private 碰撞报警Value As EnumGBIsBitAlert
    Private 侧翻报警Value As EnumGBIsBitAlert


    ''' <summary>
    ''' Shifts alertFlag right by a running bit index and masks with &amp;H1, so each property
    ''' receives 0 or 1 converted to EnumGBIsBitAlert. For example, alertFlag = &amp;H5 sets 紧急报警
    ''' (bit 0) and 疲劳驾驶 (bit 2) to 1 and every other flag to 0. Nothing reads bits 31 to 63, so
    ''' they are ignored. Returns True only after all 31 flags have been assigned.
    ''' </summary>
    Public Function FromInt(alertFlag As UInt64) As Boolean
        Try
            ' indexBit must go up exactly once between assignments. Adding or removing a flag
            ' without its increment moves every later flag to the wrong bit. Bit 0 is read without
            ' a shift.
            Dim indexBit As Integer = 0
            紧急报警 = alertFlag And &H1
            indexBit += 1
            超速报警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            疲劳驾驶 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            危险驾驶行为预警value = (alertFlag >> indexBit) And &H1
            indexBit += 1
            GNSS模块发生故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            GNSS天线未接或被剪断 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            GNSS天线短路 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            终端主电源欠压 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            终端主电源掉电 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            终端LCD或显示器故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            TTS模块故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            摄像头故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            道路运输证IC卡模块故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            超速预警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            疲劳驾驶预警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            违规行驶报警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            胎压预警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            右转盲区异常报警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            当天累计驾驶超时 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            超时停车 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            进出区域 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            进出路线 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            路段行驶时间不足或过长 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            路线偏离报警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            车辆VSS故障 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            车辆油量异常 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            车辆被盗 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            车辆非法点火 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            车辆非法位移 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            碰撞报警 = (alertFlag >> indexBit) And &H1
            indexBit += 1
            侧翻报警 = (alertFlag >> indexBit) And &H1
            Return True
        Catch ex As Exception
            ' Any exception is logged with Critical severity under the tag GetPositionAlert, and
            ' False is returned. Flags assigned before the failure keep their new values, so the
            ' instance can then hold a mix of old and new bits.
            WriteException(ex, Critical, "GetPositionAlert")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Adds each flag's numeric value times 2 to the power of its bit index, in the same bit order
    ''' as FromInt. Because 2 ^ indexBit is a Double, each step is computed as a Double and
    ''' converted back to Integer when assigned. With all 31 flags at 1 the sum is 2^31 − 1, the
    ''' largest positive Integer, so the sign bit stays clear while every flag is 0 or 1. For
    ''' example, 紧急报警 = 1 and 疲劳驾驶 = 1 give 1 + 4 = 5.
    ''' </summary>
    Public Function ToInt() As Integer
        Dim positionAlertFlag As Integer = 0
        Try
            Dim indexBit As Integer = 0
            ' CByte takes the enum's underlying number, and the packing assumes that number is 0
            ' or 1. A value of 2 here would add the same amount as 超速报警 = 1 and carry into the
            ' next bit position.
            positionAlertFlag += CByte(紧急报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(超速报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(疲劳驾驶) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(危险驾驶行为预警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(GNSS模块发生故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(GNSS天线未接或被剪断) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(GNSS天线短路) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(终端主电源欠压) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(终端主电源掉电) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(终端LCD或显示器故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(TTS模块故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(摄像头故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(道路运输证IC卡模块故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(超速预警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(疲劳驾驶预警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(违规行驶报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(胎压预警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(右转盲区异常报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(当天累计驾驶超时) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(超时停车) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(进出区域) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(进出路线) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(路段行驶时间不足或过长) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(路线偏离报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(车辆VSS故障) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(车辆油量异常) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(车辆被盗) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(车辆非法点火) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(车辆非法位移) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(碰撞报警) * 2 ^ indexBit
            indexBit += 1
            positionAlertFlag += CByte(侧翻报警) * 2 ^ indexBit
            Return positionAlertFlag
        Catch ex As Exception
            ' Any exception, such as CByte overflowing on an enum value outside 0 to 255, is
            ' logged under GetPositionAlertFlag. Control then falls through to the failure return
            ' below.
            WriteException(ex, Critical, "GetPositionAlertFlag")
        End Try
        ' Only the Catch path reaches this line. Callers must check for -1 before treating the
        ' result as a bit word.
        Return -1
    End Function


    ''' <summary>
    ''' Each property is a plain get/set pass-through with no validation. FromInt writes them, while
    ''' ToInt, ToString and ToStringTrace read them.
    ''' </summary>
    Public Property 紧急报警() As EnumGBIsBitAlert
        Get
            Return 紧急报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            紧急报警Value = value
        End Set
    End Property
    Public Property 超速报警() As EnumGBIsBitAlert
        Get
            Return 超速报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            超速报警Value = value
        End Set
    End Property
    Public Property 疲劳驾驶() As EnumGBIsBitAlert
        Get
            Return 疲劳驾驶Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            疲劳驾驶Value = value
        End Set
    End Property
    Public Property 危险驾驶行为预警() As EnumGBIsBitAlert
        Get
            Return 危险驾驶行为预警value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            危险驾驶行为预警value = value
        End Set
    End Property
    Public Property GNSS模块发生故障() As EnumGBIsBitAlert
        Get
            Return GNSS模块发生故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            GNSS模块发生故障Value = value
        End Set
    End Property
    Public Property GNSS天线未接或被剪断() As EnumGBIsBitAlert
        Get
            Return GNSS天线未接或被剪断Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            GNSS天线未接或被剪断Value = value
        End Set
    End Property
    Public Property GNSS天线短路() As EnumGBIsBitAlert
        Get
            Return GNSS天线短路Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            GNSS天线短路Value = value
        End Set
    End Property
    Public Property 终端主电源欠压() As EnumGBIsBitAlert
        Get
            Return 终端主电源欠压Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            终端主电源欠压Value = value
        End Set
    End Property
    Public Property 终端主电源掉电() As EnumGBIsBitAlert
        Get
            Return 终端主电源掉电Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            终端主电源掉电Value = value
        End Set
    End Property
    Public Property 终端LCD或显示器故障() As EnumGBIsBitAlert
        Get
            Return 终端LCD或显示器故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            终端LCD或显示器故障Value = value
        End Set
    End Property
    Public Property TTS模块故障() As EnumGBIsBitAlert
        Get
            Return TTS模块故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            TTS模块故障Value = value
        End Set
    End Property
    Public Property 摄像头故障() As EnumGBIsBitAlert
        Get
            Return 摄像头故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            摄像头故障Value = value
        End Set
    End Property
    ''' <summary>
    ''' This property is bit 12. It and the four properties after it (bits 13 to 16) are packed by
    ''' ToInt but left out of both ToString and ToStringTrace.
    ''' </summary>
    Public Property 道路运输证IC卡模块故障() As EnumGBIsBitAlert
        Get
            Return 道路运输证IC卡模块故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            道路运输证IC卡模块故障Value = value
        End Set
    End Property
    Public Property 超速预警() As EnumGBIsBitAlert
        Get
            Return 超速预警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            超速预警Value = value
        End Set
    End Property
    Public Property 疲劳驾驶预警() As EnumGBIsBitAlert
        Get
            Return 疲劳驾驶预警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            疲劳驾驶预警Value = value
        End Set
    End Property
    Public Property 违规行驶报警() As EnumGBIsBitAlert
        Get
            Return 违规行驶报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            违规行驶报警Value = value
        End Set
    End Property
    Public Property 胎压预警() As EnumGBIsBitAlert
        Get
            Return 胎压预警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            胎压预警Value = value
        End Set
    End Property
    Public Property 右转盲区异常报警() As EnumGBIsBitAlert
        Get
            Return 右转盲区异常报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            右转盲区异常报警Value = value
        End Set
    End Property
    Public Property 当天累计驾驶超时() As EnumGBIsBitAlert
        Get
            Return 当天累计驾驶超时Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            当天累计驾驶超时Value = value
        End Set
    End Property
    Public Property 超时停车() As EnumGBIsBitAlert
        Get
            Return 超时停车Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            超时停车Value = value
        End Set
    End Property
    Public Property 进出区域() As EnumGBIsBitAlert
        Get
            Return 进出区域Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            进出区域Value = value
        End Set
    End Property
    Public Property 进出路线() As EnumGBIsBitAlert
        Get
            Return 进出路线Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            进出路线Value = value
        End Set
    End Property
    Public Property 路段行驶时间不足或过长() As EnumGBIsBitAlert
        Get
            Return 路段行驶时间不足或过长Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            路段行驶时间不足或过长Value = value
        End Set
    End Property
    Public Property 路线偏离报警() As EnumGBIsBitAlert
        Get
            Return 路线偏离报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            路线偏离报警Value = value
        End Set
    End Property
    Public Property 车辆VSS故障() As EnumGBIsBitAlert
        Get
            Return 车辆VSS故障Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            车辆VSS故障Value = value
        End Set
    End Property
    Public Property 车辆油量异常() As EnumGBIsBitAlert
        Get
            Return 车辆油量异常Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            车辆油量异常Value = value
        End Set
    End Property
    Public Property 车辆被盗() As EnumGBIsBitAlert
        Get
            Return 车辆被盗Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            车辆被盗Value = value
        End Set
    End Property
    Public Property 车辆非法点火() As EnumGBIsBitAlert
        Get
            Return 车辆非法点火Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            车辆非法点火Value = value
        End Set
    End Property
    Public Property 车辆非法位移() As EnumGBIsBitAlert
        Get
            Return 车辆非法位移Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            车辆非法位移Value = value
        End Set
    End Property
    Public Property 碰撞报警() As EnumGBIsBitAlert
        Get
            Return 碰撞报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            碰撞报警Value = value
        End Set
    End Property
    ''' <summary>
    ''' Bit 30 is the highest bit that FromInt reads and ToInt writes.
    ''' </summary>
    Public Property 侧翻报警() As EnumGBIsBitAlert
        Get
            Return 侧翻报警Value
        End Get
        Set(ByVal value As EnumGBIsBitAlert)
            侧翻报警Value = value
        End Set
    End Property

    ''' <summary>
    ''' Joins 26 of the 31 flags with commas, leaving out bits 12 to 16. The order here does not
    ''' follow the bit order, so a value's position in the string is not its bit index. For example,
    ''' 紧急报警, which is bit 0, is the 14th value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.GNSS模块发生故障 & "," & Me.GNSS天线短路 & "," & Me.GNSS天线未接或被剪断 & "," & Me.TTS模块故障 & "," & Me.超时停车 & "," & Me.超速报警 & "," & Me.车辆VSS故障 & "," & Me.车辆被盗 & "," & Me.车辆非法点火 & "," & Me.车辆非法位移 & "," & Me.车辆油量异常 & "," & Me.右转盲区异常报警 & "," & Me.当天累计驾驶超时 & "," & Me.紧急报警 & "," & Me.进出路线 & "," & Me.进出区域 & "," & Me.路段行驶时间不足或过长 & "," & Me.路线偏离报警 & "," & Me.碰撞报警 & "," & Me.疲劳驾驶 & "," & Me.摄像头故障 & "," & Me.危险驾驶行为预警 & "," & Me.终端LCD或显示器故障 & "," & Me.终端主电源掉电 & "," & Me.终端主电源欠压 & "," & 侧翻报警
    End Function
    ''' <summary>
    ''' Builds a labelled trace line from the same 26 flags, in the same order as ToString.
    ''' String.Format matches labels to arguments only by the index in braces, {0} through {25}.
    ''' Adding a flag therefore means adding a placeholder and an argument at matching positions. A
    ''' placeholder index past the argument count throws FormatException, which the Catch turns into
    ''' a logged error.
    ''' </summary>
    Public Function ToStringTrace() As String
        Try
            Return String.Format(".GNSS模块发生故障 {0},GNSS天线短路 {1},GNSS天线未接或被剪断 {2},TTS模块故障 {3},超时停车 {4},超速报警 {5},车辆VSS故障{6}, .车辆被盗 {7},车辆非法点火 {8},车辆非法位移 {9},车辆油量异常 {10},当天累计驾驶超时 {11},紧急报警 {12},进出路线 {13}, .进出区域 {14},路段行驶时间不足或过长 {15},路线偏离报警 {16},碰撞报警 {17},疲劳驾驶 {18},摄像头故障 {19},预警 {20}, .终端LCD或显示器故障 {21},终端主电源掉电 {22},终端主电源欠压 {23},到达目的地：{24},侧翻报警:{25}", Me.GNSS模块发生故障, Me.GNSS天线短路, Me.GNSS天线未接或被剪断, Me.TTS模块故障, Me.超时停车, Me.超速报警, Me.车辆VSS故障, Me.车辆被盗, Me.车辆非法点火, Me.车辆非法位移, Me.车辆油量异常, Me.当天累计驾驶超时, Me.紧急报警, Me.进出路线, Me.进出区域, Me.路段行驶时间不足或过长, Me.路线偏离报警, Me.碰撞报警, Me.疲劳驾驶, Me.摄像头故障, Me.危险驾驶行为预警, Me.终端LCD或显示器故障, Me.终端主电源掉电, Me.终端主电源欠压, Me.右转盲区异常报警, Me.侧翻报警)
        Catch ex As Exception
            ' Errors are logged under ToStringTrace and an empty string is returned, so callers
            ' always get a String back and never an exception.
            WriteException(ex, Critical, "ToStringTrace")
        End Try
        Return String.Empty
    End Function


End Class
End Namespace
