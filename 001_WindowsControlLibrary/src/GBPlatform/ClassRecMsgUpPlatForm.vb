Imports NetLibrary
Imports CommonDll
Imports ClassLibraryGB
Namespace GBPlatform
''' <summary>
''' Decoded header and body of one frame received from the upper platform. ClassRecMsgUpPlatForm
''' fills it and passes it on through its RecEntirePacket event.
''' </summary>
Public Class MsgContentPlatform
    Public Property TITCP As New TITCP("MsgContentPlatform")

    Public Property MsgID As GBUpPlatFormDataType '消息ID word(16)
    Public Property EncryptKey As Integer
    Public Property EnCryptFlag As EnumGBIsEncrypt '消息体加密方式
    Public Property MsgLen As Integer '消息体长度 dword(32)
    Public Property SubPacketTotal As UInt16 '子包的总数
    Public Property SubPacketSerialNo As UInt16 '子包的流水号，只有分包时才必须
    Public Property centerID As Integer
    Public Property SerialNo As Integer
    Public Property Msgbody As Byte()

    Private pVersionFlag As String
    Public ReadOnly Property VersionFlag As String
        Get
            Return pVersionFlag
        End Get
    End Property
    ''' <summary>
    ''' Formats the three version bytes as "V" followed by dotted decimals; for example, bytes 1, 2,
    ''' 15 become "V1.2.15". GetVersionFlag turns that string back into bytes.
    ''' </summary>
    Public Sub SetVersionFlag(vfArray As Byte())
        pVersionFlag = $"V{vfArray(0)}.{vfArray(1)}.{vfArray(2)}"
    End Sub
    ''' <summary>
    ''' Reverses SetVersionFlag, so SetVersionFlag must have run first or the stored flag is
    ''' Nothing. Each of the first three parts must parse as a byte (0–255) or CByte throws.
    ''' </summary>
    Public Function GetVersionFlag() As Byte()
        Dim strlst = pVersionFlag.Replace("V", "").Split(".")
        Dim versionArray(2) As Byte
        Dim i = 0
        versionArray(i) = CByte(strlst(i))
        i += 1
        versionArray(i) = CByte(strlst(i))
        i += 1
        versionArray(i) = CByte(strlst(i))
        Return versionArray
    End Function
    ''' <summary>
    ''' Applies the same parsing to a version string supplied by the caller; for example, "V2.0.1"
    ''' gives 2, 0, 1.
    ''' </summary>
    Public Function GetVersionFlag(ver As String) As Byte()
        Dim strlst = ver.Replace("V", "").Split(".")
        Dim versionArray(2) As Byte
        Dim i = 0
        versionArray(i) = CByte(strlst(i))
        i += 1
        versionArray(i) = CByte(strlst(i))
        i += 1
        versionArray(i) = CByte(strlst(i))
        Return versionArray
    End Function

