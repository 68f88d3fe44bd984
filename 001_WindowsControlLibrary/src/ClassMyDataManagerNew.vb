Imports CommonDll.ClassMyLog
Imports CommonDll.ModulePublic
Imports NetLibrary.TITCP
Imports NetLibrary
Imports NetLibrary.ModuleEscape

''' <summary>
''' Frames commands as byte packets and splits a received byte stream back into packets, raising an
''' event for each complete packet, unknown command code or run of unusable bytes. A packet is head,
''' sequence number, total length and command code (4 bytes each), body and tail; with three-byte
''' markers the frame alone is 18 bytes. The GetSendCmdForNewClient overloads build a body and pass
''' it to EscapPacket, which stamps the next GetPacketSn value. BatchRecDataWithRemain prepends
''' bytes left from its previous call and BatchRecData parses recursively, so one stream's chunks
''' must reach one instance in arrival order.
''' </summary>
Public Class ClassMyDataManagerNew
    Const pHead As String = "[[["
    ''' <summary>
    ''' Kept as bytes because parsing searches the raw buffer for these markers; the UTF-8 form of
    ''' "[[[" and "]]]" is 3 bytes each.
    ''' </summary>
    Dim pHeadBytes As Byte() = Text.Encoding.UTF8.GetBytes(pHead)

    Const pEnd As String = "]]]"
    Dim pEndBytes As Byte() = Text.Encoding.UTF8.GetBytes(pEnd)

    ''' <summary>
    ''' Last sequence number handed out; only GetPacketSn changes it, so the first packet is
    ''' numbered 1.
    ''' </summary>
    Dim packetSn As Integer = 0


    ''' <summary>
    ''' 获得数据包序列号
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPacketSn() As Integer

        ' If another thread changed packetSn between the read and the exchange, CompareExchange
        ' returns a different value and the step is retried, so no increment is lost; after
        ' Integer.MaxValue the number wraps to 0.
        Dim oldSn, newSn As Integer
        Do
            oldSn = packetSn
            If oldSn < Integer.MaxValue Then
                newSn = oldSn + 1
            Else
                newSn = 0
            End If
        Loop While Threading.Interlocked.CompareExchange(packetSn, newSn, oldSn) <> oldSn
        Return newSn
    End Function
    Public Function EscapPacket(ByVal cmd As AckInfo, ByVal dataBody As Byte()) As Byte()
        ' Size is head + three Int32 fields + body + tail, e.g. a 5-byte body gives 3+12+5+3 = 23
        ' bytes.
        Dim pBytes(pHeadBytes.Length + 4 + 4 + 4 + dataBody.Length + pEndBytes.Length - 1) As Byte
        Dim copyStartIndex = 0
        Dim tmpBytes As Byte()
        '头部
        tmpBytes = pHeadBytes
        Array.Copy(tmpBytes, 0, pBytes, copyStartIndex, tmpBytes.Length)
        copyStartIndex += tmpBytes.Length

        '包序列号
        tmpBytes = ConvertInt32ToArray(GetPacketSn())
        Array.Copy(tmpBytes, 0, pBytes, copyStartIndex, tmpBytes.Length)
        copyStartIndex += tmpBytes.Length

        '整个包总长度
        tmpBytes = ConvertInt32ToArray(pBytes.Length)
        Array.Copy(tmpBytes, 0, pBytes, copyStartIndex, tmpBytes.Length)
        copyStartIndex += tmpBytes.Length

        '命令码
        tmpBytes = ConvertInt32ToArray(cmd)
        Array.Copy(tmpBytes, 0, pBytes, copyStartIndex, tmpBytes.Length)
        copyStartIndex += tmpBytes.Length

        '拷贝数据域
        Array.Copy(dataBody, 0, pBytes, copyStartIndex, dataBody.Length)
        copyStartIndex += dataBody.Length

        '尾部
        tmpBytes = pEndBytes
        Array.Copy(tmpBytes, 0, pBytes, copyStartIndex, tmpBytes.Length)
        copyStartIndex += tmpBytes.Length
        Return pBytes

    End Function

    Public Function GetSendCmdForNewClient(ByVal cmd As AckInfo, ByVal paraList As List(Of String)) As Byte()
        Dim sb As New System.Text.StringBuilder
        ' Parameters are joined with commas, so {"a","b"} becomes "a,b", a 3-byte body and a
        ' 21-byte packet.
        sb.Append(String.Join(",", paraList))
        Dim bodyData = System.Text.Encoding.UTF8.GetBytes(sb.ToString)
        Return EscapPacket(cmd, bodyData)
    End Function

    Public Function GetSendCmdForNewClient(ByVal cmd As AckInfo, ByVal paraStr As String) As Byte()
        Dim bodyData = System.Text.Encoding.UTF8.GetBytes(paraStr)
        Return EscapPacket(cmd, bodyData)
    End Function

    Public Function GetSendCmdForNewClient(ByVal cmd As AckInfo, ByVal sendData As Byte()) As Byte()
        Return EscapPacket(cmd, sendData)
    End Function


    ''' <summary>
    ''' Bytes of an unfinished packet carried between BatchRecDataWithRemain calls; inside
    ''' BatchRecData the ByRef parameter of the same name shadows this field.
    ''' </summary>
    Dim remainData As Byte() = {}
    Public Sub BatchRecDataWithRemain(ByVal data As Byte(), ByVal itcp As TITCP, ByVal startIndex As Integer, ByVal srcData As Byte())
        '先拼接剩余数据，再解析整个字节数组

        Dim tmpRemainData(-1) As Byte
        Dim batchStartIndex = 0
        Dim bigData(remainData.Length + data.Length - 1) As Byte
        Array.Copy(remainData, 0, bigData, batchStartIndex, remainData.Length)
        batchStartIndex += remainData.Length
        Array.Copy(data, 0, bigData, batchStartIndex, data.Length)
        ' startIndex applies to the joined buffer, whose first bytes are the carried remainder.
        BatchRecData(bigData, itcp, startIndex, srcData, tmpRemainData)
        remainData = tmpRemainData
    End Sub


    Public Sub BatchRecData(ByVal data As Byte(), ByVal itcp As TITCP, ByVal startIndex As Integer, ByVal srcData As Byte(), ByRef remainData As Byte())
        Try

            ' 18 is the size of a packet with an empty body; a shorter buffer is reported and kept
            ' whole, since it may be the start of a packet.
            If data.Length < 18 Then
                RaiseEvent recErrorData(itcp, data, data, srcData, "长度不够")
                remainData = data
                Return
            End If
            Dim i As Integer = startIndex
            ' Recursive calls advance the search start past a rejected head; -1 means no head from
            ' there on, and the whole buffer is kept.
            Dim head = GetFlagIndex(data, pHeadBytes, i)
            If head = -1 Then
                RaiseEvent recErrorData(itcp, data, data, srcData, "无头")
                remainData = data
                Return
            End If
            '头部之前有额外的数据
            If head > 0 Then
                ' The reported bytes run from index 0, so after a rejected head they include bytes
                ' before that head too.
                Dim extraData(head - 1) As Byte
                Array.Copy(data, 0, extraData, 0, extraData.Length)
                RaiseEvent recErrorData(itcp, extraData, data, srcData, "头部多出")
            End If

            i = head
            i += pHeadBytes.Length

            Dim packetSn = GetInt32FromByteArray(data, i)
            i += 4
            '整个包的长度
            Dim packetLen As Integer = GetInt32FromByteArray(data, i)
            i += 4

            ' A length below the empty-body frame can't be a packet, so this "[[[" is treated as
            ' data and the scan resumes one byte later.
            If packetLen < pHeadBytes.Length + 4 + 4 + 4 + pEndBytes.Length Then
                BatchRecData(data, itcp, head + 1, srcData, remainData)
                Return
            End If

            If data.Length < packetLen Then
                remainData = data
                Return
            End If

            If head + packetLen > data.Length Then
                remainData = data
                Return
            End If
            ' The tail must fill exactly the last 3 bytes of the declared length: with head 2 and
            ' packetLen 23 it must start at 2+23-3 = 22.
            Dim pEndIndex = GetFlagIndex(data, pEndBytes, head + packetLen - pEndBytes.Length)
            '尾部不对，则继续分析
            If pEndIndex <> head + packetLen - pEndBytes.Length Then
                BatchRecData(data, itcp, head + 1, srcData, remainData)

            Else
                Dim entirePacketData(packetLen - 1) As Byte
                Array.Copy(data, head, entirePacketData, 0, packetLen)
                '获得命令码
                Dim cmdInt As Integer
                cmdInt = GetInt32FromByteArray(data, i)
                i += 4
                If [Enum].IsDefined(GetType(AckInfo), cmdInt) = False Then
                    '命令码不存在
                    Dim dataBody(packetLen - pHeadBytes.Length - pEndBytes.Length - 4 - 4 - 4 - 1) As Byte
                    Array.Copy(data, i, dataBody, 0, dataBody.Length)
                    RaiseEvent recUnkownCmd(itcp, cmdInt, dataBody, entirePacketData, srcData, packetSn)
                Else

                    Dim dataBody(packetLen - pHeadBytes.Length - pEndBytes.Length - 4 - 4 - 4 - 1) As Byte
                    Array.Copy(data, i, dataBody, 0, dataBody.Length)
                    RaiseEvent recEntirePacket(itcp, cmdInt, dataBody, entirePacketData, srcData, packetSn)
                End If


                '继续分析包之后的数据
                i = head + packetLen
                If data.Length > i Then
                    ' Bytes after the packet are copied to a new array and parsed from 0, so each
                    ' complete packet, like each rejected head, adds one recursion level.
                    Dim remData(data.Length - i - 1) As Byte
                    Array.Copy(data, i, remData, 0, remData.Length)
                    BatchRecData(remData, itcp, 0, srcData, remainData)
                End If

            End If


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "BatchRecData_ClassMyDataManagerNew")
        End Try
    End Sub


    Public Event recEntirePacket(ByVal sender As Object, ByVal cmd As AckInfo, ByVal dataBody As Byte(), ByVal entirePacket As Byte(),
                                 ByVal srcData As Byte(), ByVal packetSn As Int32)
    Public Event recUnkownCmd(ByVal sender As Object, ByVal cmd As Int32, ByVal dataBody As Byte(), ByVal entirePacket As Byte(),
                               ByVal srcData As Byte(), ByVal packetSn As Int32)
    Public Event recErrorData(ByVal sender As Object, ByVal dataBody As Byte(), ByVal entirePacket As Byte(), ByVal srcData As Byte(), ByVal errDesc As String)


End Class
