' Represents one terminal parameter as an ID plus a raw byte value, and converts it to and from a
' wire frame of a 4-byte ID, a 1-byte length and the value bytes. ToBytes builds that frame for
' sending. GetTerminalParameter reads one frame from a message body at an offset held by the
' caller and advances that offset. GetIDStr renders a value as text by choosing a decoding for
' each ID. The length is never stored; it is always taken from the current value array, so the
' frame's length byte and its value cannot disagree.
Imports NetLibrary
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBTerminalParameter
    Dim parameterIDValue As EnumGBTerminalParameterID
    ''' <summary>
    ''' Starts as an empty array so ParameterLength and ToBytes work before a value is set, giving a
    ''' 5-byte frame with length 0.
    ''' </summary>
    Dim parameterValueValue As Byte() = New Byte() {}

    Public Property ParameterID() As EnumGBTerminalParameterID
        Get
            Return parameterIDValue
        End Get
        Set(ByVal value As EnumGBTerminalParameterID)
            parameterIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Derived from the value array on each read; CByte throws OverflowException for values longer
    ''' than 255 bytes, and ToBytes catches that.
    ''' </summary>
    Public ReadOnly Property ParameterLength() As Byte
        Get
            Return CByte(ParameterValue.Length)
        End Get
    End Property
    Public Property ParameterValue() As Byte()
        Get
            Return parameterValueValue
        End Get
        Set(ByVal value As Byte())
            parameterValueValue = value
        End Set
    End Property

    ''' <summary>
    ''' Frame size is 4 ID bytes + 1 length byte + the value. For a 3-byte value, f has 8 bytes: the
    ''' ID at 0–3, the length 3 at index 4 and the value at 5–7.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim f(4 + 1 + ParameterValue.Length - 1) As Byte
            Dim index As Integer = 0
            ' The helper's output is copied whole, then the index moves by a fixed 4, so the
            ' layout relies on it returning exactly 4 bytes.
            Dim tmp As Byte() = CommonDll.ConvertInt32ToArray(ParameterID)
            Array.Copy(tmp, 0, f, index, tmp.Length)
            index += 4
            f(index) = ParameterLength
            index += 1
            Array.Copy(ParameterValue, 0, f, index, ParameterLength)

            Return f
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertTerminalParameterToArray")
        End Try


        Return Nothing
    End Function
    ''' <summary>
    ''' Reads one frame starting at i and moves i past it, so a caller can loop over a body of
    ''' consecutive frames. Example: at i = 3 with length byte 2, i ends at 3 + 4 + 1 + 2 = 10.
    ''' Returns False when fewer than 5 header bytes remain.
    ''' </summary>
    Public Function GetTerminalParameter(body() As Byte, ByRef i As Integer) As Boolean
        Try
            If body.Length < i + 4 + 1 Then
                Return False
            End If
            Dim id As Int32 = GetDWordFromByte(body, i)
            i += 4
            Dim parameterLengthValue As Byte = body(i)
            i += 1

            ' A length byte of 0 gives bound -1, which is an empty array, so zero-length values
            ' parse. If the body holds fewer value bytes than declared, Array.Copy throws and the
            ' method logs and returns False, with i already moved 5 bytes past the frame start.
            Dim PramaterTmp(parameterLengthValue - 1) As Byte
            Array.Copy(body, i, PramaterTmp, 0, PramaterTmp.Length)
            i += parameterLengthValue

            ' Properties are set only after the whole frame has been read, so a failed parse
            ' leaves this object's earlier ID and value unchanged.
            Me.ParameterID = id
            Me.ParameterValue = PramaterTmp

            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalParameter:" & BitConverter.ToString(body) & "--" & i)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns "ID,text", where text is decoded from tmp according to id; oriData is used only in
    ''' the error log. Numeric cases read from offset 0 of tmp and append the unit suffix written in
    ''' each case.
    ''' </summary>
    Public Function GetIDStr(ByVal id As EnumGBTerminalParameterID, ByVal tmp As Byte(), ByVal oriData As Byte()) As String
        Try
            Dim val As String = String.Empty
            Select Case id
                Case EnumGBTerminalParameterID.TCP消息应答超时时间, EnumGBTerminalParameterID.UDP消息应答超时时间, EnumGBTerminalParameterID.SMS消息应答超时时间, EnumGBTerminalParameterID.心跳发送间隔, EnumGBTerminalParameterID.关键标志,
            EnumGBTerminalParameterID.驾驶员未登录汇报时间间隔, EnumGBTerminalParameterID.休眠时汇报时间间隔, EnumGBTerminalParameterID.紧急报警时汇报时间间隔, EnumGBTerminalParameterID.缺省时间汇报间隔, EnumGBTerminalParameterID.每次最长通话时间, EnumGBTerminalParameterID.当月最长通话时间, EnumGBTerminalParameterID.超速持续时间, EnumGBTerminalParameterID.连续驾驶时间门限, EnumGBTerminalParameterID.当天累计驾驶时间门限, EnumGBTerminalParameterID.最小休息时间, EnumGBTerminalParameterID.最长停车时间
                    val = GetDWordFromByte(tmp, 0) & "秒"
                Case EnumGBTerminalParameterID.TCP消息重传次数, EnumGBTerminalParameterID.UDP消息重传次数, EnumGBTerminalParameterID.SMS消息重传次数
                    val = GetDWordFromByte(tmp, 0) & "次"
                Case EnumGBTerminalParameterID.图像视频质量, EnumGBTerminalParameterID.亮度, EnumGBTerminalParameterID.对比度, EnumGBTerminalParameterID.饱和度, EnumGBTerminalParameterID.色度
                    val = GetDWordFromByte(tmp, 0) & " "
                Case EnumGBTerminalParameterID.报警屏蔽字, EnumGBTerminalParameterID.报警发送文本SMS开关, EnumGBTerminalParameterID.报警拍摄开关, EnumGBTerminalParameterID.报警拍摄存储标志
                    val = String.Format("0x{0} ", System.BitConverter.ToString(tmp).Replace("-", ""))
                Case EnumGBTerminalParameterID.车辆里程表读数
                    ' The raw value is divided by 10 with floating division, so 12345 becomes
                    ' 1234.5KM.
                    val = GetDWordFromByte(tmp, 0) / 10 & "KM"
                Case EnumGBTerminalParameterID.最高速度
                    val = GetDWordFromByte(tmp, 0) & "KM"
                Case EnumGBTerminalParameterID.驾驶员未登录汇报距离间隔, EnumGBTerminalParameterID.缺省距离汇报间隔, EnumGBTerminalParameterID.休眠时汇报距离间隔, EnumGBTerminalParameterID.紧急报警时汇报距离间隔
                    val = GetDWordFromByte(tmp, 0) & "m"
                Case EnumGBTerminalParameterID.电子围栏半径
                    val = GetWordFromByte(tmp, 0) & "m"
                Case EnumGBTerminalParameterID.服务器TCP端口, EnumGBTerminalParameterID.服务器UDP端口
                    val = GetDWordFromByte(tmp, 0)
                Case EnumGBTerminalParameterID.车辆所在的省域ID, EnumGBTerminalParameterID.车辆所在的市域ID
                    val = GetWordFromByte(tmp, 0)

                Case EnumGBTerminalParameterID.车辆颜色
                    ' Only the first byte is used. A byte not defined in EnumPlateColor makes
                    ' GetName return Nothing, which leaves the text after the comma empty.
                    Dim color As EnumPlateColor = CType(tmp(0), [EnumPlateColor])
                    val = [Enum].GetName(GetType(EnumPlateColor), color)

                Case EnumGBTerminalParameterID.主服务器APN, EnumGBTerminalParameterID.主服务器无线通信拨号用户名, EnumGBTerminalParameterID.主服务器无线通信拨号密码, EnumGBTerminalParameterID.主服务器地址,
                     EnumGBTerminalParameterID.备份服务器APN, EnumGBTerminalParameterID.备份服务器无线通信拨号用户名, EnumGBTerminalParameterID.备份服务器无线通信拨号密码, EnumGBTerminalParameterID.备份服务器地址,
                     EnumGBTerminalParameterID.监控平台电话号码, EnumGBTerminalParameterID.复位电话号码, EnumGBTerminalParameterID.恢复出厂设置电话号码, EnumGBTerminalParameterID.接收终端SMS文本报警号码, EnumGBTerminalParameterID.监听电话号码, EnumGBTerminalParameterID.监管平台特权短信号码
                    val = GetStringFromByteArray(tmp)
                Case EnumGBTerminalParameterID.机动车号牌, EnumGBTerminalParameterID.监控平台SMS电话号码
                    val = GetStringFromByteArray(tmp)
                Case EnumGBTerminalParameterID.位置汇报策略
                    Dim gps As EnumGBPositonUpType = CType(GetDWordFromByte(tmp, 0), [EnumGBPositonUpType])
                    val = [Enum].GetName(GetType(EnumGBPositonUpType), gps)
                Case EnumGBTerminalParameterID.位置汇报方案
                    Dim gps As EnumGBPositonUpType2 = CType(GetDWordFromByte(tmp, 0), [EnumGBPositonUpType2])
                    val = [Enum].GetName(GetType(EnumGBPositonUpType2), gps)

                Case EnumGBTerminalParameterID.终端电话接听策略
                    Dim ph As EnumGBTerminalPhoneAction = CType(GetDWordFromByte(tmp, 0), [EnumGBTerminalPhoneAction])
                    val = [Enum].GetName(GetType(EnumGBTerminalPhoneAction), ph)

                Case EnumGBTerminalParameterID.拐点补传角度
                    val = GetDWordFromByte(tmp, 0) & "度"
                Case EnumGBTerminalParameterID.设置震动报警阀值
                    ' Six 2-byte sign-magnitude values are read back to back from offset 0, so the
                    ' value needs 12 bytes. With fewer, an index error is logged and the method
                    ' returns an empty string.
                    Dim i As Integer = 0
                    Dim x As Integer = GetAccNum(tmp, i)
                    i += 2
                    Dim y As Integer = GetAccNum(tmp, i)
                    i += 2
                    Dim z As Integer = GetAccNum(tmp, i)
                    i += 2
                    Dim xw As Integer = GetAccNum(tmp, i)
                    i += 2
                    Dim yw As Integer = GetAccNum(tmp, i)
                    i += 2
                    Dim zw As Integer = GetAccNum(tmp, i)
                    val = String.Format("警戒值 X轴:{0} Y轴:{1} Z轴:{2} 报警值 X轴:{3} Y轴:{4} Z轴:{5} ", x, y, z, xw, yw, zw)
                Case EnumGBTerminalParameterID.设置外加热设备参数
                    Dim i As Integer = 0
                    Dim a As Byte = tmp(i)
                    i += 1
                    Dim HourTime As Byte = tmp(i)
                    i += 1
                    Dim MaxTemp As SByte = GetTempNum(tmp(i))
                    i += 1
                    Dim MinTemp As SByte = GetTempNum(tmp(i))
                    val = String.Format("外设开关状态:{0} 加热时长:{1} 温度上限:{2} 温度下限:{3}", a, HourTime, MaxTemp, MinTemp)
                ' Unlisted IDs show a DWord only when at least 4 bytes are present; shorter values
                ' give empty text after the comma.
                Case Else
                    If tmp.Length >= 4 Then
                        val = GetDWordFromByte(tmp, 0)
                    End If
            End Select
            Return id.ToString() & "," & val
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "terminalPara_Tostring" & BitConverter.ToString(oriData))
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Decodes a 16-bit sign-magnitude number: bits 0–10 hold the magnitude and bit 11 the sign.
    ''' Example: 0x0805 gives magnitude 5 and sign 1, so the result is -5.
    ''' </summary>
    Private Function GetAccNum(extBody() As Byte, ByVal i As Integer) As Integer
        Dim t As UInt16 = GetShortFromByteArray(extBody, i)
        Dim num As Integer = t And 2047
        Dim s As Byte = CType(t >> 11 And 1, Byte)
        Return num * IIf(s = 0, 1, -1)

    End Function
    ''' <summary>
    ''' Returns an empty string; display text comes from GetIDStr.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function
End Class
End Namespace
