' Holds one multimedia record together with the GPS fix and device readings it belongs to, and
' turns it into a byte packet. FromSendmsg fills the position, speed, voltage and terminal fields
' from a received message, and the caller sets the rest. ToBytes gets the fixed 24-byte position
' block from SmToAndroidUdp, then appends the media type and the length-prefixed directory and
' object ID strings. The position fields should therefore be filled before serializing.
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleString
Imports NetLibrary.ModuleDate

Public Class ClassMultiMediaRecord
    Public Property sn As Integer

    ''' <summary>
    ''' Defaults to the time the object is created; FromSendmsg overwrites it with the message time.
    ''' </summary>
    Public Property recDate As Date = Now

    Public Property deviceType As EnumAccessDeviceType = EnumAccessDeviceType.未知

    Public Property userType As EnumClientUserType = EnumClientUserType.无

    Public Property dstObjectType As EnumDstObjectType = EnumDstObjectType.无

    Public Property dstObjectID As String
    Public Property srcObjectType As EnumDstObjectType
    Public Property srcObjectID As String

    Public Property multiMediaDir As String = ""

    Public Property multiMediaType As EnumMultiMediaType = EnumMultiMediaType.文字

    Public Property voltage As Decimal

    Public Property loadOn As CommonDll.EnumLoadOnState = CType(2, CommonDll.EnumLoadOnState)

    Public Property angle As UShort

    Public Property isvalid As CommonDll.EnumIsValideGps = CType(0, CommonDll.EnumIsValideGps)

    Public Property altitude As UShort

    Public Property speed As UShort
    Public Property lat As Decimal
    Public Property lng As Decimal

    Public Property createDate As Date = Now

    Public Property terminalid As String = ""

    ''' <summary>
    ''' Copies only GPS and device fields; sn, object types and IDs, media directory and media type
    ''' keep their current values.
    ''' </summary>
    Public Sub FromSendmsg(sm As ClassSendMsg)
        With sm
            Me.altitude = .altitude
            Me.angle = .MyRecAngel
            Me.isvalid = .IsValideGpsInfo
            Me.lat = .MyRecLatitude
            Me.lng = .MyRecLongtitude
            Me.loadOn = .IsLoadOn
            Me.recDate = .MyRecDate
            Me.speed = .MyRecSpeed
            Me.terminalid = .MyTerminalID
            Me.voltage = .voltage
        End With
    End Sub

    ''' <summary>
    ''' Layout after the position block is the media type byte, the directory length byte and the
    ''' directory bytes, then each non-empty object ID as a length byte plus its bytes. Every length
    ''' is written as a single byte, so each string's bytes must stay within 0–255.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim TmpBuf As Byte() = {}
        Dim SmBuf As Byte() = SmToAndroidUdp()
        TmpBuf = ConvertStringToArray(Me.multiMediaDir)
        Dim index As Integer = SmBuf.Length
        Array.Resize(Of Byte)(SmBuf, 2 + TmpBuf.Length + SmBuf.Length)
        SmBuf(index) = CByte(Me.multiMediaType)
        index += 1
        SmBuf(index) = CByte(TmpBuf.Length)
        index += 1
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += TmpBuf.Length
        TmpBuf = ConvertStringToArray(Me.dstObjectID)
        ' An empty destination ID adds nothing, not even a zero length byte.
        If TmpBuf.Length > 0 Then
            Array.Resize(Of Byte)(SmBuf, SmBuf.Length + 1 + TmpBuf.Length)
            SmBuf(index) = CByte(TmpBuf.Length)
            index += 1
            Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
            index += (TmpBuf.Length)
        End If
        TmpBuf = ConvertStringToArray(Me.srcObjectID)
        If TmpBuf.Length > 0 Then
            Array.Resize(Of Byte)(SmBuf, SmBuf.Length + 1 + TmpBuf.Length)
            SmBuf(index) = CByte(TmpBuf.Length)
            index += 1
            Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
            index += (TmpBuf.Length)
        End If
        Return SmBuf
    End Function

    ''' <summary>
    ''' Builds a fixed 24-byte block in field order; any bytes not reached by the fields stay zero.
    ''' </summary>
    Public Function SmToAndroidUdp() As Byte()
        Dim SmBuf(0 To 23) As Byte
        Dim index As Integer = 0
        Dim TmpBuf As Byte() = {}
        TmpBuf = ConvertDateToBcdFullYear(Me.recDate)
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)

        ' Coordinates are scaled to whole units of 1/100000 degree and rounded, e.g. 116.39742
        ' becomes 11639742.
        TmpBuf = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(Me.lng * 100000.0))
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)
        TmpBuf = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(Me.lat * 100000.0))
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)

        ' Speed and altitude are sent in tenths, e.g. a speed of 60 is written as 600, so the
        ' scaled value must fit in an unsigned 16-bit number.
        TmpBuf = ConvertShortToArray(CUShort(Me.speed * 10))
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)
        TmpBuf = ConvertShortToArray(CUShort(Me.altitude * 10))
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)

        SmBuf(index) = Me.isvalid
        index += 1
        TmpBuf = ConvertShortToArray(Me.angle)
        Array.Copy(TmpBuf, 0, SmBuf, index, TmpBuf.Length)
        index += (TmpBuf.Length)
        SmBuf(index) = Me.loadOn
        index += 1


        ' Voltage is sent in hundredths in a single byte, e.g. 2.5 becomes 250, so values above
        ' 2.55 do not fit.
        SmBuf(index) = CByte(Me.voltage * 100)
        index += (TmpBuf.Length)
        Return SmBuf
    End Function
End Class
