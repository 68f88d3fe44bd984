' Decodes one received photo packet into properties, and re-encodes those properties with an
' address and the vno string into an outgoing byte layout. GetUnCodePhotoClass reads a fixed-order
' binary record: a 15-byte zero-padded terminal id, camera and photo numbers, packet number,
' payload length, payload, longitude, latitude, speed, a DateTime in binary form and up to three
' trailing media bytes. For packet 0 it may first rewrite the start of the payload through
' ReplaceHead. GetEscapData writes the properties in a different order and with different widths,
' adding its own length prefixes.
Imports CommonDll
Imports NetLibrary.ModuleDate
Imports NetLibrary.ModulePacket
Public Class ClassPhotoReturn
#Region "变量"
    Public Property vno As String = ""
    Public Property SystemTime As DateTime = Now
    Public Property mmSource As GBPlatform.EnumGBMutiMediaEventCode
    Public Property mmFormat As GBPlatform.EnumGBMultiMediaFormatCode
    Public Property mmType As GBPlatform.EnumGBMultiMediaType


    Public Property PackData As Byte()
    Public Property PackNo As UInt16
    Public Property Terminalid As String = ""
    Public Property Tag As Object = ""
    Public Property CameraNo As Byte
    Public Property PhotoNum As Byte
    Public Property Speed As UInt16
    Public Property Lat As Decimal
    Public Property Lng As Decimal

