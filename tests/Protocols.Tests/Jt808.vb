Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A JT/T 808 frame as the test reads it: 7E, header (id, property, BCD[6] SIM, serial[, total, index]),
''' body, XOR check byte, 7E, with 7E/7D escaped as 7D 02/7D 01 between the flags.
''' </summary>
Public Class Jt808Msg
    Public MsgId As Integer
    Public Sim As String
    Public Serial As Integer
    Public Body As Byte()
    Public IsSplit As Boolean
    Public Total As Integer
    Public Index As Integer
    Public ChecksumOk As Boolean
    Public Raw As Byte()
End Class

Public Module Jt808
    Public Function W(v As Integer) As Byte()
        Return {CByte((v >> 8) And 255), CByte(v And 255)}
    End Function

    Public Function DW(v As Long) As Byte()
        Return {CByte((v >> 24) And 255), CByte((v >> 16) And 255), CByte((v >> 8) And 255), CByte(v And 255)}
    End Function

    ''' <summary>Packs decimal digits two per byte, e.g. "251214" → 25 12 14.</summary>
    Public Function Bcd(digits As String) As Byte()
        Dim r(digits.Length \ 2 - 1) As Byte
        For i As Integer = 0 To r.Length - 1
            r(i) = CByte((Asc(digits(2 * i)) - 48) * 16 + (Asc(digits(2 * i + 1)) - 48))
        Next
        Return r
    End Function

    Public Function Cat(ParamArray parts As Byte()()) As Byte()
        Dim l As New List(Of Byte)
        For Each p In parts
            l.AddRange(p)
        Next
        Return l.ToArray
    End Function

    Public Function Gbk(s As String) As Byte()
        Return Text.Encoding.GetEncoding("GBK").GetBytes(s)
    End Function

    ''' <summary>Builds an escaped frame; a total above 0 adds the split fields and sets bit 13.</summary>
    Public Function Frame(msgId As Integer, sim As String, serial As Integer, body As Byte(), Optional total As Integer = 0, Optional index As Integer = 0, Optional badChecksum As Boolean = False) As Byte()
        Dim prop As Integer = body.Length Or If(total > 0, 1 << 13, 0)
        Dim content As Byte() = Cat(W(msgId), W(prop), Bcd(sim.PadLeft(12, "0"c)), W(serial), If(total > 0, Cat(W(total), W(index)), New Byte() {}), body)
        Dim cs As Byte = 0
        For Each b In content
            cs = cs Xor b
        Next
        If badChecksum Then cs = cs Xor CByte(&H55)
        Dim out As New List(Of Byte) From {&H7E}
        For Each b In Cat(content, {cs})
            If b = &H7E Then
                out.AddRange({&H7D, &H2})
            ElseIf b = &H7D Then
                out.AddRange({&H7D, &H1})
            Else
                out.Add(b)
            End If
        Next
        out.Add(&H7E)
        Return out.ToArray
    End Function

    ''' <summary>Reads one frame that starts and ends with 7E.</summary>
    Public Function Unframe(frame As Byte()) As Jt808Msg
        Assert.Equal(&H7E, CInt(frame(0)))
        Assert.Equal(&H7E, CInt(frame(frame.Length - 1)))
        Dim u As New List(Of Byte)
        Dim i As Integer = 1
        While i < frame.Length - 1
            Assert.NotEqual(&H7E, CInt(frame(i)))
            If frame(i) = &H7D Then
                u.Add(If(frame(i + 1) = 1, CByte(&H7D), CByte(&H7E)))
                i += 2
            Else
                u.Add(frame(i))
                i += 1
            End If
        End While
        Dim c As Byte() = u.ToArray
        Dim cs As Byte = 0
        For k As Integer = 0 To c.Length - 2
            cs = cs Xor c(k)
        Next
        Dim m As New Jt808Msg With {.Raw = frame, .ChecksumOk = (cs = c(c.Length - 1))}
        m.MsgId = c(0) * 256 + c(1)
        Dim prop As Integer = c(2) * 256 + c(3)
        m.Sim = BitConverter.ToString(c, 4, 6).Replace("-", "")
        m.Serial = c(10) * 256 + c(11)
        Dim p As Integer = 12
        m.IsSplit = ((prop >> 13) And 1) = 1
        If m.IsSplit Then
            m.Total = c(12) * 256 + c(13)
            m.Index = c(14) * 256 + c(15)
            p = 16
        End If
        m.Body = c.Skip(p).Take(c.Length - 1 - p).ToArray
        Assert.Equal(prop And 1023, m.Body.Length)
        Return m
    End Function

    ''' <summary>Splits a received stream into frames.</summary>
    Public Function Frames(stream As Byte()) As List(Of Jt808Msg)
        Dim r As New List(Of Jt808Msg)
        Dim start As Integer = -1
        For i As Integer = 0 To stream.Length - 1
            If stream(i) = &H7E Then
                If start >= 0 AndAlso i > start + 1 Then
                    r.Add(Unframe(stream.Skip(start).Take(i - start + 1).ToArray))
                    start = -1
                Else
                    start = i
                End If
            End If
        Next
        Return r
    End Function
End Module

''' <summary>
''' A loopback TCP connection: Itcp is the server's side (a NetLibrary.TITCP handed to the
''' protocol code), Peer is the test's side that plays the device.
''' </summary>
Public Class LoopbackLink
    Implements IDisposable
    Public ReadOnly Itcp As NetLibrary.TITCP
    Public ReadOnly Peer As Socket
    Private ReadOnly listener As TcpListener
    Private ReadOnly received As New List(Of Byte)

    Public Sub New()
        listener = New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Itcp = New NetLibrary.TITCP("test")
        Itcp.Connect(IPAddress.Loopback, CType(listener.LocalEndpoint, IPEndPoint).Port)
        Itcp.SetConnected(True)
        Peer = listener.AcceptSocket()
        Peer.ReceiveTimeout = 200
    End Sub

    ''' <summary>Bytes the peer has received so far, waiting until at least minCount have come or the time is up.</summary>
    Public Function Receive(minCount As Integer, Optional timeoutMs As Integer = 3000) As Byte()
        Dim until As Date = Now.AddMilliseconds(timeoutMs)
        Dim buf(65535) As Byte
        While received.Count < minCount AndAlso Now < until
            Try
                Dim n As Integer = Peer.Receive(buf)
                If n > 0 Then received.AddRange(buf.Take(n))
            Catch ex As SocketException
            End Try
        End While
        Return received.ToArray
    End Function

    ''' <summary>Waits for count frames from the server side.</summary>
    Public Function ReceiveFrames(count As Integer, Optional timeoutMs As Integer = 3000) As List(Of Jt808Msg)
        Dim until As Date = Now.AddMilliseconds(timeoutMs)
        Dim r As List(Of Jt808Msg)
        Do
            r = Jt808.Frames(Receive(received.Count + 1, 200))
        Loop While r.Count < count AndAlso Now < until
        Return r
    End Function

    Public Sub Clear()
        received.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Peer.Close()
        Itcp.Close()
        listener.Stop()
    End Sub
End Class
