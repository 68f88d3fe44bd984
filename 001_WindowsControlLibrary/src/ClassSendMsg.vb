Imports CommonDll
Imports NetLibrary
''' <summary>
''' 终端上报的一条定位记录（GPS 记录），服务中心、报表和监控共用。
''' FromStr 读服务中心发来的逗号分隔字段，从 i 开始依次为：
''' 终端ID, 时间, 经度, 纬度, 速度, 方向, 定位有效, 间隔, 点火, 载货状态, 远端IP, 远端端口, 字节总数, 发送序号, 协议号。
''' 前七个字段必须有，其余字段有则读。
''' </summary>
<Serializable()>
Public Class ClassSendMsg
    Implements IDisposable

    Public Property MyTerminalID As String = ""
    Public Property Vno As String = ""
    ''' <summary>
    ''' Defaults to -1 until set elsewhere; FromStr fills neither this nor Vno.
    ''' </summary>
    Public Property vehicleSn As Integer = -1
    ''' <summary>GPS 时间</summary>
    Public Property MyRecDate As Date = Now
    ''' <summary>系统（接收）时间</summary>
    Public Property SystemTime As Date = Now
    Public Property MyRecLongtitude As Double
    Public Property MyRecLatitude As Double
    Public Property bdLng As Decimal
    Public Property bdLat As Decimal
    Public Property MyRecSpeed As Single
    Public Property MyRecAngel As Int16
    Public Property altitude As Integer
    Public Property IsValideGpsInfo As CommonDll.EnumIsValideGps = CommonDll.EnumIsValideGps.无效
    ''' <summary>
    ''' FromStr leaves this default, and IsLoadOn's below, when the record has no field at i+8 or
    ''' i+9.
    ''' </summary>
    Public Property IsPowerOn As CommonDll.EnumIsPowerOn = CommonDll.EnumIsPowerOn.熄火
    Public Property IsLoadOn As CommonDll.EnumLoadOnState = CommonDll.EnumLoadOnState.反转_空载
    Public Property isOnline As Boolean
    Public Property MyRecInterval As Integer
    Public Property MyRecBytesTotal As Double
    Public Property MyRemoteHostIP As String = ""
    Public Property MyRemotePort As Integer
    Public Property MySendInfoSeq As String = ""
    Public Property MyProtocolNo As AckInfo = AckInfo.None
    ''' <summary>里程</summary>
    Public Property Distance As Double
    ''' <summary>油量</summary>
    Public Property Oil As Single
    ''' <summary>重量</summary>
    Public Property weight As Double
    Public Property temp As Single
    Public Property humidity As Single
    Public Property presure As Single
    Public Property voltage As Single
    Public Property AccX As Single
    Public Property AccY As Single
    Public Property AccZ As Single
    Public Property ps1 As Single
    Public Property ps2 As Single
    Public Property ps3 As Single
    Public Property ps4 As Single
    Public Property pd1 As Single
    Public Property pd2 As Single
    Public Property pd3 As Single
    Public Property pd4 As Single
    Public Property ocSensor As String = ""
    Public Property DataUsage As Single
    Public Property driverWorkInfo As String = ""
    ''' <summary>上一次载货状态；载货、点火状态的上一段和本段时长（秒）</summary>
    Public Property LastLoadOnState As CommonDll.EnumLoadOnState
    Public Property LastLoadOnTime As Long
    Public Property CurLoadOnTime As Long
    Public Property LastAccStateTime As Long
    Public Property CurAccStateTime As Long
    ''' <summary>
    ''' Excluded from both JSON serializers; Dispose only clears this reference.
    ''' </summary>
    <System.Web.Script.Serialization.ScriptIgnore>
    <Newtonsoft.Json.JsonIgnore>
    Public Property Tag As Object

    ''' <summary>油量，两位小数</summary>
    Public ReadOnly Property CurrentOilStr As String
        Get
            ' The "f2" format always gives two decimals in the current culture, e.g. an Oil of
            ' 12.5 gives "12.50".
            Return Oil.ToString("f2")
        End Get
    End Property
    ''' <summary>里程，两位小数</summary>
    Public ReadOnly Property CurrentDistanceStr As String
        Get
            Return Distance.ToString("f2")
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>从逗号分隔字段读，字段从 i 开始（见类说明）</summary>
    Public Function FromStr(ByVal myStr() As String, Optional ByVal i As Integer = 1) As Boolean
        Try
            ' Indexes i to i+6 must exist, so with the default i of 1 the array needs at least 8
            ' elements; element 0 is not read.
            If myStr Is Nothing OrElse myStr.Length < i + 7 Then
                Return False
            End If
            ' All seven required fields are converted into locals before any property is set, so a
            ' bad required field leaves the object unchanged.
            Dim tid As String = myStr(i)
            ' CDate and the numeric conversions parse with the current culture.
            Dim recDate As Date = CDate(myStr(i + 1))
            Dim lng As Double = CDbl(myStr(i + 2))
            Dim lat As Double = CDbl(myStr(i + 3))
            Dim speed As Single = CSng(myStr(i + 4))
            Dim angle As Int16 = CShort(myStr(i + 5))
            Dim valid As Byte = CByte(myStr(i + 6))
            MyTerminalID = tid
            MyRecDate = recDate
            MyRecLongtitude = lng
            MyRecLatitude = lat
            MyRecSpeed = speed
            MyRecAngel = angle
            ' The byte is stored as the enum value without a range check; the same holds for
            ' IsPowerOn, IsLoadOn and MyProtocolNo.
            IsValideGpsInfo = valid
            ' Each optional field is read only if its index exists, e.g. with i of 1 and length
            ' 10, indexes 8 and 9 are read but not 10.
            If myStr.Length > i + 7 Then MyRecInterval = CInt(myStr(i + 7))
            If myStr.Length > i + 8 Then IsPowerOn = CByte(myStr(i + 8))
            If myStr.Length > i + 9 Then IsLoadOn = CByte(myStr(i + 9))
            If myStr.Length > i + 10 Then MyRemoteHostIP = myStr(i + 10)
            If myStr.Length > i + 11 Then MyRemotePort = CInt(myStr(i + 11))
            If myStr.Length > i + 12 Then MyRecBytesTotal = CDbl(myStr(i + 12))
            If myStr.Length > i + 13 Then MySendInfoSeq = myStr(i + 13)
            If myStr.Length > i + 14 Then MyProtocolNo = CInt(myStr(i + 14))
            Return True
        Catch ex As Exception
            ' A failing optional field lands here after the earlier fields were already assigned,
            ' so False can come with a partly updated object.
            ClassMyLog.WriteException(ex, TraceEventType.Warning, "ClassSendMsg.FromStr")
        End Try
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tag = Nothing
    End Sub

    ''' <summary>
    ''' 终端号,经度,纬度,速度,方向,时间; ——列出位置时用的短格式
    ''' </summary>
    Public Function ToShortStr() As String
        ' Numbers use default formatting, and the time uses a fixed 24-hour pattern; the trailing
        ' semicolon lets entries be joined end to end.
        Return String.Format("{0},{1},{2},{3},{4},{5:yyyy-MM-dd HH:mm:ss};", MyTerminalID, MyRecLongtitude, MyRecLatitude, MyRecSpeed, MyRecAngel, MyRecDate)
    End Function
End Class