#End Region
#Region "方法"
    ''' <summary>
    ''' Returns False when the record is too short or cannot be read. Properties set before the
    ''' failure keep their new values.
    ''' </summary>
    Public Function GetUnCodePhotoClass(ByVal recBytes As Byte()) As Boolean
        Dim pos = 0
        Try
            Dim tmp(14) As Byte
            If recBytes.Length < 15 Then Return False
            Array.Copy(recBytes, 0, tmp, 0, tmp.Length)
            ' The id ends at the first zero byte; with no zero, all 15 bytes are used. It is
            ' decoded with Encoding.Default.
            Dim t() As Byte = GetArrayWithOutZero(tmp)
            If t Is Nothing Then Return False
            Me.Terminalid = System.Text.Encoding.Default.GetString(t)
            pos += tmp.Length
            Me.CameraNo = recBytes(pos)
            pos += 1
            Me.PhotoNum = recBytes(pos)
            pos += 1
            '增加包序号
            Me.PackNo = BitConverter.ToUInt16(recBytes, pos)
            pos += 2
            Dim len As Integer = BitConverter.ToUInt16(recBytes, pos)
            pos += 2
            ' For packet 0, ReplaceHead may turn a leading 3B payload byte into FF D8, which makes
            ' the array one byte longer. len is raised by one so the inserted byte stays inside
            ' the payload.
            If Me.PackNo = 0 Then
                Dim lengthBeforeHead As Integer = recBytes.Length
                recBytes = ReplaceHead(recBytes, pos)
                If recBytes.Length > lengthBeforeHead Then len += 1
            End If
            ' After the payload come 4 + 4 + 2 + 8 fixed bytes for longitude, latitude, speed and
            ' time. Example: 15 + 1 + 1 + 2 + 2 = 21 header bytes plus a 100-byte payload need at
            ' least 139 bytes.
            If recBytes.Length < len + pos + 4 + 4 + 2 + 8 Then Return False
            ' tmp is reused as the payload buffer. Resizing gives it exactly len bytes, and the
            ' copy then fills them.
            Array.Resize(tmp, len)
            Array.Copy(recBytes, pos, tmp, 0, len)
            Me.PackData = tmp
            pos += len
            Try
                ' Each float falls back to 0 if it cannot be read, and the value is widened into
                ' the Decimal property.
                Me.Lng = BitConverter.ToSingle(recBytes, pos)
            Catch ex As Exception
                Me.Lng = 0
            End Try
            pos += 4
            Try
                Me.Lat = BitConverter.ToSingle(recBytes, pos)
            Catch ex As Exception
                Me.Lat = 0
            End Try
            pos += 4
            Me.Speed = BitConverter.ToUInt16(recBytes, pos)
            pos += 2
            Try
                ' The 8 bytes are read as a DateTime.ToBinary value; one that cannot be read falls
                ' back to the current time.
                Me.SystemTime = DateTime.FromBinary(BitConverter.ToInt64(recBytes, pos))
            Catch ex As Exception
                Me.SystemTime = Now
            End Try
            pos += 8
            ' Media type and format are read only when at least two bytes remain, and the source
            ' only when a third remains. Shorter records leave these properties at their previous
            ' values.
            If recBytes.Length > pos + 1 Then
                Me.mmType = recBytes(pos)
                pos += 1
                Me.mmFormat = recBytes(pos)
                pos += 1

                If recBytes.Length > pos Then
                    Me.mmSource = recBytes(pos)
                End If

            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetUnCodePhotoClass")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Output layout: 1-byte id length and UTF-8 id; 4 bytes each for scaled longitude, latitude
    ''' and speed; 8 bytes of time; camera, photo and packet number as one byte each; a 2-byte
    ''' payload length and the payload; a 2-byte addr length and addr; a 1-byte vno length and vno.
    ''' Returns Nothing if any step throws.
    ''' </summary>
    Public Function GetEscapData(ByVal addr As String) As Byte()
        Try
            Dim pos = 0
            Dim tmp(0) As Byte
            Dim Datatmp() As Byte
            Datatmp = System.Text.Encoding.UTF8.GetBytes(Me.Terminalid)
            ' tmp starts with a single byte, which holds the id's UTF-8 byte count.
            tmp(pos) = Datatmp.Length
            pos = pos + 1
            Array.Resize(tmp, tmp.Length + Datatmp.Length)
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Resize(tmp, tmp.Length + 4)
            ' Example: a longitude of 116.5 becomes 11650000. A negative product makes CUInt
            ' throw, and the outer Catch turns that into Nothing.
            Datatmp = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(CDbl(Me.Lng) * 100000))
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Resize(tmp, tmp.Length + 4)
            Datatmp = CommonDll.ModulePublic.ConvertInt32ToArray(CUInt(CDbl(Me.Lat) * 100000))
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Resize(tmp, tmp.Length + 4)
            Datatmp = CommonDll.ModulePublic.ConvertInt32ToArray(Me.Speed)
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length

            Array.Resize(tmp, tmp.Length + 8)
            Datatmp = NetLibrary.ModulePacket.ConvertLongToArray(ConvertDateToUtcMs(Me.SystemTime))
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Resize(tmp, tmp.Length + 1)
            tmp(pos) = Me.CameraNo
            pos = pos + 1
            Array.Resize(tmp, tmp.Length + 1)
            tmp(pos) = Me.PhotoNum
            pos = pos + 1

            Array.Resize(tmp, tmp.Length + 1)
            ' PackNo takes one byte here, although GetUnCodePhotoClass reads it from two.
            tmp(pos) = Me.PackNo
            pos = pos + 1


            Array.Resize(tmp, tmp.Length + 2)
            Datatmp = ConvertShortToArray(Me.PackData.Length)
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Resize(tmp, tmp.Length + Me.PackData.Length)
            Array.Copy(Me.PackData, 0, tmp, pos, Me.PackData.Length)
            pos = pos + Me.PackData.Length

            Dim stbatter() As Byte
            stbatter = System.Text.Encoding.UTF8.GetBytes(addr)

            ' Room for the 2-byte length prefix and the addr bytes is allocated together, and both
            ' are then written in order.
            Array.Resize(tmp, tmp.Length + 2 + stbatter.Length)
            Datatmp = ConvertShortToArray(stbatter.Length)
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            pos = pos + Datatmp.Length
            Array.Copy(stbatter, 0, tmp, pos, stbatter.Length)
            pos = pos + stbatter.Length

            '加流水号
            Datatmp = System.Text.Encoding.UTF8.GetBytes(Me.vno)
            Array.Resize(tmp, tmp.Length + 1 + Datatmp.Length)
            tmp(pos) = Datatmp.Length
            pos = pos + 1
            Array.Copy(Datatmp, 0, tmp, pos, Datatmp.Length)
            Return tmp
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEscapPhotoData" & ConvertClassToString(Of ClassPhotoReturn)(Me))
        End Try
        Return Nothing
    End Function
    Private Function ReplaceHead(ByVal b() As Byte, ByVal i As Integer) As Byte()
        ' Acts only when the byte at i is not FF, the next byte is not D8, and the byte at i is
        ' 3B. It then returns a new array one byte longer, with that 3B replaced by FF D8 and the
        ' rest shifted right by one. Example: 3B 10 20 at i becomes FF D8 10 20. Every other case
        ' returns b unchanged.
        If b(i) <> &HFF And b(i + 1) <> &HD8 Then
            If b(i) = &H3B Then
                Dim tmp(b.Length) As Byte
                Array.Copy(b, 0, tmp, 0, i)
                tmp(i) = &HFF
                tmp(i + 1) = &HD8
                Array.Copy(b, i + 1, tmp, i + 2, tmp.Length - i - 2)
                Return tmp
            End If
        End If
        Return b
    End Function
    Private Function GetZeroIndex(ByVal tmp() As Byte) As Integer
        Try
            For i = 0 To tmp.Length - 1
                If tmp(i) = 0 Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetZeroIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Cuts the array at its first zero byte. Resizing works on a new array, so the caller's buffer
    ''' keeps all its bytes.
    ''' </summary>
    Private Function GetArrayWithOutZero(ByVal tmp() As Byte) As Byte()
        Try
            Dim k As Integer = GetZeroIndex(tmp)
            If k = -1 Then Return tmp
            Array.Resize(tmp, k)
            Return tmp
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetStringWithOutZero")
        End Try
        Return Nothing
    End Function
#End Region
End Class
