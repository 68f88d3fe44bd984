' Defines the binary request and response records for address lookups exchanged over TCP.
' ClassAddrReq packs a command byte, a length-prefixed UTF-8 vehicle number, longitude and
' latitude as 4-byte singles, two 4-byte integers and a source byte, for 19 bytes plus the vehicle
' number. ClassAddrRsp uses that layout as its prefix and appends a result byte, a 2-byte address
' length and the UTF-8 address. Response parsing decodes the request part first and uses its
' re-encoded length to find where the response fields start, so the two layouts must stay in step.
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.Mapx
<Serializable()>
Public Class ClassAddrRsp : Inherits ClassAddrReq : Implements IDisposable
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy; the strings are shared, which is harmless because
    ''' strings are immutable.
    ''' </summary>
    Public Function Clone() As ClassAddrRsp
        Return MyBase.MemberwiseClone
    End Function
    Public Sub New()
        MyBase.New()
        ' Addr starts as empty because AddrLen and ToBytes pass it to UTF8.GetBytes, which throws
        ' on Nothing.
        Me.Addr = String.Empty
    End Sub
    Public Property AddrResult As EnumAddrResult
    Public ReadOnly Property AddrLen As UShort
        Get
            ' This is the UTF-8 byte count, not the character count, so multi-byte characters make
            ' it larger than Addr.Length.
            Return Text.Encoding.UTF8.GetBytes(Addr).Length
        End Get
    End Property
    Public Property Addr As String
    Public Property recDate As DateTime = Now
