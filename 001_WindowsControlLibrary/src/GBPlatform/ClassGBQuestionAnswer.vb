Namespace GBPlatform
''' <summary>
''' A plain pair of answer serial number and answer ID. Neither ToBytes nor FromBytes here reads or
''' writes it.
''' </summary>
Public Class ClassGBQuestionAnswerAction						'答案
    Private answerSerialNoValue As UInt16						'答案序号
    Public Property AnswerSerialNo As UInt16
        Get
            Return answerSerialNoValue
        End Get
        Set(value As UInt16)
            answerSerialNoValue = value
        End Set
    End Property
    Private answerIDValue As Byte
    Public Property AnswerID As Byte
        Get
            Return answerIDValue
        End Get
        Set(value As Byte)
            answerIDValue = value
        End Set
    End Property
End Class

''' <summary>
''' One answer entry on the wire: an ID byte, a two-byte content length, then the content bytes.
''' </summary>
Public Class ClassGBQuestionAnswer							'问题
    Private answerIDValue As Byte							'答案ID
    ''' <summary>
    ''' Set only by the AnswerContent setter, so it matches the last content assigned.
    ''' </summary>
    Private answerContentLenValue As UInt16
    Public ReadOnly Property AnswerContentLen As UInt16
        Get
            Return answerContentLenValue
        End Get
    End Property
    Private answerContentValue As String					'答案内容

    ''' <summary>
    ''' 转换为byte[]
    ''' </summary>
    ''' <returns></returns>
    Public Function ToBytes() As Byte()
        ' The array starts empty and is grown once to its full size. ConvertShortToArray supplies
        ' the two length bytes.
        Try
            Dim m As Byte() = New Byte(0) {}
            Array.Resize(m, 0)
            Dim h As Int32 = 0
            ' Three header bytes plus the content length. For example, content encoding to 4 bytes
            ' gives 7 bytes in total.
            Dim le As UInt16 = 3 + +AnswerContentLen
            Array.Resize(m, m.Length + le)

            m(h) = AnswerID : h += 1
            Array.Copy(NetLibrary.ModulePacket.ConvertShortToArray(AnswerContentLen), 0, m, h, 2) : h += 2
            Dim temp As Byte() = NetLibrary.ModuleString.ConvertStringToArray(AnswerContent)
            Array.Copy(temp, 0, m, h, temp.Length) : h += temp.Length
            Return m
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassQuestionAnswer_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 从数组中解析
    ''' </summary>
    ''' <param name="body"></param>
    ''' <returns></returns>
    Public Function FromBytes(ByRef i As Int32, body As Byte()) As Boolean
        ' Reads from position i and advances i past this answer, which lets
        ' ClassGBQuestionDownload parse answers back to back. The index comes first in the
        ' argument list here, the opposite order from ClassGBInfomationDDSubItem.FromBytes.
        Try
            AnswerID = body(i) : i += 1
            Dim v As Byte() = New Byte(0) {}
            Dim answerLen As UInt16 = NetLibrary.ModulePacket.GetWordFromByte(body, i) : i += 2
            ' A zero length leaves an empty array and an empty answer. A length past the buffer
            ' makes Array.Copy throw, and False is returned.
            Array.Resize(v, answerLen)
            Array.Copy(body, i, v, 0, v.Length)
            AnswerContent = NetLibrary.ModuleString.GetStringFromByteArray(v) : i += v.Length
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassQuestionAnswer_FromBytes")
        End Try
        Return False
    End Function

    Public Property AnswerID As Byte
        Get
            Return answerIDValue
        End Get
        Set(value As Byte)
            answerIDValue = value
        End Set
    End Property

    Public Property AnswerContent As String
        Get
            Return answerContentValue
        End Get
        Set(value As String)
            ' Encoded content longer than 65535 bytes overflows and throws before the content is
            ' stored.
            answerContentLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            answerContentValue = value
        End Set
    End Property

End Class
End Namespace
