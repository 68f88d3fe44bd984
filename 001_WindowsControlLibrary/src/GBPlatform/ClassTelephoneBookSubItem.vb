Imports CommonDll
Namespace GBPlatform
Public Class ClassTelephoneBookSubItem

    ''' <summary>
    ''' The values act as bits: 1 is incoming, 2 is outgoing, and 3 is both.
    ''' </summary>
    Public Enum CallRightFlag
        呼入_呼出 = 3
        呼入 = 1
        呼出 = 2
    End Enum

    Private contactUserValue As String  '联系人
    Public Property ContactUser As String
        Get
            Return contactUserValue
        End Get
        Set(value As String)
            ' The byte length is cached on every set so ToBytes can size its buffer. A name longer
            ' than 255 bytes overflows this Byte field.
            contactUserLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            contactUserValue = value
        End Set
    End Property
    Private contactUserLenValue As Byte
    Public ReadOnly Property ContactUserLen As Byte '联系人长度
        Get
            Return contactUserLenValue
        End Get

    End Property
    Private phoneNumValue As String '电话号码
    Public Property PhoneNum As String
        Get
            Return phoneNumValue
        End Get
        Set(value As String)
            phoneLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            phoneNumValue = value
        End Set
    End Property
    Private phoneLenValue As Byte
    Public ReadOnly Property PhoneLen As Byte '电话号码长度
        Get
            Return phoneLenValue
        End Get

    End Property
    Private callRightValue As CallRightFlag
    Public Property CallRight As CallRightFlag '呼入/呼出标记字
        Get
            Return callRightValue
        End Get
        Set(value As CallRightFlag)
            callRightValue = value
        End Set
    End Property

    Public Function ToBytes() As Byte()
        Try
            ' The layout is [call right][phone length][phone bytes][name length][name bytes]. An
            ' 11-byte number and a 4-byte name give 1 + 1 + 11 + 1 + 4 = 18 bytes.
            Dim re(2 + PhoneLen + 1 + ContactUserLen - 1) As Byte
            Dim i As Integer = 0
            re(i) = CallRight
            i += 1
            re(i) = PhoneLen
            i += 1
            ' The string is converted again with the same function the setter used, so its length
            ' matches PhoneLen and the copy fills exactly the reserved span.
            Dim temp As Byte() = NetLibrary.ModuleString.ConvertStringToArray(PhoneNum)
            Array.Copy(temp, 0, re, i, temp.Length)
            i += temp.Length
            re(i) = ContactUserLen
            i += 1
            temp = NetLibrary.ModuleString.ConvertStringToArray(ContactUser)
            Array.Copy(temp, 0, re, i, temp.Length)
            Return re
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTelephoneBookSubItem_ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one item starting at body(i) and leaves i just past it, so ClassTelePhoneBookSet can
    ''' loop over items. A body that ends early throws, is logged, and returns False with i partly
    ''' advanced.
    ''' </summary>
    Public Function FromBytes(ByRef i As Integer, body As Byte()) As Boolean
        Try
            ' The call-right byte is stored as the enum without checking that it is 1, 2 or 3.
            CallRight = body(i)
            i += 1
            Dim len As Byte = 0

            len = body(i)
            i += 1
            ' A zero length gives a bound of -1 and an empty array, so an empty number or name
            ' decodes without error.
            Dim temp(len - 1) As Byte
            Array.Copy(body, i, temp, 0, temp.Length)
            PhoneNum = NetLibrary.ModuleString.GetStringFromByteArray(temp)
            i += temp.Length

            len = body(i)
            i += 1
            Array.Resize(temp, len)
            Array.Copy(body, i, temp, 0, temp.Length)
            ContactUser = NetLibrary.ModuleString.GetStringFromByteArray(temp)
            i += temp.Length
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTelephoneBookSubItem_FromBytes")

        End Try
        Return False
    End Function

End Class
End Namespace