#Region "TCP"


    Public Overloads Function ToBytes() As Byte()
        Try
            Dim bs() As Byte = MyBase.ToBytes()
            If bs Is Nothing Then Return Nothing
            Dim idx As Integer = bs.Length

            Dim addrByteLen As UShort = Me.AddrLen

            ' Grows the request bytes by the result byte, the 2-byte length and the address. For
            ' example, vehicle "AB" gives 21 request bytes, and a 6-byte address brings the total
            ' to 30.
            Array.Resize(bs, bs.Length + 1 + 2 + addrByteLen)
            bs(idx) = Me.AddrResult
            idx += 1

            ' The length is written in the machine's byte order by BitConverter, so the reader
            ' must use the same order.
            Dim tempbs() As Byte = BitConverter.GetBytes(addrByteLen)
            Array.Copy(tempbs, 0, bs, idx, tempbs.Length)
            idx += tempbs.Length


            tempbs = Text.Encoding.UTF8.GetBytes(Me.Addr)
            Array.Copy(tempbs, 0, bs, idx, tempbs.Length)
            idx += tempbs.Length

            Return bs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAddrRsp_TobYTES")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses a response in three steps: decode the request prefix with a fresh ClassAddrReq, copy
    ''' its fields, then read the result byte, the length and the address.
    ''' </summary>
    Public Overloads Function FromBytes(addBytes() As Byte) As Boolean
        Try
            Dim addrReq As New ClassAddrReq()
            If Not addrReq.FromBytes(addBytes) Then Return False
            Me.AddrCmd = addrReq.AddrCmd
            Me.CmdSrc = addrReq.CmdSrc
            Me.IndexID = addrReq.IndexID
            Me.Lat = addrReq.Lat
            Me.Lng = addrReq.Lng
            Me.SocketID = addrReq.SocketID
            Me.VehicleNo = addrReq.VehicleNo
            ' Re-encoding the parsed request gives the prefix length, 19 plus the vehicle number's
            ' UTF-8 bytes, which is where the result byte sits.
            Dim idx As Integer = addrReq.ToBytes.Length

            Me.AddrResult = addBytes(idx)
            idx += 1
            Dim addrByteLen As UShort = BitConverter.ToUInt16(addBytes, idx)

            idx += 2
            ' A zero length leaves Addr unchanged, which is String.Empty on a new instance.
            If addrByteLen <> 0 Then Me.Addr = Text.Encoding.UTF8.GetString(addBytes, idx, addrByteLen)


            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAddrRsp_fROMbYTES")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Appends the response fields to the request's text.
    ''' </summary>
    Public Overloads Function ToString()
        Return $"{MyBase.ToString},AddrResult{Me.AddrResult}, AddrLen{Me.AddrLen}, Addr{Me.Addr}"
    End Function


#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clears only the response fields; the inherited request fields are left as they are.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Addr = Nothing
                Me.AddrResult = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
<Serializable()>
Public Class ClassAddrReq : Implements IDisposable
    ''' <summary>
    ''' 订阅的地址命令
    ''' </summary>
    ''' <returns></returns>
    Public Property AddrCmd As EnumAddrCmd
    ''' <summary>
    ''' Used both as the length prefix and to size the buffer, so the two always agree with the
    ''' bytes written.
    ''' </summary>
    Public ReadOnly Property VehicleNoLen As Byte
        Get
            Return Text.Encoding.UTF8.GetBytes(Me.VehicleNo).Length
        End Get
    End Property
    ''' <summary>
    ''' VehicleNo starts as empty so that VehicleNoLen and ToBytes can encode it without a Nothing
    ''' value.
    ''' </summary>
    Public Sub New()
        Me.VehicleNo = String.Empty
    End Sub
    ''' <summary>
    ''' 车号
    ''' </summary>
    ''' <returns></returns>
    Public Property VehicleNo As String
    ''' <summary>
    ''' 经度
    ''' </summary>
    ''' <returns></returns>
    Public Property Lng As Single
    ''' <summary>
    ''' 纬度
    ''' </summary>
    ''' <returns></returns>
    Public Property Lat As Single
    Public Property SocketID As Integer
    Public Property IndexID As Integer

    Public Property CmdSrc As EnumAddrReqCmdSrc
#Region "TCP"


    ''' <summary>
    ''' 转换成字节流
    ''' </summary>
    ''' <returns></returns>
    Public Function ToBytes() As Byte()
        Try
            ' A VB array bound is the upper index, so the length is VehicleNoLen + 19: one command
            ' byte, one length byte, the name, 16 bytes of numbers and one source byte.
            Dim bs(1 + VehicleNoLen + 4 + 4 + 4 + 4 + 1 - 1 + 1) As Byte
            Dim idx As Integer = 0
            ' The enum values are stored as single bytes, and FromBytes reads them back the same
            ' way.
            bs(idx) = Me.AddrCmd
            idx += 1
            bs(idx) = Me.VehicleNoLen
            idx += 1
            Dim tbs() As Byte = Text.Encoding.UTF8.GetBytes(Me.VehicleNo)
            Array.Copy(tbs, 0, bs, idx, tbs.Length)
            idx += tbs.Length

            tbs = BitConverter.GetBytes(Me.Lng)
            Array.Copy(tbs, 0, bs, idx, tbs.Length)
            idx += tbs.Length

            tbs = BitConverter.GetBytes(Me.Lat)
            Array.Copy(tbs, 0, bs, idx, tbs.Length)
            idx += tbs.Length

            tbs = BitConverter.GetBytes(Me.SocketID)
            Array.Copy(tbs, 0, bs, idx, tbs.Length)
            idx += tbs.Length

            tbs = BitConverter.GetBytes(Me.IndexID)
            Array.Copy(tbs, 0, bs, idx, tbs.Length)
            idx += tbs.Length

            ' CmdSrc fills the final slot, so the buffer has no trailing padding.
            bs(idx) = Me.CmdSrc
            Return bs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAddrReq_Tobytes")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Decodes the layout written by ToBytes and fills the fields as it goes; a failure partway
    ''' through leaves the earlier fields already set.
    ''' </summary>
    Public Function FromBytes(addrReq As Byte()) As Boolean
        Dim idx As Integer = 0
        Try

            ' 19 bytes is the minimum, for a request with an empty vehicle number.
            If addrReq.Length < 19 Then Return False
            Me.AddrCmd = addrReq(idx)
            idx += 1
            Dim vlen As Byte = addrReq(idx)
            idx += 1
            If vlen <> 0 Then
                Dim bs(vlen - 1) As Byte
                Array.Copy(addrReq, idx, bs, 0, vlen)
                Me.VehicleNo = Text.Encoding.UTF8.GetString(bs)

                idx += vlen
            End If
            If addrReq.Length < 19 + vlen - 1 Then Return False
            ' Numbers are read with BitConverter in the machine's byte order, mirroring ToBytes.
            Me.Lng = BitConverter.ToSingle(addrReq, idx)
            idx += 4
            Me.Lat = BitConverter.ToSingle(addrReq, idx)
            idx += 4
            Me.SocketID = BitConverter.ToInt32(addrReq, idx)
            idx += 4
            Me.IndexID = BitConverter.ToInt32(addrReq, idx)
            idx += 4
            Me.CmdSrc = addrReq(idx)
            idx += 1
            Return True
        Catch ex As Exception
            ' The log entry includes the full input as hyphen-separated hex to help diagnose
            ' malformed packets.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAddrReq_Frombytes" + BitConverter.ToString(addrReq))
        End Try

        Return False
    End Function
    Overrides Function ToString() As String
        Return $"AddrCmd{Me.AddrCmd}, CmdSrc{Me.CmdSrc}, IndexID{Me.IndexID}, Lat{Me.Lat}, Lng{Me.Lng}, SocketID{Me.SocketID}, VehicleNo{Me.VehicleNo}, VehicleNoLen{Me.VehicleNoLen}"
    End Function

#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Resets every request field on the first call only; later calls change nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.AddrCmd = Nothing
                Me.CmdSrc = Nothing
                Me.IndexID = Nothing
                Me.Lat = Nothing
                Me.Lng = Nothing
                Me.SocketID = Nothing
                Me.VehicleNo = Nothing

            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
