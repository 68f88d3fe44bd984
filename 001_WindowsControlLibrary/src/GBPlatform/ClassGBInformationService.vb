Namespace GBPlatform
Public Class ClassGBInformationService
    '终端
    '信息服务菜单
    Private infoTypeValue As Byte							'信息服务类型  1字节
    ''' <summary>
    ''' Set only by the Information setter, and used by ToBytes to size the output.
    ''' </summary>
    Private infoLenValue As UInt16							'信息长度
    Private informationValue As String							'信息内容

    Public Property InfoType As Byte
        Get
            Return infoTypeValue
        End Get
        Set(value As Byte)
            infoTypeValue = value
        End Set
    End Property

    Public ReadOnly Property InfoLen As UInt16
        Get
            Return infoLenValue
        End Get
    End Property

    Public Property Information As String
        Get
            Return informationValue
        End Get
        Set(value As String)
            ' Encoded text longer than 65535 bytes overflows the UInt16 and throws before the text
            ' is stored.
            infoLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            informationValue = value
        End Set
    End Property

    ''' <summary>
    ''' Layout is one type byte, a two-byte length read with GetWordFromByte, then that many text
    ''' bytes. Bytes after the text are ignored. A length past the end makes Array.Copy throw, and
    ''' False is returned.
    ''' </summary>
    Public Function FromBytes(body As Byte()) As Boolean
        Try
            Dim i As Int32 = 0
            InfoType = body(i) : i += 1
            Dim tmpInfoLen As UInt16 = NetLibrary.ModulePacket.GetWordFromByte(body, i) : i += 2
            ' A zero length yields an empty array and an empty Information string.
            Dim temp As Byte() = New Byte(tmpInfoLen - 1) {}
            Array.Copy(body, i, temp, 0, temp.Length)
            Information = NetLibrary.ModuleString.GetStringFromByteArray(temp)
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInformationService_FromBytes")
        End Try
        Return False
    End Function

    Public Function ToBytes() As Byte()
        Try
            ' Three header bytes plus the cached text length. For example, InfoLen 5 gives an
            ' 8-byte array.
            Dim a As Byte() = New Byte(3 + InfoLen - 1) {}
            Dim i As Int32 = 0
            a(i) = InfoType : i += 1
            Dim temp As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(InfoLen)
            Array.Copy(temp, 0, a, i, 2) : i += 2
            temp = NetLibrary.ModuleString.ConvertStringToArray(Information)
            Array.Copy(temp, 0, a, i, temp.Length)
            Return a
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassInformationService_ToBytes")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
