' Builds and parses the frames exchanged with an external device: header 55 AA, a length byte, a
' body, an XOR check byte, and the end marker 55 CC. ToBytes writes serialNo, cmd and data as the
' body of an outgoing frame. FromBytes checks the header, the declared length, the check byte and
' the end marker. It then fills manualFlag and data, and takes serialNo and cmd from the first
' three data bytes. A received body has one flag byte before the serial number, and an outgoing
' body does not, so the two methods are not mirror images.
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleString
Namespace GBPlatform
Public Class ClassExternalDevicePacketQDHX
    Dim externalDeviceHeader() As Byte = {&H55, &HAA}
    Dim externalDeviceEnd() As Byte = {&H55, &HCC}

    ''' <summary>
    ''' Counts the data bytes plus one. ToBytes works out its own length byte from the body size and
    ''' does not use this value.
    ''' </summary>
    Public ReadOnly Property packetLen() As UInt16
        Get
            Return Data.Length + 1
        End Get
    End Property
    Private deviceTypeValue As EnumExternalDeviceType
    Public Property deviceType() As EnumExternalDeviceType
        Get
            Return deviceTypeValue
        End Get
        Set(ByVal value As EnumExternalDeviceType)
            deviceTypeValue = value
        End Set
    End Property
    Private dataValue() As Byte = {}


    Public Property data() As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal value() As Byte)
            dataValue = value
        End Set
    End Property
    Private manualFlagValue As Byte
    Public Property manualFlag() As Byte
        Get
            Return manualFlagValue
        End Get
        Set(ByVal value As Byte)
            manualFlagValue = value
        End Set
    End Property
    Private cmdValue As EnumGBExternalDeviceCmdQDHX
    Public Property cmd() As EnumGBExternalDeviceCmdQDHX
        Get
            Return cmdValue
        End Get
        Set(ByVal value As EnumGBExternalDeviceCmdQDHX)
            cmdValue = value
        End Set
    End Property
    Private serialNoValue As Integer
    Public Property serialNo() As Integer
        Get
            Return serialNoValue
        End Get
        Set(ByVal value As Integer)
            serialNoValue = value
        End Set
    End Property
    Public Function ToBytes() As Byte()
        Try
            ' First holds the two serial-number bytes. It is then reused for the span that the
            ' check byte covers.
            Dim orderDataForCrc(-1) As Byte
            '流水号0 命令字  数据单元  
            Dim preBuf(Data.Length - 1 + 3) As Byte
            Dim i As Integer = 0
            orderDataForCrc = ConvertShortToArray(serialNo)
            Array.Copy(orderDataForCrc, 0, preBuf, i, orderDataForCrc.Length)
            i += 2
            preBuf(i) = cmd
            i += 1
            Array.Copy(Data, 0, preBuf, i, Data.Length)
            ' The frame is the body plus 6 bytes: two header bytes, the length byte, the check
            ' byte and two end bytes. With 14 data bytes the body is 17 bytes and the frame is 23.
            Dim sendBuf(3 + preBuf.Length + 1 + 2 - 1) As Byte
            i = 0
            Array.Copy(externalDeviceHeader, 0, sendBuf, i, externalDeviceHeader.Length)
            i += externalDeviceHeader.Length
            ' The length counts the body plus the check byte, which gives 18 in the example above.
            sendBuf(i) = preBuf.Length + 1
            i += 1
            Array.Copy(preBuf, 0, sendBuf, i, preBuf.Length)
            i += preBuf.Length

            ' The span starts at index 2 and runs up to the check byte, so it covers the length
            ' byte and the body. That is 18 bytes in the 23-byte example.
            Array.Resize(orderDataForCrc, sendBuf.Length - 5)
            Array.Copy(sendBuf, 2, orderDataForCrc, 0, orderDataForCrc.Length)

            sendBuf(i) = NetLibrary.ModuleCRC.GetXorCrcBasic(orderDataForCrc)
            i += 1
            Array.Copy(externalDeviceEnd, 0, sendBuf, i, externalDeviceEnd.Length)
            i += externalDeviceEnd.Length
            Return sendBuf
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToBytes" & ex.StackTrace)
        End Try

        Return {}
    End Function
    Public Function FromBytes(ByVal recBytes() As Byte) As Boolean
        ' Seven bytes is the least that can hold the header, the length byte, the flag byte, the
        ' check byte and the end marker.
        If recBytes.Length < 7 Then Return False
        Dim index As Integer = 0
        If Not IsRightHead(recBytes, index) Then Return False


        index += 2
        Dim length As Byte = recBytes(index)
        ' A frame spans length + 5 bytes: two header bytes, the length byte, the length bytes it
        ' counts (flag, data, check) and two end bytes.
        If recBytes.Length < (length + 5) Then Return False
        index += 1

        deviceType = EnumExternalDeviceType.计价器
        manualFlag = recBytes(index)
        index += 1
        ' Data gets length - 2 bytes, which leaves out the flag byte and check byte that the
        ' length also counts. The property is passed ByRef, so the resized array is assigned back
        ' through it.
        Array.Resize(data, length - 1 - 1)
        Array.Copy(recBytes, index, data, 0, data.Length)


        index += data.Length
        Dim Xor_ As Byte = recBytes(index)
        ' The stored check byte sits at index length + 2. It is compared with the XOR helper's
        ' result over the received array from index 2.
        Dim Xor2_ As Byte = NetLibrary.ModuleCRC.GetXorCrcLastIsCrc(recBytes, 2, recBytes.Length - 2 - 2) '不含crc的crc校验 需要去掉最后两位
        If Xor_ <> Xor2_ Then Return False

        index += 1

        ' The end marker is looked for in the array's last two bytes, so the frame must end
        ' exactly where the array ends.
        If Not IsRightEnd(recBytes, recBytes.Length - 2) Then Return False
        ' With two or fewer data bytes, serialNo and cmd keep their earlier values.
        If Me.data.Length > 2 Then
            index = 0
            serialNo = GetShortFromByteArray(data, index)
            index += 2
            cmd = data(index)
        End If
        Return True
    End Function
    Public Function IsRightHead(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        If recBytes(i) = &H55 And recBytes(i + 1) = &HAA Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsRightEnd(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        If recBytes(i) = &H55 And recBytes(i + 1) = &HCC Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
