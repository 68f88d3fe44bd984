Namespace GBPlatform
''' <summary>
''' A question message made of a flag, the question text and a list of answers.
''' </summary>
Public Class ClassGBQuestionDownload
    ''' <summary>
    ''' Not part of ToBytes or FromBytes. It is only held for whoever sends the reply.
    ''' </summary>
    Private serialNoForAckValue As UInt16							'应答流水号

    ''' <summary>
    ''' 转换为byte[]
    ''' </summary>
    ''' <returns></returns>
    Public Function ToBytes() As Byte()
        ' Layout is a flag byte, a one-byte question length, the question text, then each answer's
        ' bytes with no answer count. For example, a 4-byte question and one answer with 2 content
        ' bytes give 2 + 4 + 5 = 11 bytes.
        Try
            Dim body As Byte() = New Byte(1 + 1 + QuestionContentLen - 1) {}
            Dim i As Int32 = 0
            body(i) = MsgFlag : i += 1
            body(i) = QuestionContentLen : i += 1
            Dim temp As Byte() = NetLibrary.ModuleString.ConvertStringToArray(Questions)
            Array.Copy(temp, 0, body, i, temp.Length) : i += temp.Length
            For Each questionaswer As ClassGBQuestionAnswer In QuestionAnswerList
                temp = questionaswer.ToBytes
                ' An answer whose ToBytes returned Nothing is skipped, so the output then holds
                ' fewer answers than the list.
                If temp IsNot Nothing Then
                    Array.Resize(body, body.Length + temp.Length)
                    Array.Copy(temp, 0, body, i, temp.Length) : i += temp.Length
                End If
            Next
            Return body
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 从数组中解析
    ''' </summary>
    ''' <param name="body"></param>
    ''' <returns></returns>
    Public Function FromBytes(body As Byte()) As Boolean
        ' Answers are read until the body ends, because no answer count is present. Each answer's
        ' FromBytes advances i. Results are appended to QuestionAnswerList without clearing it.
        Try
            Dim i As Int32 = 0
            MsgFlag = body(i) : i += 1
            ' The question length is a single byte, so the question text is at most 255 bytes.
            Dim questionLen As Byte = body(i) : i += 1
            Dim temp As Byte() = New Byte(questionLen - 1) {}
            Array.Copy(body, i, temp, 0, temp.Length)
            Questions = NetLibrary.ModuleString.GetStringFromByteArray(temp) : i += temp.Length

            While i < body.Length
                Dim questionAnswer As New ClassGBQuestionAnswer
                If questionAnswer.FromBytes(i, body) Then
                    QuestionAnswerList.Add(questionAnswer)
                Else
                    ' A malformed answer stops parsing with False. Answers already added stay in
                    ' the list.
                    Return False
                End If
            End While
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Duplicate answer IDs are not rejected here. IsContainsAnswerId can be used beforehand to
    ''' check.
    ''' </summary>
    Public Sub AddAnswer(answerId As Byte, answerContent As String)
        Try
            Dim qadd As New ClassGBQuestionAnswer
            qadd.AnswerID = answerId
            qadd.AnswerContent = answerContent
            QuestionAnswerList.Add(qadd)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddAnswer")
        End Try
    End Sub
    ''' <summary>
    ''' Sets only the flag and the question text and leaves the answers untouched. The flag value is
    ''' whatever tmf.ToByte returns.
    ''' </summary>
    Public Sub Add(questionS As String, tmf As ClassGBTextMsgFlag)
        Try
            Dim tmfValue As Byte = tmf.ToByte
            MsgFlag = tmfValue
            Questions = questionS
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_Add")
            ' Unlike the other methods, this one rethrows after logging, so the caller sees the
            ' failure.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns the zero-based index of the first answer with a matching ID. It returns -1 when
    ''' there is no match or when an exception occurs.
    ''' </summary>
    Public Function IsContainsAnswerId(answerId As Byte) As Int32
        Try
            Dim ix As Int32 = 0
            For Each qanswer As ClassGBQuestionAnswer In QuestionAnswerList
                If qanswer.AnswerID = answerId Then
                    Return ix
                End If
                ix += 1
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsAnswerId")
        End Try
        Return -1
    End Function
    Public Property SerialNoForAck As UInt16
        Get
            Return serialNoForAckValue
        End Get
        Set(value As UInt16)
            serialNoForAckValue = value
        End Set
    End Property
    Private msgFlagValue As EnumGBTextMsgFlag						'标识
    Public Property MsgFlag As EnumGBTextMsgFlag
        Get
            Return msgFlagValue
        End Get
        Set(value As EnumGBTextMsgFlag)
            msgFlagValue = value
        End Set
    End Property
    Private questionContentLenValue As Byte							'问题长度
    Public ReadOnly Property QuestionContentLen As Byte
        Get
            Return questionContentLenValue
        End Get
    End Property
    Private questionsValue As String								'问题内容
    Public Property Questions As String
        Get
            Return questionsValue
        End Get
        Set(value As String)
            ' Encoded text over 255 bytes overflows the Byte length and throws before the question
            ' is stored.
            questionContentLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length
            questionsValue = value
        End Set
    End Property
    ''' <summary>
    ''' ToBytes serializes this list in order, and FromBytes appends to it.
    ''' </summary>
    Private questionAnswerListValue As List(Of ClassGBQuestionAnswer) = New List(Of ClassGBQuestionAnswer)
    Public Property QuestionAnswerList As List(Of ClassGBQuestionAnswer)
        Get
            Return questionAnswerListValue
        End Get
        Set(value As List(Of ClassGBQuestionAnswer))
            questionAnswerListValue = value
        End Set
    End Property
End Class
End Namespace
