' Splits a received byte buffer into whole packets for several framing schemes and raises an event
' for each packet. Each method finds the configured header with GetArrayIndex and works out where
' that packet ends, either from a big-endian two-byte length field or from the end marker. It
' copies the bytes from the header through that end, raises the event, then calls itself on the
' bytes that follow. Bytes before the first header are dropped, and all methods share the
' PacketHeader and PacketEnd set by the constructor.
Imports CommonDll
Imports NetLibrary

Public Class ClassBatchEntirePacket
    ''' <summary>
    ''' Raised once per complete packet; the sender is the TITCP or transAction argument given to
    ''' the splitting method.
    ''' </summary>
    Public Event RecEntirePacket(sender As Object, entirePakcet As Byte())
    ''' <summary>
    ''' Raised only by BatchEntirePacketForQJLed, which passes its isWriteLog flag straight through.
    ''' </summary>
    Public Event RecEntirePacketLog(sender As Object, entirePakcet As Byte(), isWriteLog As Boolean)
    Dim PacketHeader, PacketEnd As Byte()
    Public Sub New(pHeader As Byte(), pEnd As Byte())
        Try
            Me.PacketEnd = pEnd
            Me.PacketHeader = pHeader
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Markers given as text become bytes through the platform default encoding, so they match only
    ''' data written in that same encoding.
    ''' </summary>
    Public Sub New(pHeader As String, pEnd As String)
        Try
            Me.PacketEnd = System.Text.Encoding.Default.GetBytes(pEnd)
            Me.PacketHeader = System.Text.Encoding.Default.GetBytes(pHeader)

        Catch ex As Exception

        End Try
    End Sub
    Public Sub BatchEntirePacketForMC8000(packet As Byte(), ByVal itcp As TITCP)
        Try

            Dim myIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If myIndex = -1 Then Exit Sub
            Dim startIndex As Integer = myIndex
            startIndex += PacketHeader.Length
            ' The length is big-endian: the first byte after the header is the high byte and the
            ' next one the low byte.
            Dim len As UInt16 = packet(startIndex)
            len = len << 8
            startIndex += 1
            len += packet(startIndex)
            startIndex += 1

            ' Example: a 2-byte header at index 0 with length bytes 0x00 0x0A gives startIndex 4
            ' and endIndex 4 + 10 - 1 - 4 = 9, so bytes 0 to 9 form a 10-byte packet.
            Dim endIndex As Integer = startIndex + len - 1 - 4
            ' A declared length too small to reach back to the header ends processing of this
            ' buffer.
            If endIndex < myIndex Then Exit Sub
            Dim entirePacket(endIndex - myIndex) As Byte
            ' When the buffer is shorter than the declared packet, this copy throws and the catch
            ' logs and discards the packet.
            Array.Copy(packet, myIndex, entirePacket, 0, entirePacket.Length)


            RaiseEvent RecEntirePacket(itcp, entirePacket)
            ' Bytes after endIndex go into a new array and are processed recursively, so
            ' concatenated packets each raise one event, in order.
            If packet.Length > endIndex + 1 Then
                Dim pTemp(packet.Length - endIndex - 1 - 1) As Byte
                Array.Copy(packet, endIndex + 1, pTemp, 0, pTemp.Length)
                BatchEntirePacketForMC8000(pTemp, itcp)
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacketForMC8000 " & BitConverter.ToString(packet))
        End Try
    End Sub
    ''' <summary>
    ''' The length field is read at offsets 2 and 3 from the header start, whatever
    ''' PacketHeader.Length is, and counts the bytes after it. Example: length 6 gives endIndex 4 +
    ''' 6 - 1 = 9, a 10-byte packet. Any exception ends this buffer with no event and no log.
    ''' </summary>
    Public Sub BatchEntirePacketForQJLed(packet As Byte(), ByVal itcp As TITCP, isWriteLog As Boolean)
        Try

            Dim myIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If myIndex = -1 Then Exit Sub
            Dim startIndex As Integer = myIndex
            startIndex += 1
            startIndex += 1
            Dim len As UInt16 = packet(startIndex)
            len = len << 8
            startIndex += 1
            len += packet(startIndex)
            startIndex += 1

            Dim endIndex As Integer = startIndex + len - 1
            Dim entirePacket(endIndex - myIndex) As Byte
            Array.Copy(packet, myIndex, entirePacket, 0, entirePacket.Length)


            RaiseEvent RecEntirePacketLog(itcp, entirePacket, isWriteLog)
            If packet.Length > endIndex + 1 Then
                Dim pTemp(packet.Length - endIndex - 1 - 1) As Byte
                Array.Copy(packet, endIndex + 1, pTemp, 0, pTemp.Length)
                BatchEntirePacketForQJLed(pTemp, itcp, isWriteLog)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One byte after the header is skipped before the length, and the packet runs len + 2 bytes
    ''' past the length field. Example: a 1-byte header at 0 and length 5 at bytes 2 and 3 give
    ''' startIndex 4 and endIndex 10, an 11-byte packet.
    ''' </summary>
    Public Sub BatchEntirePacketForTordaTor(packet As Byte(), ByVal itcp As TITCP)
        Try

            Dim myIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            If myIndex = -1 Then Exit Sub
            Dim startIndex As Integer = myIndex
            startIndex += PacketHeader.Length
            startIndex += 1
            Dim len As UInt16 = packet(startIndex)
            len = len << 8
            startIndex += 1
            len += packet(startIndex)
            startIndex += 1

            Dim endIndex As Integer = startIndex + 1 + len + 1 - 1
            Dim entirePacket(endIndex - myIndex) As Byte
            Array.Copy(packet, myIndex, entirePacket, 0, entirePacket.Length)


            RaiseEvent RecEntirePacket(itcp, entirePacket)
            If packet.Length > endIndex + 1 Then
                Dim pTemp(packet.Length - endIndex - 1 - 1) As Byte
                Array.Copy(packet, endIndex + 1, pTemp, 0, pTemp.Length)
                BatchEntirePacketForTordaTor(pTemp, itcp)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Frames by start and end markers. Example with header "&lt;" and end "&gt;" on
    ''' "&lt;ab&gt;&lt;cd&gt;": the first call emits "&lt;ab&gt;" and recurses on "&lt;cd&gt;". The
    ''' second call finds no later header and emits "&lt;cd&gt;".
    ''' </summary>
    Public Sub BatchEntirePacket(packet As Byte(), Optional transAction As Object = Nothing)

        Try
            If packet.Length = 0 Then Exit Sub
            Dim myIndex As Integer = GetArrayIndex(packet, PacketHeader, 0)
            ' The end marker is searched only after the header, so it cannot match inside the
            ' header itself; when no header exists the checks below discard this result.
            Dim endIndex As Integer = GetArrayIndex(packet, PacketEnd, myIndex + PacketHeader.Length)
            If myIndex = -1 Then Exit Sub
            If endIndex = -1 Then Exit Sub
            If endIndex < myIndex Then Exit Sub

            ' With no header after this end marker the packet is emitted and any trailing bytes
            ' are dropped, so "<ab>xy" yields only "<ab>".
            If GetArrayIndex(packet, PacketHeader, endIndex) = -1 Then
                Dim entirePacket(endIndex + PacketEnd.Length - 1 - myIndex) As Byte
                Array.Copy(packet, myIndex, entirePacket, 0, entirePacket.Length)
                RaiseEvent RecEntirePacket(transAction, entirePacket)
            Else
                Dim pTemp(packet.Length - endIndex - 2) As Byte
                Array.Resize(pTemp, packet.Length - endIndex - PacketEnd.Length)
                Array.Copy(packet, endIndex + PacketEnd.Length, pTemp, 0, pTemp.Length)


                Dim entirePacket(endIndex - myIndex - 1 + PacketEnd.Length) As Byte
                Array.Copy(packet, myIndex, entirePacket, 0, entirePacket.Length)
                RaiseEvent RecEntirePacket(transAction, entirePacket)
                ' Recursion continues from the first byte after the end marker.
                If packet.Length > endIndex + PacketEnd.Length Then
                    '获得尾部
                    Dim packetTemp(packet.Length - endIndex - PacketEnd.Length - 1) As Byte
                    Array.Copy(packet, endIndex + PacketEnd.Length, packetTemp, 0, packetTemp.Length)
                    BatchEntirePacket(packetTemp, transAction)
                End If

            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket " & BitConverter.ToString(packet))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first index at or after startIndex where all of ph occurs, or -1. An empty ph or
    ''' empty packet returns 0, and a negative startIndex makes Array.IndexOf throw, which is caught
    ''' and gives -1.
    ''' </summary>
    Public Function GetArrayIndex(packet As Byte(), ph As Byte(), startIndex As Integer) As Integer
        Try
            If ph.Length = 0 Then Return 0
            If packet.Length = 0 Then Return 0
            If startIndex >= packet.Length Then Return -1
            ' The first byte locates a candidate; a partial match retries one position later while
            ' ph can still fit.
            Dim myIndex As Integer = Array.IndexOf(packet, ph(0), startIndex)
            If myIndex = -1 Then Return -1
            If IsContainsArray(packet, ph, myIndex) = True Then
                Return myIndex
            Else
                If myIndex + ph.Length <= packet.Length Then
                    Return GetArrayIndex(packet, ph, myIndex + 1)
                Else
                    Return -1
                End If

            End If
        Catch ex As Exception
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' True only when every byte of ph matches packet from startIndex and fits inside it; an empty
    ''' ph returns True.
    ''' </summary>
    Public Function IsContainsArray(packet As Byte(), ph As Byte(), startIndex As Integer) As Boolean
        Try
            For i = 0 To ph.Length - 1
                If startIndex + i < packet.Length Then
                    If packet(startIndex + i) <> ph(i) Then Return False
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
