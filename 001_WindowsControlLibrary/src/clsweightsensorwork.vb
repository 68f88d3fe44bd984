' Builds ASCII command frames for a weight sensor, parses the replies, and lets a caller wait for
' a reply synchronously. An outgoing frame is the head, a three-hex-digit command, a three-digit
' sensor ID, the body, a two-hex-digit checksum and CRLF. Bytes fed to BatchRec are put back
' together into whole packets by ClassBatchEntirePacket, split into the same fields, and raised
' through RecSensorData together with any calibration pairs parsed from them.
' ClassSendCmdToWeightSensorSync lets one caller block in SendCmd until another thread passes a
' matching reply to RecSensorData, or until the wait times out.
Imports System.IO.Ports
Imports System.Threading
Imports System.Text
Imports CommonDll
Imports NetLibrary

Public Class ClassHBTQWeightSensorManager
    ''' <summary>
    ''' The event's sender is the raw packet bytes. Its result argument carries the whole decoded
    ''' packet text, not only the two-character field parsed as result.
    ''' </summary>
    Public Delegate Sub RecSensorDataEventHandler(ByVal sender As Object, ByVal head As String, ByVal cmd As String, ByVal sensorID As String, ByVal subData As String, ByVal result As String, ByVal kvList As List(Of KeyValuePair(Of Decimal, Decimal)), ByVal terminalID As String)
    Public Event RecSensorData As RecSensorDataEventHandler
    Dim _head As String = ""
    Dim WithEvents batchEntireData As ClassBatchEntirePacket
    ''' <summary>
    ''' The head marks the start of a frame in both directions. ClassBatchEntirePacket is built with
    ''' the head and CRLF to split incoming bytes, and EscapeData puts the head at the front of
    ''' outgoing frames.
    ''' </summary>
    Public Sub New(Optional ByVal head As String = "HBTQ")
        _head = head
        batchEntireData = New ClassBatchEntirePacket(head, vbCrLf)
    End Sub

    ''' <summary>
    ''' Mid is 1-based, so idx walks through positions 1-4 for the head, 5-7 for the command and
    ''' 8-10 for the sensor ID, then the body and a two-character field after it.
    ''' </summary>
    Private Sub batchEntireData_RecEntirePacket(ByVal sender As Object, ByVal entirePakcet() As Byte) Handles batchEntireData.RecEntirePacket
        Try
            ' BatchRec passes the terminal ID to ClassBatchEntirePacket, and this handler reads it
            ' back from sender.
            Dim terminalID As String = sender
            Dim recStr As String = Encoding.ASCII.GetString(entirePakcet)
            ' A packet shorter than 14 characters has no room for the fixed fields around the
            ' body.
            If recStr.Length < 14 Then
                Return
            End If


            Dim idx As Integer = 1
            Dim head As String = Mid(recStr, idx, 4)
            idx += 4

            ' Parses three hex digits, which matches the X3 format that EscapeData writes.
            Dim cmd As EnumHBTQWeightSensorCmd = Convert.ToInt16(Mid(recStr, idx, 3), 16)
            idx += 3

            Dim ID As String = Mid(recStr, idx, 3)
            idx += 3

            ' The body is whatever the 14 fixed characters leave. A 20-character packet gives a
            ' 6-character body at positions 11-16 and the two-character field at positions 17-18.
            Dim subData As String = Mid(recStr, idx, recStr.Length - 14)
            idx += subData.Length

            Dim result As String = Mid(recStr, idx, 2)
            idx += 2

            Dim kvList As New List(Of KeyValuePair(Of Decimal, Decimal))
            '并不具体分析命令的返回数据
            Select Case cmd
                Case EnumHBTQWeightSensorCmd.读取重量
                    idx = 1
                    ' The body holds a one-digit change flag, a one-digit load status and then
                    ' four characters of weight.
                    Dim 变化标识 As EnumWeightChangeFlag = CByte(Mid(subData, idx, 1))
                    idx += 1
                    Dim 重量状态 As EnumWeightLoadStatus = CByte(Mid(subData, idx, 1))
                    idx += 1
                    Dim 重量值 As String = Mid(subData, idx, 4)
                    Dim tmp As String = $"{变化标识} {重量状态} {重量值}"

                Case EnumHBTQWeightSensorCmd.空载校准, EnumHBTQWeightSensorCmd.满载校准,
                     EnumHBTQWeightSensorCmd.设定传感器ID, EnumHBTQWeightSensorCmd.设定报警阈值和阻尼,
                     EnumHBTQWeightSensorCmd.校准设置, EnumHBTQWeightSensorCmd.载重报警值设置, EnumHBTQWeightSensorCmd.载重值标定
                    Dim tmp As String = $"{ID}{cmd}成功"

                    ' A settings reply reports failure by containing "no" anywhere in its body, in
                    ' any letter case.
                    If subData.ToLower.Contains("no") Then
                        tmp = $"{ID}{cmd}失败"
                    End If

                Case EnumHBTQWeightSensorCmd.校准值查询
                    idx = 1
                    ' The body holds two 16-character calibration points followed by a 2-character
                    ' value.
                    Dim 空点 As String = Mid(subData, idx, 16)
                    idx += 16
                    Dim 满点 As String = Mid(subData, idx, 16)
                    idx += 16
                    Dim 缓变阈值 As String = Mid(subData, idx, 2)
                    Dim tmp As String = $"空点:{空点} 满点:{满点} 当前数据:{缓变阈值}"
                Case EnumHBTQWeightSensorCmd.载重值标定查询
                    ' After a "no" reply, kvList is empty in the raised event.
                    If subData.ToLower.Contains("no") Then
                        Exit Select
                    End If
                    '分析正文
                    idx = 1
                    ' Each pair takes 8 hex characters, min first and then max. The loop runs
                    ' while a full 8 characters remain, so a 16-character body gives two pairs
                    ' (idx 1 and 9) and a trailing partial group is ignored.
                    Do While subData.Length >= idx + 7
                        Dim 最小液位 As Decimal = Convert.ToInt32(Mid(subData, idx, 4), 16)
                        Dim 最大液位 As Decimal = Convert.ToInt32(Mid(subData, idx + 4, 4), 16)
                        Dim kv As New KeyValuePair(Of Decimal, Decimal)(最小液位, 最大液位)
                        kvList.Add(kv)
                        idx += (4 + 4)
                    Loop

                Case EnumHBTQWeightSensorCmd.查询载重值

                Case EnumHBTQWeightSensorCmd.传感器编码查询

                Case EnumHBTQWeightSensorCmd.传感器编码设置

            End Select
            ' The event is raised for every parsed packet, including commands whose body is not
            ' parsed. Parse errors are logged and raise nothing.
            RaiseEvent RecSensorData(entirePakcet, head, cmd, ID, subData, recStr, kvList, terminalID)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHBTQWeightSensorManager_ batchEntireData_RecEntirePacket")
        End Try

    End Sub
    ''' <summary>
    ''' Feeds received bytes to the packet splitter. batchEntireData_RecEntirePacket then raises
    ''' RecSensorData for each whole packet the splitter yields.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal terminalID As String)
        batchEntireData.BatchEntirePacket(recBytes, terminalID)
    End Sub
    ''' <summary>
    ''' 获取发送报文
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSendBytes(ByVal cmd As EnumHBTQWeightSensorCmd, ByVal sensorID As Integer, ByVal subData As String) As Byte()
        ' The sensor ID is padded with zeros to three digits, so 7 becomes "007".
        Dim b() As Byte = EscapeData(_head, cmd, sensorID.ToString("D3"), subData)
        Return b
    End Function

    ''' <summary>
    ''' 获取报文
    ''' </summary>
    ''' <param name="sensorId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdBytesSensorWeight(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.读取重量, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorCorrectEmpty(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.空载校准, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorCorrectFull(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.满载校准, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorSetSensorID(ByVal oldSensorId As Integer, ByVal newSensorID As Integer) As Byte()
        ' The new ID goes into the body in the same three-digit form.
        Return GetSendBytes(EnumHBTQWeightSensorCmd.设定传感器ID, oldSensorId, newSensorID.ToString("D3"))
    End Function
    ''' <summary>
    ''' Both values are capped, and then damping is divided by 5 so it fits in two digits. alertGate
    ''' 30 and damping 250 give the body "3050". Damping 600 is capped to 499 and sent as "99".
    ''' </summary>
    Public Function GetCmdBytesSensorSetAlertAndDamping(ByVal sensorId As Integer, ByVal alertGate As Integer, ByVal damping As Integer) As Byte()
        If alertGate > 99 Then
            alertGate = 99
        End If
        If damping > 499 Then
            damping = 499
        End If
        damping = damping \ 5
        Return GetSendBytes(EnumHBTQWeightSensorCmd.设定报警阈值和阻尼, sensorId, $"{alertGate.ToString("D2")}{damping.ToString("D2")}")
    End Function
    Public Function GetCmdBytesSensorCorrectQuery(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.校准值查询, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorCorrectSet(ByVal sensorId As Integer, ByVal empty As String, ByVal full As String) As Byte()
        ' ModuleString fits each calibration point to 16 characters.
        Return GetSendBytes(EnumHBTQWeightSensorCmd.校准设置, sensorId, $"{ModuleString.GetFixedStringZeroAF(empty, 16)}{ModuleString.GetFixedStringZeroAF(full, 16)}")
    End Function
    Public Function GetCmdBytesSensorAlertValueSet(ByVal sensorId As Integer, ByVal emptyAD As String, ByVal fullAD As String, ByVal overLoadAD As String) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.载重报警值设置, sensorId, $"{ModuleString.GetFixedStringZeroBF(emptyAD, 4)}{ModuleString.GetFixedStringZeroBF(fullAD, 4)}{ModuleString.GetFixedStringZeroBF(overLoadAD, 4)}")
    End Function
    Public Function GetCmdBytesSensorWeightQuery(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.查询载重值, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorWeightSamplingSet(ByVal sensorId As Integer, ByVal oilOm As ClassOilOm) As Byte()
        ' Sorts the caller's list in place by key, so the pairs go out in ascending order.
        oilOm.OilOmList.Sort(Function(a1, b1) a1.Key.CompareTo(b1.Key))
        Dim sb As New Text.StringBuilder()
        For Each kv As KeyValuePair(Of Decimal, Decimal) In oilOm.OilOmList
            ' The key goes out as a 4-hex-digit integer, and the value is multiplied by 100 first.
            ' Key 10 with value 1.5 gives "000A0096".
            Dim min As Integer = Convert.ToInt32(kv.Key)
            Dim minS As String = min.ToString("X4")
            Dim max As Integer = Convert.ToInt32(kv.Value * 100D)
            Dim maxS As String = max.ToString("X4")
            sb.AppendFormat("{0}{1}", minS, maxS)
        Next
        ' This is a two-digit count, so 2 pairs gives "02" plus 16 hex chars and ten pairs gives
        ' "10".
        Return GetSendBytes(EnumHBTQWeightSensorCmd.载重值标定, sensorId, $"{oilOm.OilOmList.Count.ToString("D2")}{sb.ToString()}")
    End Function
    ''' <summary>
    ''' Puts an ASCII "#000000,STZZ:&lt;n&gt;," header in front of a frame that is already built. n
    ''' is 1-4 for the four listed sensor types and the enum's own byte value for any other type.
    ''' </summary>
    Public Function EscapeSTZZHead(ByVal weightBytes() As Byte, ByVal sensorType As EnumSensorType) As Byte()
        Dim sensorTypeB As Byte = sensorType
        Select Case sensorType
            Case EnumSensorType.一路称重传感器
                sensorTypeB = 1
            Case EnumSensorType.二路称重传感器
                sensorTypeB = 2
            Case EnumSensorType.三路称重传感器
                sensorTypeB = 3
            Case EnumSensorType.四路称重传感器
                sensorTypeB = 4
        End Select
        Dim sb As New Text.StringBuilder
        sb.Append("#000000,STZZ:")
        sb.Append(sensorTypeB)
        sb.Append(",")
        Dim b() As Byte = Text.Encoding.ASCII.GetBytes(sb.ToString)
        ' re is sized to hold both arrays one after the other.
        Dim re(b.Length + weightBytes.Length - 1) As Byte
        Dim index As Integer = 0
        Array.Copy(b, 0, re, index, b.Length)
        index += b.Length
        Array.Copy(weightBytes, 0, re, index, weightBytes.Length)
        Return re
    End Function
    Public Function GetCmdBytesSensorWeightSamplingQuery(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.载重值标定查询, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorIDQuery(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.传感器编码查询, sensorId, "")
    End Function
    Public Function GetCmdBytesSensorIDSet(ByVal sensorId As Integer) As Byte()
        Return GetSendBytes(EnumHBTQWeightSensorCmd.传感器编码设置, sensorId, "")
    End Function
    Private Function EscapeData(ByVal head As String, ByVal cmd As EnumHBTQWeightSensorCmd, ByVal sensorID As String, ByVal subData As String) As Byte()
        ' The checksum covers exactly the characters that come before it in the frame.
        Dim crc As String = GetCrc(head, cmd, sensorID, subData)
        ' For sensor "007" and head HBTQ, the frame is HBTQ, then the command in three hex digits,
        ' then 007, the body, the checksum and CRLF.
        Dim s As String = $"{head}{CInt(cmd).ToString("X3")}{sensorID}{subData}{crc}" & vbCrLf
        Dim b() As Byte = Encoding.ASCII.GetBytes(s)
        Return b
    End Function
    ''' <summary>
    ''' Adds up the ASCII byte values and keeps the low 8 bits as two hex digits, so a sum of 0x1A3
    ''' gives "A3".
    ''' </summary>
    Private Function GetCrc(ByVal head As String, ByVal cmd As EnumHBTQWeightSensorCmd, ByVal sensorID As String, ByVal subData As String) As String
        Dim s As String = head & CInt(cmd).ToString("X3") & sensorID & subData
        Dim crc As Short
        Dim b() As Byte = Encoding.ASCII.GetBytes(s)
        For Each i As Byte In b
            crc += i
        Next
        Return (crc And 255).ToString("X2")
    End Function
End Class
''' <summary>
''' One instance serves one wait: SendCmd blocks while RecSensorData, called from another thread,
''' matches the reply and releases it.
''' </summary>
Public Class ClassSendCmdToWeightSensorSync
    ''' <summary>
    ''' Raised when no matching reply arrived in time; the guid identifies which waiting instance
    ''' timed out.
    ''' </summary>
    Public Event TimeOut(ByVal sender As Object, ByVal guid As String)
    Dim sp As New AutoResetEvent(False)
    Dim _sensorID As String
    Dim _terminalID As String
    Dim _waitSecond As Integer
    Dim _guidValue As String
    ''' <summary>
    ''' This text is returned after vehicleNo when no reply matched.
    ''' </summary>
    Dim _result As String = "发送失败"
    Public ReadOnly Property _guid As String
        Get
            Return _guidValue
        End Get
    End Property
    Private hasRecResultValue As Boolean
    Public ReadOnly Property hasRecResult As Boolean
        Get
            Return hasRecResultValue
        End Get
    End Property
    ''' <summary>
    ''' waitSecond is passed straight to WaitOne, which counts milliseconds, so the default 30000
    ''' waits 30 seconds. Each instance gets its own GUID.
    ''' </summary>
    Public Sub New(Optional ByVal waitSecond As Integer = 30000)
        _waitSecond = waitSecond
        _guidValue = Guid.NewGuid.ToString
    End Sub
    Public Sub RecSensorData(ByVal sensorID As String, ByVal terminalID As String, ByVal result As String, ByVal writeLog As Boolean)
        ' A reply must match both IDs that SendCmd sets. Before SendCmd runs, those IDs are
        ' Nothing, so any reply is logged as unmatched and ignored.
        If sensorID.Equals(_sensorID) AndAlso terminalID.Equals(_terminalID) Then
            If writeLog Then
                ClassMyLog.WriteEntry($"找到terminalID:{terminalID}, sensorID:{sensorID}, result:{result}")
            End If
            hasRecResultValue = True
            _result = result
            ' The AutoResetEvent stays signalled until a wait consumes it, then resets, releasing
            ' one waiter.
            sp.Set()
        Else
            If writeLog Then
                ClassMyLog.WriteEntry($"不匹配terminalID:{terminalID}, sensorID:{sensorID}, result:{result}")
            End If
        End If
    End Sub
    Public Function SendCmd(ByVal terminalID As String, ByVal sensorID As String, ByVal vehicleNo As String) As String
        Try
            _terminalID = terminalID
            _sensorID = sensorID
            ' The outcome is read from hasRecResult rather than from WaitOne's return value.
            sp.WaitOne(_waitSecond)
            If hasRecResult Then
                Return $"{vehicleNo} {_result}"
            End If
            ' On timeout, the TimeOut event fires before the default failure text is returned.
            RaiseEvent TimeOut(Me, _guid)
            Return $"{vehicleNo} {_result}"
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassHBTQWeightSensorManager_ SendCmd")
            ' Unlike the other paths, this one returns the result text without vehicleNo.
            Return _result
        End Try
    End Function
End Class
