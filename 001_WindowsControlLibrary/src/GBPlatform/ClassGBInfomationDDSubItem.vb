Namespace GBPlatform
Public Class ClassGBInfomationDDSubItem							'信息点播菜单,类型:0x0301
    Private infomationTypeValue As Byte				    '信息类型
    Private informationNameLengthValue As UInt16				' 信息名长度
    Private informationNameValue As String				'信息名

    ''' <summary>
    ''' Layout is one type byte, a two-byte name length from ConvertShortToArray, then the name
    ''' bytes. A name encoding to 4 bytes therefore gives a 7-byte array. The size comes from the
    ''' cached length, not from re-encoding the name.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim pos As Int32 = 0
            Dim body As Byte() = New Byte(3 + InformationNameLength - 1) {}
            body(pos) = InformaitonType : pos += 1
            Dim b() As Byte = NetLibrary.ModulePacket.ConvertShortToArray(InformationNameLength)
            Array.Copy(b, 0, body, pos, 2) : pos += 2
            b = NetLibrary.ModuleString.ConvertStringToArray(InformationName)
            Array.Copy(b, 0, body, pos, b.Length) : pos += b.Length
            Return body
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSubItem_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads from position i and leaves i just past the item so a caller can loop. If it fails
    ''' partway, i may already have moved.
    ''' </summary>
    Public Function FromBytes(body As Byte(), ByRef i As Int32) As Boolean
        Try
            InformaitonType = body(i) : i += 1
            Dim infoNameLen As UInt16 = NetLibrary.ModulePacket.GetWordFromByte(body, i) : i += 2
            ' A zero length gives an empty array and an empty name. A length beyond the buffer
            ' makes Array.Copy throw, and False is returned.
            Dim infoname As Byte() = New Byte(infoNameLen - 1) {}
            Array.Copy(body, i, infoname, 0, infoNameLen)
            InformationName = NetLibrary.ModuleString.GetStringFromByteArray(infoname) : i += infoname.Length
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSubItem_FromBytes")
        End Try
        Return False
    End Function
    Public Property InformaitonType As Byte
        Get
            Return infomationTypeValue
        End Get
        Set(value As Byte)
            infomationTypeValue = value
        End Set
    End Property

    Public ReadOnly Property InformationNameLength As UInt16
        Get
            Return informationNameLengthValue
        End Get
    End Property

    Public Property InformationName As String
        Get
            Return informationNameValue
        End Get
        Set(value As String)
            ' Encoded names longer than 65535 bytes overflow the UInt16 and throw before the name
            ' is stored.
            informationNameLengthValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            informationNameValue = value
        End Set
    End Property
End Class
End Namespace
