Imports CommonDll, NetLibrary

Namespace RTCP


    ''' <summary>
    ''' One 24-byte reception report block. The properties are declared in the reverse of the order
    ''' FromBytes reads them from the wire.
    ''' </summary>
    Public Class ClassRtcpSSRCReportBlock
        Public Property dlsr As Integer

        Public Property lsr As Integer

        ''' <summary>
        ''' 32bits 	Defines the inter-arrival jitter for the RTP data packets transmitted by SSRC_n.
        ''' The inter-arrival jitter field is an estimate of the smoothed value 
        ''' of the mean and variance of the network transit time of the RTP data packets. 
        ''' For the interarrival jitter computation, packets from different 
        ''' sources must be sequenced so as to calculate the relative transit time for a pair of packets.
        ''' 
        ''' the inter-arrival jitter field is an estimate of the statistical variance of 
        ''' the RTP data packet inter - arrival time.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property interarrivalJitter As Integer

        ''' <summary>
        ''' highest sequence number received
        ''' The lower 16 bits contain the highest sequence
        ''' number received in an RTP data packet from SSRC_n, and the higher 16 bits are extended bits for the
        ''' highest sequence number, while the extended bits are increased when the sequence number restarts
        ''' from zero.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property extHighestSeqNumRcv As Integer

        ''' <summary>
        ''' 24	bits 	Defines the total number of 
        ''' RTP data packets from SSRC_n that have been lost since the beginning
        ''' of reception. 
        ''' if A sends 10 packets to B and 2 were lost. From B's perspective the cumulative value for A would be 2. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property cumulativeLostNum As Integer

        ''' <summary>
        ''' the fraction of RTP data packets from SSRC_n lost since the previous SR packet was sent.
        ''' if A sends 10 packets to B and 2 were lost. From B's perspective the 
        ''' value for A would be (256 * 2) / 10 = 51.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property fractionLost As Byte

        ''' <summary>
        ''' 32 bits 	The SSRC identifier of the source to which the information in this reception report block pertains.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property ssrcResource As Integer

        ''' <summary>
        ''' Reads 24 bytes from srcIndex: SSRC, fraction lost, a 3-byte cumulative lost count, then
        ''' four 32-bit fields. srcIndex moves past the block only on success. A short buffer throws
        ''' inside, is logged, and returns False with srcIndex unchanged.
        ''' </summary>
        Public Function FromBytes(ByVal recBytes() As Byte, ByRef srcIndex As Integer) As Boolean
            Try
                Dim tmpIndex As Integer = srcIndex
                Me.ssrcResource = GetInt32FromByteArray(recBytes, tmpIndex)
                tmpIndex += 4

                Me.fractionLost = recBytes(tmpIndex)
                tmpIndex += 1

                ' The cumulative lost count is 24 bits, most significant byte first, so bytes 00
                ' 01 02 give 258. Only 24 bits are assembled, so the result stays between 0 and
                ' 16777215.
                Dim tmpNum As Integer = recBytes(tmpIndex)
                tmpNum <<= 8
                tmpIndex += 1
                tmpNum += recBytes(tmpIndex)
                tmpNum <<= 8
                tmpIndex += 1
                tmpNum += recBytes(tmpIndex)
                tmpIndex += 1
                Me.cumulativeLostNum = tmpNum

                Me.extHighestSeqNumRcv = GetInt32FromByteArray(recBytes, tmpIndex)
                tmpIndex += 4

                Me.interarrivalJitter = GetInt32FromByteArray(recBytes, tmpIndex)
                tmpIndex += 4

                Me.lsr = GetInt32FromByteArray(recBytes, tmpIndex)
                tmpIndex += 4

                Me.dlsr = GetInt32FromByteArray(recBytes, tmpIndex)
                tmpIndex += 4

                srcIndex = tmpIndex
                Return True
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassRtcpSSRCReportBlock_FromBytes")
            End Try
            Return False
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("ssrcResource:{0},fractionLost:{1},cumulativeLostNum:{2},extHighestSeqNumRcv:{3},interarrivalJitter:{4},lsr:{5},dlsr:{6}", _
                                 ssrcResource, fractionLost, cumulativeLostNum, extHighestSeqNumRcv, interarrivalJitter, lsr, dlsr)
        End Function
    End Class
    ''' <summary>
    ''' 5.1 RTCP Common Header
    ''' Format of the RTCP header:
    ''' Version (V):	2 bits 	Identifies the RTCP version number. This document describes version 2, which is the same as the RTP version number.
    ''' Padding (P)	1 bit 	
    ''' Indicates if there are extra padding bytes at the end of the SR block which are not control information but are included in the length field. If the padding bit is set, the last byte of the packet contains the number of padding bytes that were added (including itself). Padding may be needed by some encryption algorithms with fixed block sizes or for carrying several RTCP packets in a lower layer protocol data unit.
    ''' Reception report count (RC):	5 bits 	Is the number of reception report blocks included in the SR block. A value zero is valid.
    ''' Packet type (PT)	8 bits 	Is the RTCP packet type. For SR blocks, this is the constant 200.
    ''' Length	16 bits 	Is the length of this RTCP packet, including padding, but excluding the first RTCP header, 
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassRtcpCommonHeader


        ''' <summary>
        ''' Holds the body that follows the 4-byte header. It is resized to dataLen on every parse,
        ''' before the copy runs.
        ''' </summary>
        Public Property recData() As Byte() = New Byte() {}
        Public Property dataLen As Integer
        Public Property pt As EnumRTCPType
        Public Property rc As Byte

        Public Property pFlag As Byte
        Public Property vFlag As Byte
        ''' <summary>
        ''' 文件流解析
        ''' </summary>
        ''' <param name="srcIndex"></param>
        ''' <param name="recBytes"></param>
        ''' <returns></returns>
        ''' <remarks>从流恢复信息</remarks>
        Public Function FromBytes(ByVal recBytes() As Byte, ByRef srcIndex As Integer) As Boolean
            Try
                ' Parsing starts at srcIndex, which moves on by the bytes consumed: 4 plus the
                ' body length.
                Dim tmpIndex As Integer = srcIndex
                ' This check covers only the 4-byte header. If the body is shorter than the length
                ' field says, Array.Copy throws, which is logged and returns False.
                If recBytes.Length - srcIndex < 4 Then
                    Return False
                End If

                ' In the first byte, the version is in the top 2 bits, padding in bit 5 and the
                ' report count in the low 5 bits. For example, 0x81 gives v=2, p=0, rc=1.
                Dim tempValue As Byte = recBytes(tmpIndex)
                Me.vFlag = (tempValue >> 6) And &H3
                Me.pFlag = (tempValue >> 5) And &H1
                Me.rc = (tempValue >> 0) And &H1F
                tmpIndex += 1

                Me.pt = CType(recBytes(tmpIndex), EnumRTCPType)

                tmpIndex += 1

                ' The length field counts 32-bit words, so a value of 6 becomes 24 bytes.
                Me.dataLen = (CType(GetShortFromByteArray(recBytes, tmpIndex), Short) * 4)
                tmpIndex += 2
                Array.Resize(Me.recData, dataLen)
                Array.Copy(recBytes, tmpIndex, Me.recData, 0, Me.recData.Length)
                tmpIndex += dataLen
                ' srcIndex is written last, so it stays unchanged whenever parsing fails.
                srcIndex = tmpIndex
                Return True
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassRtcpBasic_FromBytes")
            End Try
            Return False

        End Function
        Public Overrides Function ToString() As String
            ' pt is printed twice, first by its enum name and then as its numeric value.
            Return String.Format("v:{0},pt:{1},rc:{2},pt:{3},dataLen:{4},data:{5},", _
                vFlag, System.Enum.GetName(GetType(EnumRTCPType), pt), rc, pt, dataLen, BitConverter.ToString(recData))
        End Function
    End Class

End Namespace
