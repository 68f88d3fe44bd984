' Reassembles framed media packets from a TCP byte stream that can split or merge them.
' BatchRecVideoServerData puts any bytes left from the previous read on the same socket handle in
' front of the new data. It passes the result to BatchRec and stores whatever is left for the next
' read. BatchRec uses GetHeadIndex to find each four-byte frame marker and lets
' ClassRTPGB.FromBytes parse from there. It then raises recEntireRtp for a complete packet or
' recErrorRtp for one that fails checking or parsing. Because leftovers are kept per socket
' handle, the reads for one connection must be passed in stream order.
Imports NetLibrary
Imports CommonDll

Namespace RTP
Public Class ClassRTPGBManager

    ''' <summary>
    ''' The sender is a copy holding only that packet's bytes, not the whole buffer.
    ''' </summary>
    Public Event recEntireRtp(ByVal sender As Object, ByVal rtp As ClassRTPGB, ByVal itcp As TITCP)
    ''' <summary>
    ''' The sender and recBytes are both the whole working buffer, and startIndex is removeIndex as
    ''' FromBytes left it.
    ''' </summary>
    Public Event recErrorRtp(ByVal sender As Object, ByVal recBytes As Byte(), ByVal startIndex As Integer, ByVal itcp As TITCP, r As EnumProtocolAnalysResult)

    '流媒体的头数据
    Public frameHeadFlagArr() As Byte = {48, 49, 99, 100}
    '存放2进制缓冲,主要用于批量解析数据
    Private remainDataHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Sub BatchRecVideoServerData(ar As TcpClientConnState, data() As Byte)
        Try
            ' These are the bytes left over from the previous call for this socket, or Nothing if
            ' that call consumed everything.
            Dim rd As Byte() = remainDataHash.Item(ar.Itcp.socketHandle)
            If rd Is Nothing Then
                Dim remainData() As Byte = {}
                ' This is the first data for this socket, so it is parsed directly. Only a
                ' non-empty remainder is stored, so a missing entry means nothing is pending.
                BatchRec(data, ar.Itcp, data, remainData)
                If remainData.Length > 0 Then
                    remainDataHash.Add(ar.Itcp.socketHandle, remainData)
                End If
            Else
                '拼装数据
                Dim newData(rd.Length + data.Length - 1) As Byte
                Dim index As Integer = 0
                Array.Copy(rd, 0, newData, index, rd.Length)
                index += rd.Length
                Array.Copy(data, 0, newData, index, data.Length)
                ' The merged buffer is passed both as input and as the ByRef remainder. After the
                ' call, newData refers only to the unparsed tail. For example, 3 leftover bytes
                ' plus 10 new bytes form a 13-byte buffer, which may shrink to a 4-byte tail.
                BatchRec(newData, ar.Itcp, newData, newData)
                If newData.Length > 0 Then
                    remainDataHash.Item(ar.Itcp.socketHandle) = newData
                Else
                    ' Dropping the entry when nothing remains sends the next read for this socket
                    ' through the first branch.
                    remainDataHash.Remove(ar.Itcp.socketHandle)
                End If
            End If
        Catch ex As Exception
            ' On an exception the stored leftover for this socket stays as it was.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "videoTcpServer_DataArrival")
        End Try
    End Sub

    ''' <summary>
    ''' 获取头部标识
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeadIndex(ByVal recBytes() As Byte, ByVal startIndex As Integer) As Integer
        ' Finds an occurrence of the first marker byte and then checks all four marker bytes. A
        ' partial match restarts the search one byte past that candidate. For example, with bytes
        ' 48,49,99,7,48,49,99,100 and startIndex 0, the candidate at 0 fails on its fourth byte
        ' and the search resumes at 1. It then returns 4.
        Dim index As Integer = startIndex
        Do While index < recBytes.Length - frameHeadFlagArr.Length
            Dim headIndex As Integer = Array.IndexOf(recBytes, Me.frameHeadFlagArr(0), index)
            If headIndex <> -1 Then
                Dim isOK As Boolean = True
                Dim headChkIndex As Integer = 0
                Do While headChkIndex < Me.frameHeadFlagArr.Length
                    If headIndex + headChkIndex >= recBytes.Length OrElse recBytes(headIndex + headChkIndex) <> Me.frameHeadFlagArr(headChkIndex) Then isOK = False
                    headChkIndex += 1
                Loop
                If isOK Then
                    Return headIndex
                Else
                    index = headIndex + 1
                End If
            Else
                ' No occurrence of the marker's first byte remains, so no marker can follow.
                Return -1
            End If
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' 粘包/拆包的处理
    ''' </summary>
    ''' <param name="recBytes">接收缓冲</param>
    ''' <remarks></remarks>
    Private Sub BatchRec(ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal entirePacket() As Byte, ByRef remainData() As Byte)
        Try
            ' Fewer than four bytes cannot hold a marker, so the whole buffer is kept for the next
            ' read.
            If recBytes.Length >= 4 Then
                Dim startIndex As Integer = 0
                Dim removeIndex As Integer = 0
                ' removeIndex marks where unconsumed data begins, and startIndex is where the next
                ' marker search begins.
                Do While removeIndex < recBytes.Length
                    Dim headFlagIndex As Integer = Me.GetHeadIndex(recBytes, startIndex)
                    If headFlagIndex = -1 Then
                        '头部标识都没有,剩余数据作废
                        remainData = {}
                        ' With no marker ahead, the last four bytes are kept because a marker may
                        ' be split across reads. For example, a 100-byte buffer with no marker
                        ' leaves removeIndex at 96 and a 4-byte remainder. The empty remainData
                        ' set just above is replaced after the loop.
                        removeIndex = Math.Max(removeIndex, recBytes.Length - frameHeadFlagArr.Length)
                        Exit Do
                    Else
                        Dim rtp As New ClassRTPGB
                        removeIndex = headFlagIndex
                        ' FromBytes parses starting at the marker. On success, the packet length
                        ' is taken as how far removeIndex now lies past headFlagIndex.
                        Dim result As EnumProtocolAnalysResult = rtp.FromBytes(recBytes, removeIndex)
                        Select Case result
                            Case EnumProtocolAnalysResult.正常
                                ' Only the packet's own bytes are copied, so listeners get an
                                ' array independent of the working buffer.
                                Dim recRTPBytes(removeIndex - headFlagIndex - 1) As Byte
                                Array.Copy(recBytes, headFlagIndex, recRTPBytes, 0, recRTPBytes.Length)
                                RaiseEvent recEntireRtp(recRTPBytes, rtp, itcp)
                                startIndex = removeIndex
                            Case EnumProtocolAnalysResult.校验错误, EnumProtocolAnalysResult.解析错误
                                RaiseEvent recErrorRtp(recBytes, recBytes, removeIndex, itcp, result)
                                ' Moving four bytes past the current position steps over the
                                ' rejected marker, so the next search does not find it again.
                                removeIndex += 4
                                startIndex = removeIndex
                            Case EnumProtocolAnalysResult.长度不够
                                '长度不够是否保存剩余数据解析
                                Dim remain(recBytes.Length - 1 - headFlagIndex) As Byte
                                Array.Copy(recBytes, headFlagIndex, remain, 0, remain.Length)
                                remainData = remain
                                Exit Do
                            Case EnumProtocolAnalysResult.长度错误
                                removeIndex += 4
                                startIndex = removeIndex
                        End Select
                    End If
                Loop
                ' Everything before removeIndex is dropped, and anything from it to the end
                ' becomes the remainder.
                If removeIndex < recBytes.Length Then
                    Dim rd(recBytes.Length - 1 - removeIndex) As Byte
                    Array.Copy(recBytes, removeIndex, rd, 0, rd.Length)
                    remainData = rd
                Else
                    remainData = {}
                End If
            Else
                remainData = recBytes
            End If
        Catch ex As Exception
            ' An exception logs the buffer as hex, and remainData keeps whatever value it held at
            ' that moment.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec" & BitConverter.ToString(recBytes))
        End Try
    End Sub
End Class
End Namespace