End Class
Public Class ClassRecMsgUpPlatForm
    ''' <summary>
    ''' Frame delimiters: a frame begins at 0x5B and ends at the next 0x5D after it.
    ''' </summary>
    Public Enum Flag
        platHeadFlag = &H5B '头标识
        platEndFlag = &H5D '尾标识
        platHeadReplaceFlag = &H5A
        platEndReplaceFlag = &H5E
    End Enum
    ''' <summary>
    ''' 批量接收完整数据包
    ''' </summary>
    ''' <param name="recBytes">接收到的上级平台的数据</param>
    ''' <param name="remainBytes">接收到的数据 去掉结尾合法的数据之后剩余的部分</param>
    ''' <param name="TITCP"></param>
    ''' <param name="dataRecSrc">数据来源</param>
    Public Sub BatchRecEntirePacket(
                                   ByVal recBytes() As Byte,
                                   ByRef remainBytes() As Byte,
                                   ByVal TITCP As TITCP,
                                   ByVal dataRecSrc As String)
        ' Scans the buffer for complete frames and hands each frame's inner bytes to the private
        ' overload. remainBytes receives the bytes after the last end byte, which are not yet part
        ' of any complete frame.
        Try
            Dim packetStartIndex As Integer = -1
            Dim packetEndIndex As Integer = -1
            For i As Integer = 0 To recBytes.Length - 1
                ' A later head byte replaces any earlier start, so bytes between two head bytes
                ' with no end byte between them are dropped.
                If Flag.platHeadFlag = recBytes(i) Then
                    packetStartIndex = i
                ElseIf packetStartIndex >= 0 AndAlso Flag.platEndFlag = recBytes(i) Then
                    ' The frame copy includes both delimiters; for example, a head at index 3 and
                    ' an end at index 12 give a 10-byte frame.
                    Dim entirePacket(i - packetStartIndex) As Byte
                    Array.Copy(recBytes, packetStartIndex, entirePacket, 0, entirePacket.Length)
                    packetEndIndex = i
                    ' Frames of three bytes or fewer are ignored. tmpBytes holds Length − 2 bytes,
                    ' the frame minus its two delimiters; for example, a 10-byte frame yields 8
                    ' bytes.
                    If entirePacket.Length > 3 Then
                        Dim tmpBytes(entirePacket.Length - 3) As Byte
                        Array.Copy(entirePacket, 1, tmpBytes, 0, tmpBytes.Length)
                        ' Clearing the start means the next frame needs its own head byte; an end
                        ' byte with no head before it is ignored.
                        packetStartIndex = -1
                        BatchRecEntirePacket(tmpBytes, TITCP, entirePacket, dataRecSrc)
                        If recBytes.Length > i Then
                            Dim tmp(recBytes.Length - i - 1) As Byte
                            Array.Copy(recBytes, i, tmp, 0, tmp.Length)
                        End If
                    End If
                End If
            Next

            ' remainBytes is assigned only if some frame ended; otherwise it keeps whatever the
            ' caller passed in. For example, 20 bytes with the last end at index 14 leave the 5
            ' bytes at indexes 15–19, and an end at the final index leaves an empty array.
            If packetEndIndex <> -1 Then
                Dim remainBytes2(recBytes.Length - packetEndIndex - 1 - 1) As Byte
                Array.Copy(recBytes, packetEndIndex + 1, remainBytes2, 0, remainBytes2.Length)
                remainBytes = remainBytes2
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetEntirePacket")
        End Try
    End Sub

    ''' <summary>
    ''' Unescapes the inner bytes, checks the CRC, parses the 22-byte header and raises
    ''' RecEntirePacket, or raises RecErrorPacket on a CRC mismatch. Exceptions are logged together
    ''' with the frame in hex.
    ''' </summary>
    Private Sub BatchRecEntirePacket(
                                     ByVal tmpBytes() As Byte,
                                     ByVal TITCP As TITCP,
                                     ByVal entirePacket() As Byte,
                                     ByVal dataRecSrc As String)
        Try
            tmpBytes = GetUnEscapPF(tmpBytes)
            ' The last two bytes are the CRC; the bytes before them are the data it covers.
            Dim tmpValidBytes(tmpBytes.Length - 2 - 1) As Byte
            Array.Copy(tmpBytes, 0, tmpValidBytes, 0, tmpValidBytes.Length)
            Dim crcBytes = NetLibrary.ModuleCRC.CRC16CCITTFFFF(tmpValidBytes)
            Dim datapos As Integer = 0

            ' crcBytes(0) is matched against the final byte and crcBytes(1) against the one before
            ' it. On a mismatch the raw frame, delimiters included, goes to RecErrorPacket and
            ' nothing else is raised.
            If crcBytes(0) = tmpBytes(tmpBytes.Length - 1) And crcBytes(1) = tmpBytes(tmpBytes.Length - 2) Then
                Console.WriteLine("")
            Else
                RaiseEvent RecErrorPacket(Me, entirePacket)
                Return
            End If
            datapos = 0
            ' Header layout: length 4, serial 4, message ID 2, center ID 4, version 3, encryption
            ' flag 1, key 4, which is 22 bytes in total before the body.
            Dim entirepacketLen As Integer = GetDWordFromByte(tmpValidBytes, datapos)
            datapos += 4

            Dim sn As Integer = GetDWordFromByte(tmpValidBytes, datapos)
            datapos += 4

            Dim commandIdentity As UInt16 = GetWordFromByte(tmpValidBytes, datapos)
            datapos += 2

            Dim centerID As Integer = GetDWordFromByte(tmpValidBytes, datapos)
            datapos += 4

            Dim versionFlag(2) As Byte
            Array.Copy(tmpValidBytes, datapos, versionFlag, 0, versionFlag.Length)
            datapos += versionFlag.Length

            Dim EncryptFlag As EnumGBIsEncrypt = tmpValidBytes(datapos)
            datapos += 1
            Dim nEncryptKey As Integer = GetDWordFromByte(tmpValidBytes, datapos)
            datapos += 4

            Dim msgContPf As New MsgContentPlatform
            msgContPf.TITCP = TITCP
            msgContPf.EnCryptFlag = EncryptFlag
            msgContPf.EncryptKey = nEncryptKey
            msgContPf.MsgID = commandIdentity
            msgContPf.MsgLen = entirepacketLen
            msgContPf.SerialNo = sn
            msgContPf.centerID = centerID

            msgContPf.SetVersionFlag(versionFlag)
            ' Whatever follows the header is the body. If the data ends right after the header,
            ' the body is empty and the event is still raised. For example, 30 valid bytes give an
            ' 8-byte body.
            If tmpValidBytes.Length >= datapos Then
                '数据体	W个字节	消息头后紧接着是数据体，其内容和格式由不同的消息来定义，对于同一种消息，其内容和格式可以随版本号进行修改
                Dim msgBody(tmpValidBytes.Length - datapos - 1) As Byte
                Array.Copy(tmpValidBytes, datapos, msgBody, 0, msgBody.Length)
                If msgContPf.EnCryptFlag = EnumGBIsEncrypt.RSA加密 Then
                    ClassLibraryGB.ModulePublic.encrypt(CUInt(msgContPf.EncryptKey), msgBody)
                End If
                msgContPf.Msgbody = msgBody

                ' Subscribers get the raw frame bytes in the sender argument, not this object.
                RaiseEvent RecEntirePacket(entirePacket, msgContPf, dataRecSrc)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "BatchEntirePacket2" & BitConverter.ToString(entirePacket))
        End Try
    End Sub

    ''' <summary>
    ''' For this event, sender carries the full raw frame, mc the decoded message, and dataRecSrc
    ''' the source label passed to the public method.
    ''' </summary>
    Public Event RecEntirePacket(sender As Object, mc As MsgContentPlatform, dataRecSrc As String)
    Public Event RecErrorPacket(sender As Object, recBytes As Byte())

End Class
End Namespace
