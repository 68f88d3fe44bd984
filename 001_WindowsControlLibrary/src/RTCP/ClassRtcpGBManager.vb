' Splits a buffer of stacked RTCP packets into single packets and prints the fields of each one to
' the console. BatchRec parses one common header, raises RecEntirePacket, then repeats on a copy
' of the remaining bytes. The class handles its own event, so each packet is decoded synchronously
' before the next one is split off. The handler switches on the packet type and reads the header's
' recData payload with a running index that starts at the sender SSRC.
Imports CommonDll
Imports NetLibrary

Namespace RTCP
Public Class ClassRtcpGBManager
    ' 用于支持国标的RTCP解析

#Region "...event..."
    Public Event RecEntirePacket(ByVal sender As Object, ByVal recBytes As Byte(), ByVal rtcpBasic As ClassRtcpCommonHeader)
#End Region

    ''' <summary>
    ''' Splitting ends when the tail is empty, or when a header fails to parse, in which case the
    ''' bytes after it are dropped.
    ''' </summary>
    Public Sub BatchRec(recBytes As Byte())
        Try
            Dim mRtcpBasic As New ClassRtcpCommonHeader
            Dim index As Integer = 0

            ' The index that FromBytes leaves behind is taken as the start of the next packet.
            If mRtcpBasic.FromBytes(recBytes, index) Then
                RaiseEvent RecEntirePacket(Me, recBytes, mRtcpBasic)

                ' 递归：取出下一个可能的数据
                If index < recBytes.Length Then
                    ' New Byte(n - 1) has n elements, so the copy holds exactly the tail: a
                    ' 60-byte buffer with index 28 gives a 32-byte array for the next call.
                    Dim mBytes As Byte() = New Byte(recBytes.Length - index - 1) {}
                    Array.Copy(recBytes, index, mBytes, 0, mBytes.Length)
                    BatchRec(mBytes)
                End If
            End If
        Catch ex As Exception
            ' Each call has its own Catch, so a failure ends only that level; packets raised
            ' earlier were already decoded.
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRtcpManager_BatchRec")
        End Try
    End Sub

    Private Sub ClassRtcpManager_RecEntirePacket(ByVal sender As Object, ByVal recBytes As Byte(), ByVal rtcpBasic As ClassRtcpCommonHeader) Handles Me.RecEntirePacket
        Try
            ' Any read past the end of recData throws and is logged by the Catch below.
            Dim mData As Byte() = rtcpBasic.recData
            Dim index As Integer = 0

            Dim pt As EnumRTCPType = rtcpBasic.pt
            Select Case pt
                Case EnumRTCPType.APP
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4

                    ' The 4-byte name sits at offset 4; everything from offset 8 to the end is
                    ' decoded as the application data.
                    Dim s_Name As String = System.Text.Encoding.UTF8.GetString(mData, index, 4)
                    index += 4

                    Dim s_AppData As String = System.Text.Encoding.UTF8.GetString(mData, index, mData.Length - index)

                    Console.WriteLine(String.Format("rec APP ,ssrc:{0}, appName:{1},appContent:{2}",
                                          mSSRCCSRC, s_Name, s_AppData))
                Case EnumRTCPType.BYE
                    ' Only the first SSRC is read; the rest of the payload is not decoded.
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Console.WriteLine(String.Format("rec BYE ,ssrc:{0}, rtcpBasic.rc:{1}",
                                          mSSRCCSRC, rtcpBasic.rc))
                Case EnumRTCPType.RR
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4

                    Dim mReportList As New List(Of ClassRtcpSSRCReportBlock)
                    ' Runs rc times, and not at all when rc is 0. A block whose FromBytes fails is
                    ' left out, and index stays wherever that call left it.
                    For i As Integer = 0 To rtcpBasic.rc - 1
                        Dim mSSRCReportBlock As New ClassRtcpSSRCReportBlock
                        If mSSRCReportBlock.FromBytes(mData, index) Then
                            mReportList.Add(mSSRCReportBlock)
                        End If
                    Next
                    Dim mSb As New System.Text.StringBuilder
                    For Each report In mReportList
                        mSb.Append(report.ToString & ",")
                    Next
                    Console.WriteLine(String.Format("rec RR ,ssrc:{0}, rtcpBasic.rc:{1},reportList:{2}",
                                          mSSRCCSRC, rtcpBasic.rc, mSb.ToString))
                Case EnumRTCPType.SDES
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Dim mItemList As New List(Of ClassRtcpSdesItem)
                    ' The first chunk's SSRC was read above, so later chunks skip their 4-byte
                    ' SSRC here. The Do loop reads items of a type byte, a length byte and that
                    ' many UTF-8 bytes until it reaches a zero type byte, which it does not
                    ' consume.
                    For i As Integer = 0 To rtcpBasic.rc - 1
                        If i > 0 Then
                            index += 4
                        End If
                        Do While mData(index) <> 0
                            Dim mItem As New ClassRtcpSdesItem
                            With mItem
                                .itemType = mData(index)
                                index += 1
                                .itemLen = mData(index)
                                index += 1
                                .content = System.Text.Encoding.UTF8.GetString(mData, index, .itemLen)
                                index += .itemLen
                            End With
                            mItemList.Add(mItem)
                        Loop
                        ' Skips the zero byte and pads to a 32-bit boundary: index 10 gives 10 Mod
                        ' 4 = 2 and moves to 12, while an aligned 12 moves a full 4 to 16.
                        index += 4 - (index Mod 4)
                    Next
                    Dim mSb As New System.Text.StringBuilder
                    For Each item In mItemList
                        mSb.Append(item.ToString)
                    Next
                    Console.WriteLine(String.Format("rec RR ,ssrc:{0}, rtcpBasic.rc:{1},reportList:{2}",
                                          mSSRCCSRC, rtcpBasic.rc, mSb.ToString))
                Case EnumRTCPType.SR
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    ' The SSRC, the 8-byte NTP timestamp and three 4-byte fields take 24 bytes, so
                    ' report blocks start at offset 24.
                    Dim mntpTimeStamp As ULong = GetULongFromByteB(mData, index)
                    index += 8
                    Dim mRtcpTimeStamp As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Dim mSenderPacketCount As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Dim mSenderOctectPacketCount As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Dim mReportList As New List(Of ClassRtcpSSRCReportBlock)
                    For i As Integer = 0 To rtcpBasic.rc - 1
                        Dim mSSRCReportBlock As New ClassRtcpSSRCReportBlock
                        If mSSRCReportBlock.FromBytes(mData, index) Then
                            mReportList.Add(mSSRCReportBlock)
                        End If
                    Next
                    Dim mSb As New System.Text.StringBuilder
                    For Each report In mReportList
                        mSb.Append(report.ToString & ",")
                    Next
                    Console.WriteLine(String.Format(
                        "rec SR ,ssrc:{0}, ntpTimeStamp:{1},rtcTimeStamp:{2}, senderPacketCount:{3}, senderOctectPacketCount:{4}, rtcpBasic.rc:{5},reportList:{6}", mSSRCCSRC, mntpTimeStamp, mRtcpTimeStamp, mSenderPacketCount, mSenderOctectPacketCount, rtcpBasic.rc, mSb.ToString))
                Case Else
                    ' Types not listed above are only written to the log with the header's own
                    ' text.
                    ClassMyLog.WriteEntry("收到未解析的RTCP数据：" & rtcpBasic.ToString)
            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRtcpManager_RecEntirePacket")
        End Try
    End Sub
End Class
End Namespace
