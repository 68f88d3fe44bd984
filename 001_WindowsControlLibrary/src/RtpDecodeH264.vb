Imports NetLibrary
Imports CommonDll
Imports WindowsControlLibrary.RTP
Imports WindowsControlLibrary.GBPlatform

''' <summary>
''' Turns the payload of one ClassRTPGB into H.264 bytes prefixed with the 3-byte start code 00 00
''' 01. The returned text only reports which path ran, and it is empty after an unexpected
''' exception.
''' </summary>
Public Class RtpDecode2H264
    Dim frameHead() As Byte = {0, 0, 1}

    Public Function BatchRec(ByVal p As ClassRTPGB, ByRef outPut() As Byte) As String

        Try

            Dim b As Byte() = p.dataBody
            Dim index As Int32 = 0
            '**************************H264格式**********************************
            '按照H.264编码的标准，每个NALU的第一个字节为每个NALU的头，在第一个字节中，从高位开始，第1位为禁止位，一般设置为0，第2-3位为参考级别，标明这个NALU的重要性，数值越大越重要，解码器在解码处理不过来的时候可以丢掉不重要的片，保证解码器不会崩溃，第4-8位为类型域，标明NALU单元的类型。
            ' 如果1-23为简单的NALU, 24-28为组合的NALU, 29-31为片的NALU,下面为各自的格式

            'header.type 1 to 23 ....................................
            'nalu  0 .. N   
            '****************************************************************************
            'STAP-A的格式
            '0                   1                   2                   3
            '0 1 2 3 4 5 6 7 8 9 0 1 2 3 4 5 6 7 8 9 0 1 2 3 4 5 6 7 8 9 0 1
            '+---------------------------------------------------------------+
            '|                          RTP Header                           |
            '+---------------------------------------------------------------+
            '|STAP-A NAL HDR | NAL unit 1 size             | NAL unit 1      |
            '+---------------------------------------------------------------+
            '|               | NAL unit 1                                    |
            '+                                                               +
            '|                              +---------------------------------
            '                               |         STAP-B NAL HDR          |
            '+-------------------------------+-------------------------------+
            '|            NAL unit 2 size    |  NAL unit 2                   |
            '+-------------------------------+                               +
            '|                                                               |
            '+                               +--------------------------------+
            '                                | ... |
            '+-------------------------------+
            'Optional RTP padding

            'header.type 24 ...................................
            'size0 size1 nalu 0 size2 naul 1 ... sizeN nalu N

            '*******************************************************************************************

            ' 分片数据单元指示单元（FU Indicator）其内容如下：
            '0 1 2 3 4 5 6 7
            '+-+-+-+-+-+-+-+-+
            '|F|NRI|  Type   |
            '+---------------+
            'F： 1bit  0,禁止位，RFC1984中规定的， 不修改
            'NRI: 2bit  代表当前NALU的重要性，从0 00到3 11，数值越大越重要
            '取值     0           00  ：此NALU的丢失不会影响图像的参考
            '1 to 2    01 10   ：此NALU的丢失可能会影响一点点图像的质量
            '3         11          ：此NALU十分重要，需要加以保护防止丢失


            ' Type: 5 bits 分片类型 保留，用0
            ' +---------------+
            ' |0|1|1|1|0|0|0|0|  FU indicator
            ' +---------------+


            '分片数据单元头(FU Header)，其内容如下：   分片类型
            '         0 1 2 3 4 5 6 7
            '        +-+-+-+-+-+-+-+-+
            '        |S|E|R|  Type   |
            '        +---------------+

            '      S: 1 bit   分片开始标识，如果是分片的第一片，设置，其他的为0
            '      E: 1 bit   分片结束标识，如果是分片的最后一片，设置，其他的为0
            '      R: 1 bit   保留
            ' Type: 5 bits 分片类型 保留，用0
            ' +---------------+
            ' |1|0|0|0|0|1|0|1|  FU header(头后面的是数据)

            Dim header As Nalu_Header = New Nalu_Header
            ' An empty dataBody throws here. The outer catch logs it and returns "" with outPut
            ' untouched.
            header.FromByte(b(index))
            index += 1

            ' Cases follow the type value as Nalu_Header.FromByte extracts it.
            Select Case header.type
                Case 0
                    ' Assigning the array shares it with the packet, so writing into outPut also
                    ' changes p.dataBody. The other direct-copy cases behave the same way.
                    outPut = p.dataBody
                    Return "直接复制，这个包有错误，0无定义"
                Case 1 To 23 '----------------------------------------------------------------------------------
                    ' The output is the start code plus the whole body, because the header byte is
                    ' copied back unchanged. For example, a 10-byte body gives 13 bytes.
                    ReDim outPut(frameHead.Length + 1 + p.dataBody.Length - 1 - index)
                    Try

                        Dim i As Int32 = 0
                        '写标记位
                        Array.Copy(frameHead, 0, outPut, i, frameHead.Length)
                        i += frameHead.Length
                        outPut(i) = header.headByte
                        i += 1

                        Array.Copy(p.dataBody, index, outPut, i, p.dataBody.Length - index)
                    Catch ex As Exception
                        ' Errors in this copy are logged, but the single-packet text is still
                        ' returned.
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "RtpDecode2H264_ batchRec1to23")
                    End Try

                    Return "已解析，当前包为单包"
                Case 24 'stap-a再解析---------------------------------------------------------------------------------
                    ReDim outPut(frameHead.Length + p.dataBody.Length - 1)
                    Try

                        Dim indexDest As Int32 = 0

                        index = 1 ' the sizes start after the STAP-A NAL header
                        Dim hasLen As Int32 = p.dataBody.Length - 1
                        Dim dataLen As Int32 = 0
                        While hasLen > 0
                            dataLen = ModulePacket.GetShortFromByteArray(p.dataBody, index)
                            index += 2
                            hasLen -= 2

                            ReDim Preserve outPut(indexDest + frameHead.Length + dataLen - 1)
                            Array.Copy(frameHead, 0, outPut, indexDest, frameHead.Length)
                            indexDest += 3
                            Array.Copy(p.dataBody, index, outPut, indexDest, dataLen)
                            indexDest += dataLen
                            index += dataLen
                            hasLen -= dataLen
                        End While

                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "RtpDecode2H264_ batchRec24")
                    End Try
                    ' The \n in these texts stays as a backslash followed by n, because VB strings
                    ' have no escape sequences.
                    Return "已解析，当前包为STAP-A\n"
                Case 25 '----------------STAP-B、MTAP24、MTAP24 暂不解析
                    outPut = p.dataBody
                    Return "直接复制，当前包为STAP-B\n"
                Case 26
                    outPut = p.dataBody
                    Return "直接复制，当前包为MTAP16\n"

                Case 27
                    outPut = p.dataBody
                    Return "直接复制，当前包为MTAP24\n"

                Case 28 To 29
                    Try
                        ' The FU indicator is the first byte, the one read above as the NAL header.
                        Dim fuIndicator As New Fu_Indicator
                        fuIndicator.FromByte(header.headByte)
                        Dim fuHeader As New Fu_Header
                        fuHeader.FromByte(b(index))
                        index += 1

                        ' Fragment position comes from the packet's split flag, not from the S and
                        ' E bits of the FU header.
                        Select Case p.splitFlag
                            Case EnumGBVideoSplitFlag.分包处理时最后一个包
                                Dim arr(p.dataBody.Length - 1 - index) As Byte
                                Dim i = 0
                                Array.Copy(p.dataBody, index, arr, i, p.dataBody.Length - index)
                                outPut = arr

                            Case EnumGBVideoSplitFlag.分包处理时的中间包
                                Dim arr(p.dataBody.Length - 1 - index) As Byte
                                Dim i = 0
                                Array.Copy(p.dataBody, index, arr, i, p.dataBody.Length - index)
                                outPut = arr
                            Case EnumGBVideoSplitFlag.分包处理时第一个包
                                Dim outPutTemp(frameHead.Length + 1 + p.dataBody.Length - 1 - index) As Byte
                                Dim i = 0
                                Array.Copy(frameHead, 0, outPutTemp, i, frameHead.Length)
                                i += frameHead.Length
                                ' The first fragment rebuilds the NAL header from the indicator's
                                ' f and nri and the FU header's type, with F in bit 7 and NRI in
                                ' bits 5-6. For example, f = 0, nri = 3 and type = 5 give 0x65.
                                outPutTemp(i) = (fuIndicator.f << 7) Or (fuIndicator.nri << 5) Or fuHeader.type
                                i += 1
                                Array.Copy(p.dataBody, index, outPutTemp, i, p.dataBody.Length - index)
                                outPut = outPutTemp

                            Case EnumGBVideoSplitFlag.原子包不可被拆分

                                '这种情况不存在
                        End Select

                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "RtpDecode2H264_ batchRec2829")
                    End Try

                    Return "已解析，当前包为FU-A分片包,{0}" & [Enum].GetName(GetType(EnumGBVideoSplitFlag), p.splitFlag)

                Case Else
                    outPut = p.dataBody
                    Return "直接复制，这个包有错误，30-31 没有定义\n"

            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RtpDecode2H264_ batchRec" & ex.StackTrace)
        End Try
        Return ""
    End Function


End Class

''' <summary>
''' FromByte reads f from bit 7, nri from bits 5-6 and type from bits 0-4, and keeps the raw byte in
''' headByte. For example, 0x7C gives nri 3 and type 28. ToBytes packs the same layout, so FromByte
''' followed by ToBytes returns the original byte.
''' </summary>
Public Class Nalu_Header
    Public Property headByte As Byte
    Public Function ToBytes() As Byte
        Return (f << 7) Or (nri << 5) Or type
    End Function


    Public Sub FromByte(ByVal b As Byte)
        f = b >> 7 And &H1
        nri = b >> 5 And &H3
        type = b And &H1F
        headByte = b
    End Sub

    Public Property type As Byte
    Public Property nri As Byte
    Public Property f As Byte


End Class

''' <summary>
''' Uses the same bit layout as Nalu_Header (f bit 7, nri bits 5-6, type bits 0-4), and ToBytes
''' packs it back the same way.
''' </summary>
Public Class Fu_Indicator
    Public Sub FromByte(ByVal b As Byte)
        f = b >> 7 And &H1
        nri = b >> 5 And &H3
        type = b And &H1F
    End Sub

    Public Function ToBytes() As Byte
        Return (f << 7) Or (nri << 5) Or type
    End Function

    Public Property type As Byte
    Public Property nri As Byte
    Public Property f As Byte

End Class

''' <summary>
''' FromByte reads s from bit 7, e from bit 6, r from bit 5 and type from bits 0-4.
''' </summary>
Public Class Fu_Header
    Public Sub FromByte(ByVal b As Byte)

        s = b >> 7 And &H1
        e = b >> 6 And &H1
        r = b >> 5 And &H1
        type = b And &H1F
    End Sub

    Public Function ToBytes() As Byte
        Return (s << 7) Or (e << 6) Or (r << 5) Or type
    End Function

    Public Property type As Byte
    Public Property r As Byte
    Public Property e As Byte
    Public Property s As Byte

End Class
