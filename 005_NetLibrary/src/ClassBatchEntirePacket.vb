''' <summary>
''' Splits a received byte buffer into whole packets and raises an event for each one. Each Batch
''' method finds the first PacketHeader with GetArrayIndex and works out where that packet ends by
''' its own framing rule. It then copies the packet out, raises RecEntirePacket or
''' RecEntirePacketLog, and calls itself on the bytes that follow, so one buffer can raise several
''' events in order. Bytes before a header are dropped. Only the constructors set the header and end
''' markers, and every method relies on GetArrayIndex and IsContainsArray for the subsequence
''' search.
''' </summary>
Public Class ClassBatchEntirePacket
    Private PacketHeader As Byte() '接收包头    
    Private PacketEnd As Byte() '接收包尾
    Public Event RecEntirePacket(ByVal sender As Object, ByVal entirePakcet As Byte())
    Public Event RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet As Byte(), ByVal isWriteLog As Boolean)
    Sub New(ByVal pHeader As Byte(), ByVal pEnd As Byte())
        Try
            PacketEnd = pEnd
            PacketHeader = pHeader
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Both markers go through Encoding.Default, so their bytes depend on that encoding rather than
    ''' being fixed here.
    ''' </summary>
    Sub New(ByVal pHeader As String, ByVal pEnd As String)
        Try
            PacketEnd = System.Text.Encoding.Default.GetBytes(pEnd)
            PacketHeader = System.Text.Encoding.Default.GetBytes(pHeader)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A 2-byte big-endian length follows the header. The packet spans header length + len - 2
    ''' bytes: with a 2-byte header, len 20 gives bytes 0-19. Errors, including a packet cut short,
    ''' are logged and nothing is raised for it; a length of 0 ends the buffer.
    ''' </summary>
    Public Sub BatchEntirePacketForMC8000(ByVal packet As Byte(), ByVal itcp As TITCP)
        Try
            Dim phIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If phIndex = -1 Then Exit Sub
            Dim indexTemp As Integer = phIndex
            indexTemp += PacketHeader.Length
            Dim len As UInt16 = packet(indexTemp)
            len = len << 8
            indexTemp += 1
            len += packet(indexTemp)
            indexTemp += 1
            Dim eiindex As Integer = indexTemp + len - 1 - 4
            If eiindex < phIndex Then Exit Sub
            Dim entirePakcet(0 To eiindex - phIndex) As Byte
            Array.Copy(packet, phIndex, entirePakcet, 0, entirePakcet.Length)
            RaiseEvent RecEntirePacket(itcp, entirePakcet)
            ' The rest of the buffer is framed recursively. temp holds packet.Length - eiindex - 1
            ' bytes, so a 30-byte buffer with eiindex 19 passes on its last 10 bytes.
            If packet.Length > eiindex + 1 Then
                Dim temp(0 To packet.Length - eiindex - 2) As Byte
                Array.Copy(packet, eiindex + 1, temp, 0, temp.Length)
                BatchEntirePacketForMC8000(temp, itcp)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacketForMC8000 " + BitConverter.ToString(packet))
        End Try
    End Sub
    ''' <summary>
    ''' The 2-byte big-endian length is always read at offsets 2 and 3 from the header start,
    ''' whatever PacketHeader.Length is. The packet is then 4 + len bytes, so len 10 yields bytes
    ''' 0-13. isWriteLog is only passed through to RecEntirePacketLog. If the buffer is shorter than
    ''' the computed packet, the copy throws and the exception is swallowed, so neither that packet
    ''' nor any after it raises an event.
    ''' </summary>
    Public Sub BatchEntirePacketForQJLed(ByVal packet As Byte(), ByVal itcp As TITCP, ByVal isWriteLog As Boolean)
        Try
            Dim phIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If phIndex = -1 Then Exit Sub
            Dim indexTemp As Integer = phIndex
            indexTemp += 1
            indexTemp += 1
            Dim len As UInt16 = packet(indexTemp)
            len = len << 8
            indexTemp += 1
            len += packet(indexTemp)
            indexTemp += 1
            Dim eiindex As Integer = indexTemp + len - 1
            Dim entirePakcet(0 To eiindex - phIndex) As Byte
            Array.Copy(packet, phIndex, entirePakcet, 0, entirePakcet.Length)
            RaiseEvent RecEntirePacketLog(itcp, entirePakcet, isWriteLog)
            If packet.Length > eiindex + 1 Then
                Dim temp(0 To packet.Length - eiindex - 2) As Byte
                Array.Copy(packet, eiindex + 1, temp, 0, temp.Length)
                BatchEntirePacketForQJLed(temp, itcp, isWriteLog)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' One byte after the header is skipped, so the length sits at header length + 1 and + 2. After
    ''' it come len bytes and then two more, header length + len + 5 bytes in all. With a 1-byte
    ''' header and len 3 the packet is 9 bytes, 0-8. A short buffer throws and is swallowed without
    ''' logging.
    ''' </summary>
    Public Sub BatchEntirePacketForTordaTor(ByVal packet As Byte(), ByVal itcp As TITCP)
        Try
            Dim phIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If phIndex = -1 Then Exit Sub
            Dim indexTemp As Integer = phIndex
            indexTemp += PacketHeader.Length
            indexTemp += 1
            Dim len As UInt16 = packet(indexTemp)
            len = len << 8
            indexTemp += 1
            len += packet(indexTemp)
            indexTemp += 1
            Dim eiindex As Integer = indexTemp + 1 + len + 1 - 1
            Dim entirePakcet(0 To eiindex - phIndex) As Byte
            Array.Copy(packet, phIndex, entirePakcet, 0, entirePakcet.Length)
            RaiseEvent RecEntirePacket(itcp, entirePakcet)
            If packet.Length > eiindex + 1 Then
                Dim temp(0 To packet.Length - eiindex - 2) As Byte
                Array.Copy(packet, eiindex + 1, temp, 0, temp.Length)
                BatchEntirePacketForTordaTor(temp, itcp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Frames by markers instead of a length: a packet runs from the first header to the first
    ''' PacketEnd after it, with both markers included. If another header appears at or after that
    ''' end, the rest of the buffer is framed recursively; otherwise any bytes after the end are
    ''' dropped. With header { and end }, the input {ab}{c} raises {ab} and then recurses to raise
    ''' {c}. transAction becomes the sender seen by handlers.
    ''' </summary>
    Public Sub BatchEntirePacket(ByVal packet As Byte(), Optional ByVal transAction As Object = Nothing)
        Try
            If packet.Length = 0 Then Exit Sub
            Dim phIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            Dim eiIndex As Integer = GetArrayIndex(packet, PacketEnd, phIndex + PacketHeader.Length)
            If phIndex = -1 Then Exit Sub
            If eiIndex = -1 Then Exit Sub
            If eiIndex < phIndex Then Exit Sub
            Dim eiIndex2 As Integer = GetArrayIndex(packet, PacketHeader, eiIndex)
            If eiIndex2 = -1 Then
                Dim temp(0 To eiIndex + PacketEnd.Length - 1 - phIndex) As Byte
                Array.Copy(packet, phIndex, temp, 0, temp.Length)
                RaiseEvent RecEntirePacket(transAction, temp)
            Else
                Dim temp(0 To packet.Length - eiIndex - 2) As Byte
                ReDim Preserve temp(0 To packet.Length - eiIndex - PacketEnd.Length - 1)
                Array.Copy(packet, eiIndex + PacketEnd.Length, temp, 0, temp.Length)
                Dim temp2(0 To eiIndex - phIndex - 1 + PacketEnd.Length) As Byte
                Array.Copy(packet, phIndex, temp2, 0, temp2.Length)
                RaiseEvent RecEntirePacket(transAction, temp2)
                If packet.Length > eiIndex + PacketEnd.Length Then
                    Dim temp3(0 To packet.Length - eiIndex - PacketEnd.Length - 1) As Byte
                    Array.Copy(packet, eiIndex + PacketEnd.Length, temp3, 0, temp3.Length)
                    BatchEntirePacket(temp3, transAction)
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket " + BitConverter.ToString(packet))
        End Try
    End Sub
    '查找字符数组的index位置
    Public Function GetArrayIndex(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Integer
        Try
            If ph.Length = 0 Then Return 0
            If packet.Length = 0 Then Return 0
            If startIndex >= packet.Length Then Return -1
            Dim result As Integer = -1
            result = Array.IndexOf(packet, ph(0), startIndex)
            If result = -1 Then Return -1
            If IsContainsArray(packet, ph, result) Then
                Return result
            Else
                If result + ph.Length <= packet.Length Then
                    Return GetArrayIndex(packet, ph, result + 1)
                Else
                    Return -1
                End If
            End If
        Catch ex As Exception
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns False as soon as a byte differs or the pattern would run past the end of packet, so
    ''' a match cut off at the buffer end never counts. An empty ph returns True.
    ''' </summary>
    Public Function IsContainsArray(ByVal packet As Byte(), ByVal ph As Byte(), ByVal startIndex As Integer) As Boolean
        Try
            For i As Integer = 0 To ph.Length - 1
                If startIndex + i < packet.Length Then
                    If packet(startIndex + i) <> ph(i) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function
End Class
