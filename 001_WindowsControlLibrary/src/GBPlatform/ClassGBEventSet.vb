Namespace GBPlatform
Public Class ClassGBEventSet
    ''' <summary>
    ''' Every entry parsed by FromBytes, added by Add or assigned through EventSetlist lands here.
    ''' GetEventSet serializes this list, and Tobytes uses its Count as the count byte. Nothing in
    ''' this class ever clears it.
    ''' </summary>
    Private eventSetListValue As List(Of ClassGBEventSetSubContent) = New List(Of ClassGBEventSetSubContent)
    Private eventSetTypeValue As EnumGBEventSetType

    ''' <summary>
    ''' Output layout is one type byte, one entry-count byte, then the GetEventSet payload for the
    ''' current EventSetType. For example, type 删除特定几项事件 with IDs 5 and 7 gives {type, 2, 5, 7}. On
    ''' any exception the error is logged and Nothing is returned.
    ''' </summary>
    Public Function Tobytes() As Byte()
        Try
            Dim i As Int32 = 0
            Dim body As Byte() = New Byte(1) {}
            body(i) = EventSetType : i += 1
            ' The list count is narrowed to a Byte. A list of more than 255 entries overflows,
            ' which is caught, and the method returns Nothing.
            body(i) = EventSetlist.Count : i += 1
            Dim temp As Byte() = GetEventSet(EventSetType)
            Array.Resize(body, body.Length + temp.Length)
            Array.Copy(temp, 0, body, i, temp.Length) : i += temp.Length
            Return body
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassEventSet_Tobytes")
        End Try
        Return Nothing
    End Function
    '解析
    Public Function FromBytes(body As Byte()) As Boolean
        ' The count byte at index 1 is skipped, and the number of entries comes only from the
        ' remaining length. Entries are appended to the existing list, so parsing twice duplicates
        ' them. A type not named in the Select falls through and returns False, and a body too
        ' short to index is caught and returns False.
        Try
            Dim i As Int32 = 0
            Dim tmpEventSetType As EnumGBEventSetType
            tmpEventSetType = body(i)
            EventSetType = tmpEventSetType : i += 1
            Select Case tmpEventSetType
                Case EnumGBEventSetType.删除终端所有现有事件
                    Return True
                Case EnumGBEventSetType.删除特定几项事件
                    ' Skip the count byte. Every byte after it is one sub ID with no content, so a
                    ' two-byte body yields an empty list and True.
                    i += 1
                    Dim temp As Byte() = New Byte(body.Length - i - 1) {}
                    Array.Copy(body, i, temp, 0, temp.Length)
                    For Each b As Byte In temp
                        Dim eventSetSubContent As New ClassGBEventSetSubContent
                        eventSetSubContent.EventSetSubID = b
                        EventSetlist.Add(eventSetSubContent)
                    Next
                    Return True
                Case EnumGBEventSetType.更新事件, EnumGBEventSetType.追加事件, EnumGBEventSetType.修改事件
                    i += 1
                    ' Each entry is an ID byte, a length byte, then that many text bytes. For
                    ' example, {type, 1, 3, 2, x, y} yields one entry with ID 3 and two content
                    ' bytes. If a length runs past the end, Array.Copy throws and False is
                    ' returned, but entries added before that point stay in the list.
                    While i < body.Length
                        Dim eventSetSubID As Byte = body(i) : i += 1
                        Dim eventSetSubContentLen As Byte = body(i) : i += 1
                        ' A length byte of 0 gives an empty array and so an empty content string.
                        Dim tempbody As Byte() = New Byte(eventSetSubContentLen - 1) {}
                        Array.Copy(body, i, tempbody, 0, tempbody.Length) : i += tempbody.Length
                        Dim eventSetSubContent As String = NetLibrary.ModuleString.GetStringFromByteArray(tempbody)

                        Dim setcontent As New ClassGBEventSetSubContent
                        setcontent.EventSetSubID = eventSetSubID
                        setcontent.EventSetSubContent = eventSetSubContent
                        EventSetlist.Add(setcontent)
                    End While
                    Return True
            End Select
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassEventSet_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 添加事件
    ''' </summary>
    ''' <param name="EventSetType"></param>
    ''' <param name="EventSetSubID"></param>
    ''' <param name="EventSetSubContent"></param>
    Public Sub Add(ByVal EventSetType As EnumGBEventSetType, ByVal EventSetSubID As Byte, ByVal EventSetSubContent As String)
        Try
            Dim setcontent As New ClassGBEventSetSubContent
            setcontent.EventSetSubID = EventSetSubID
            setcontent.EventSetSubContent = EventSetSubContent
            Me.EventSetType = EventSetType
            EventSetlist.Add(setcontent)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassEventSet_Add")
        End Try
    End Sub

    ''' <summary>
    ''' 事件列表
    ''' </summary>
    ''' <returns></returns>
    Public Property EventSetlist As List(Of ClassGBEventSetSubContent)
        Get
            Return eventSetListValue
        End Get
        Set(value As List(Of ClassGBEventSetSubContent))
            eventSetListValue = value
        End Set
    End Property

    ''' <summary>
    ''' For 删除特定几项事件 each entry contributes only its ID byte. Every other type contributes ID,
    ''' length and text bytes. If an exception occurs, the bytes built so far are returned rather
    ''' than Nothing.
    ''' </summary>
    Public Function GetEventSet(eventType As EnumGBEventSetType) As Byte()
        ' Start from an empty array so that each entry only ever grows it.
        Dim retBody As Byte() = New Byte(0) {} : Array.Resize(retBody, 0)
        Try
            For Each eventset As ClassGBEventSetSubContent In EventSetlist
                Dim c As Integer = retBody.Length
                If eventType = EnumGBEventSetType.删除特定几项事件 Then
                    Array.Resize(retBody, 1 + retBody.Length)
                    retBody(c) = eventset.EventSetSubID
                Else
                    ' Grow by the cached content length plus the two header bytes. The copy below
                    ' relies on the re-encoded text having that same length.
                    Array.Resize(retBody, eventset.EventSetSubContentLen + 2 + retBody.Length)
                    retBody(c) = eventset.EventSetSubID : c += 1
                    retBody(c) = eventset.EventSetSubContentLen : c += 1
                    Dim temp() As Byte = NetLibrary.ModuleString.ConvertStringToArray(eventset.EventSetSubContent)
                    Array.Copy(temp, 0, retBody, c, temp.Length)
                End If
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEventSet")
        End Try
        Return retBody
    End Function
    '事件设置类型
    Public Property EventSetType As EnumGBEventSetType
        Get
            ' Tobytes writes this enum as the first byte, and GetEventSet uses it to choose the
            ' entry layout.
            Return eventSetTypeValue
        End Get
        Set(value As EnumGBEventSetType)
            eventSetTypeValue = value
        End Set
    End Property
End Class

''' <summary>
''' 事件设置内容
''' </summary>
Public Class ClassGBEventSetSubContent
    ''' <summary>
    ''' Used as a single ID byte in both entry layouts.
    ''' </summary>
    Private eventSetSubIDValue As Byte		 				'设置序号
    ''' <summary>
    ''' Written only by the EventSetSubContent setter, so it always matches the last content that
    ''' was assigned.
    ''' </summary>
    Private eventSetSubContentLenValue As Byte						'设置内容长度
    Private eventSetSubContentValue As String						'设置内容

    Public Property EventSetSubID As Byte
        Get
            Return eventSetSubIDValue
        End Get
        Set(value As Byte)
            eventSetSubIDValue = value
        End Set
    End Property

    Public ReadOnly Property EventSetSubContentLen As Byte
        Get
            Return eventSetSubContentLenValue
        End Get

    End Property

    Public Property EventSetSubContent As String
        Get
            Return eventSetSubContentValue
        End Get
        Set(value As String)
            ' The length is computed before the value is stored. Encoded text over 255 bytes
            ' overflows the Byte and throws, leaving the old content and length unchanged.
            eventSetSubContentLenValue = NetLibrary.ModuleString.ConvertStringToArray(value).Length()
            eventSetSubContentValue = value
        End Set
    End Property

End Class
End Namespace
