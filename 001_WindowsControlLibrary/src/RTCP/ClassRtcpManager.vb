' Decodes compound RTCP buffers and writes each packet's fields to the console. BatchRec peels one
' packet off the front by parsing its common header, raises RecEntirePacket, and calls itself on a
' copy of what is left. The class's own handler for that event decodes the packet before control
' returns, so packets are handled in buffer order. Decoding reads the header's recData at offsets
' counted from its sender SSRC, and it logs packet types it does not cover.
Imports CommonDll
Imports NetLibrary

Namespace RTCP
Public Class ClassRtcpManager

#Region "...event..."
    Public Event RecEntirePacket(ByVal sender As Object, ByVal recBytes As Byte(), ByVal rtcpBasic As ClassRtcpCommonHeader)
#End Region

    ''' <summary>
    ''' Ends when a header fails to parse, leaving any later bytes unread, or when nothing remains
    ''' after the parsed packet.
    ''' </summary>
    Public Sub BatchRec(recBytes As Byte())
        Try
            Dim mRtcpBasic As New ClassRtcpCommonHeader
            Dim index As Integer = 0

            ' Everything from the index left by FromBytes onward is treated as further packets.
            If mRtcpBasic.FromBytes(recBytes, index) Then
                RaiseEvent RecEntirePacket(Me, recBytes, mRtcpBasic)

                ' 递归：取出下一个可能的数据
                If index < recBytes.Length Then
                    ' The upper bound is length - index - 1, giving length - index elements: with
                    ' 48 bytes and index 20, the next call receives 28.
                    Dim mBytes As Byte() = New Byte(recBytes.Length - index - 1) {}
                    Array.Copy(recBytes, index, mBytes, 0, mBytes.Length)
                    BatchRec(mBytes)
                End If
            End If
        Catch ex As Exception
            ' A failure is caught at the level where it occurs; earlier packets were already
            ' decoded and are unaffected.
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRtcpManager_BatchRec")
        End Try
    End Sub

    Private Sub ClassRtcpManager_RecEntirePacket(ByVal sender As Object, ByVal recBytes As Byte(), ByVal rtcpBasic As ClassRtcpCommonHeader) Handles Me.RecEntirePacket
        Try
            ' Reads beyond recData raise an exception that the Catch below logs, which ends
            ' decoding of this packet only.
            Dim mData As Byte() = rtcpBasic.recData
            Dim index As Integer = 0

            Dim pt As EnumRTCPType = rtcpBasic.pt
            Select Case pt
                Case EnumRTCPType.APP
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4

                    ' The name occupies offsets 4 to 7; the application data is whatever follows,
                    ' decoded as UTF-8.
                    Dim s_Name As String = System.Text.Encoding.UTF8.GetString(mData, index, 4)
                    index += 4

                    Dim s_AppData As String = System.Text.Encoding.UTF8.GetString(mData, index, mData.Length - index)

                    Console.WriteLine(String.Format("rec APP ,ssrc:{0}, appName:{1},appContent:{2}",
                                          mSSRCCSRC, s_Name, s_AppData))
                Case EnumRTCPType.BYE
                    ' Only the first SSRC is decoded; rc is printed without reading any further
                    ' entries.
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    Console.WriteLine(String.Format("rec BYE ,ssrc:{0}, rtcpBasic.rc:{1}",
                                         mSSRCCSRC, rtcpBasic.rc))
                Case EnumRTCPType.RR
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4

                    Dim mReportList As New List(Of ClassRtcpSSRCReportBlock)
                    ' Each FromBytes call continues from index. Failed blocks are dropped, but the
                    ' loop still makes rc attempts, and rc = 0 yields an empty list.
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
                    ' An item is a type byte, a length byte (0–255) and that many UTF-8 bytes. For
                    ' example, 2,4,'w','x','y','z' moves index by 6.
                    ' rc gives the number of chunks. Each chunk is an SSRC, items up to a zero
                    ' type byte, then padding to the next 32-bit boundary.
                    For i As Integer = 0 To rtcpBasic.rc - 1
                        ' The first chunk's SSRC was read before the loop, so only chunks after it
                        ' need their 4 bytes skipped here.
                        If i > 0 Then
                            index += 4
                        End If
                        ' Stops on the zero type byte without moving past it; the padding step
                        ' below consumes it.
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
                        ' Always advances 1 to 4 bytes: index 9 moves to 12, index 11 moves to 12,
                        ' and an aligned 12 moves to 16, covering the zero byte plus padding.
                        index += 4 - (index Mod 4)
                    Next
                    Dim mSb As New System.Text.StringBuilder
                    ' Items of every chunk share one list, so only the first SSRC appears in the
                    ' output.
                    For Each item In mItemList
                        mSb.Append(item.ToString)
                    Next
                    Console.WriteLine(String.Format("rec RR ,ssrc:{0}, rtcpBasic.rc:{1},reportList:{2}",
                                        mSSRCCSRC, rtcpBasic.rc, mSb.ToString))
                Case EnumRTCPType.SR
                    Dim mSSRCCSRC As Int32 = GetInt32FromByteArray(mData, index)
                    index += 4
                    ' After the SSRC come the 8-byte NTP timestamp and three 4-byte fields, which
                    ' places the first report block at offset 24.
                    Dim mntpTimeStamp As ULong = GetULongFromByteL(mData, index)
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
                    ' Unrecognised types are logged with the header's ToString rather than
                    ' printed.
                    ClassMyLog.WriteEntry("收到未解析的RTCP数据：" & rtcpBasic.ToString)
            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRtcpManager_RecEntirePacket")
        End Try
    End Sub
End Class
End Namespace
