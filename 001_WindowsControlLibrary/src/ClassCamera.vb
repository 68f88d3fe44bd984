' Collects the numbered packets of one camera photo and joins them back into a single byte stream.
' BatchPhotoPack stores each packet in a SortedDictionary keyed by packet number. Because of that,
' GetPhotoNumList, GetMaxPhotoNum and CheckRequireList see the numbers in ascending order and can
' report gaps to be resent. GetEntirePhotoData concatenates packets 0 up to the highest number and
' trims the last one after its FF D9 end marker. It then empties the store, whether it succeeds or
' not. ClassPhoto holds the number and bytes of a single packet.
Imports CommonDll

''' <summary>
''' 摄像头照片组包类
''' </summary>
Public Class ClassCamera
    Implements IDisposable
#Region "IDisposable Support"
    Protected Friend disposed As Boolean = False
    ' 重载支持处置。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请不要更改此代码。请将清理代码放入 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' After disposing, photoListValue is Nothing, so GetPhotoListCount returns 0, BatchPhotoPack
    ''' does nothing and GetPhotoNumList returns Nothing. The disposed flag is set on every call,
    ''' including one with disposing False, and later calls then skip the cleanup.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    ClearPhotoList()
                    Me.photoListValue = Nothing

                    Me.Terminalid = Nothing
                    Me.Tag = Nothing

                    Me.Speed = 0
                    Me.retryCountValue = 0
                    Me.ResendPosition = 0
                    Me.PhotoNum = 0
                    Me.Lng = 0
                    Me.Lat = 0
                    Me.LastRecTime = Nothing
                    Me.CreateTime = Nothing
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPhoto_DISPOSE")
        End Try
    End Sub
#End Region
#Region "属性"
    Private isRecEndFlagValue As Boolean
    ''' <summary>
    ''' 最后一个结束标记
    ''' </summary>
    Public Property IsRecEndFlag() As Boolean
        Get
            Return isRecEndFlagValue
        End Get
        Set(ByVal value As Boolean)
            isRecEndFlagValue = value
        End Set
    End Property

    Private resendPositionValue As Integer
    ''' <summary>
    ''' 重发包的位置
    ''' </summary>
    Public Property ResendPosition() As Integer
        Get
            Return resendPositionValue
        End Get
        Set(ByVal value As Integer)
            resendPositionValue = value
        End Set
    End Property

    Private retryCountValue As Integer

    ''' <summary>
    ''' 重试次数
    ''' </summary>
    Public Property RetryCount() As Integer
        Get
            Return retryCountValue
        End Get
        Set(ByVal value As Integer)
            retryCountValue = value
        End Set
    End Property

    Private isRaisedValue As Boolean

    ''' <summary>
    ''' 是否已经抛出
    ''' </summary>
    Public Property IsRaised() As Boolean
        Get
            Return isRaisedValue
        End Get
        Set(ByVal value As Boolean)
            isRaisedValue = value
        End Set
    End Property

    Private terminalIDValue As String

    Public Property Terminalid() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property
    Private tagValue As Object

    Public Property Tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property

    Private cameraNoValue As Integer

    Public Property CameraNo() As Integer
        Get
            Return cameraNoValue
        End Get
        Set(ByVal value As Integer)
            cameraNoValue = value
        End Set
    End Property
    Private photoNumValue As Integer

    Public Property PhotoNum() As Integer
        Get
            Return photoNumValue
        End Get
        Set(ByVal value As Integer)
            photoNumValue = value
        End Set
    End Property

    Private createTimeValue As DateTime = Nothing

    Public Property CreateTime() As DateTime
        Get
            Return createTimeValue
        End Get
        Set(ByVal value As DateTime)
            createTimeValue = value
        End Set
    End Property
    Private lastRecTimeValue As DateTime = Nothing

    Public Property LastRecTime() As DateTime
        Get
            Return lastRecTimeValue
        End Get
        Set(ByVal value As DateTime)
            lastRecTimeValue = value
        End Set
    End Property
    Private speedValue As Integer

    Public Property Speed() As Integer
        Get
            Return speedValue
        End Get
        Set(ByVal value As Integer)
            speedValue = value
        End Set
    End Property
    Private latValue As Single

    Public Property Lat() As Single
        Get
            Return latValue
        End Get
        Set(ByVal value As Single)
            latValue = value
        End Set
    End Property
    Private lngValue As Single

    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal value As Single)
            lngValue = value
        End Set
    End Property

    Private mmSourceValue As GBPlatform.EnumGBMutiMediaEventCode
    Public Property mmSource() As GBPlatform.EnumGBMutiMediaEventCode
        Get
            Return mmSourceValue
        End Get
        Set(ByVal value As GBPlatform.EnumGBMutiMediaEventCode)
            mmSourceValue = value
        End Set
    End Property
    Private mmFormatValue As GBPlatform.EnumGBMultiMediaFormatCode
    Public Property mmFormat() As GBPlatform.EnumGBMultiMediaFormatCode
        Get
            Return mmFormatValue
        End Get
        Set(ByVal value As GBPlatform.EnumGBMultiMediaFormatCode)
            mmFormatValue = value
        End Set
    End Property
    Private mmTypeValue As GBPlatform.EnumGBMultiMediaType
    Public Property mmType() As GBPlatform.EnumGBMultiMediaType
        Get
            Return mmTypeValue
        End Get
        Set(ByVal value As GBPlatform.EnumGBMultiMediaType)
            mmTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by packet number. SortedDictionary enumerates keys in ascending order, which
    ''' GetMaxPhotoNum and RequireResendList rely on. A key appears at most once, so a repeated
    ''' packet number overwrites the entry rather than adding one.
    ''' </summary>
    Private photoListValue As SortedDictionary(Of Integer, ClassPhoto) = New SortedDictionary(Of Integer, ClassPhoto)
    ''' <summary>
    ''' Taken by BatchPhotoPack when it adds or replaces a packet and by GetPhotoNumList while it
    ''' enumerates the keys.
    ''' </summary>
    Private photoListLock = New Object
#End Region
#Region "公共方法"
    ''' <summary>
    ''' Gives 0 once Dispose has set the dictionary to Nothing.
    ''' </summary>
    Public Function GetPhotoListCount() As Integer
        If photoListValue IsNot Nothing Then
            Return photoListValue.Count
        End If
        Return 0
    End Function
    ''' <summary>
    ''' 组包
    ''' </summary>
    Public Sub BatchPhotoPack(ByVal photoNum As Integer, ByVal pData() As Byte)
        ' After Dispose the dictionary is Nothing, and incoming packets are dropped.
        If photoListValue Is Nothing Then Return
        SyncLock photoListLock
            If Not photoListValue.ContainsKey(photoNum) Then
                Dim tmpClass As ClassPhoto = New ClassPhoto
                tmpClass.PhotoNum = photoNum
                tmpClass.PhotoData = pData
                photoListValue.Add(photoNum, tmpClass)
            Else
                ' A packet number that is already stored gets a new ClassPhoto holding the latest
                ' data, so a resent packet replaces the earlier copy.
                Dim tmpPhotoClass = New ClassPhoto
                tmpPhotoClass.PhotoNum = photoNum
                tmpPhotoClass.PhotoData = pData
                photoListValue.Item(photoNum) = (tmpPhotoClass)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' 获得组好的字节流
    ''' </summary>
    Public Function GetEntirePhotoData() As Byte()
        Try
            ' The highest stored number bounds the loop. With no packets it is -1, so the loop
            ' does not run and the method clears the store and returns Nothing.
            Dim packNum As Integer = GetMaxPhotoNum()
            Dim tmp(0) As Byte
            ' tmp starts empty, and each packet is appended by resizing it and copying at the old
            ' length.
            Array.Resize(tmp, 0)
            For i = 0 To packNum
                ' Numbers missing from the store give Nothing and are skipped, so the result is
                ' the remaining packets joined without gaps. Example: packets 0 and 1 of 100 bytes
                ' each, plus packet 2 of 50 bytes with FF at index 30, give 100 + 100 + 32 = 232
                ' bytes.
                Dim ttt() As Byte = GetPhotoByPhotoNum(i)
                If i = packNum Then
                    ' If the highest packet holds no data, the loop ends here and the method falls
                    ' through to clear the store and return Nothing.
                    If ttt Is Nothing Then Continue For
                    Dim k As Integer = GetEndFlagIndex(ttt)
                    ' Without an end marker in this packet, the whole packet is kept.
                    If k < 0 Then k = ttt.Length - 2
                    ' k moves from the FF byte to the D9 byte, so copying k + 1 bytes keeps both
                    ' marker bytes and drops whatever follows. Example: FF at index 30 gives k =
                    ' 31 and 32 bytes copied.
                    k += 1
                    Dim len = tmp.Length
                    Array.Resize(tmp, k + 1 + tmp.Length)
                    Array.Copy(ttt, 0, tmp, len, k + 1)
                    ' The store is emptied before returning, so a second call sees no packets.
                    ClearPhotoList()
                    Return tmp
                Else
                    If ttt IsNot Nothing Then
                        Dim len = tmp.Length
                        Array.Resize(tmp, ttt.Length + tmp.Length)
                        Array.Copy(ttt, 0, tmp, len, ttt.Length)
                    End If
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEntirePhotoData")
        End Try
        ' Reached on an exception or when the highest packet has no data; the store is cleared in
        ' these cases too.
        ClearPhotoList()
        Return Nothing
    End Function
    ''' <summary>
    ''' 清空已有的数据包
    ''' </summary>
    Public Sub ClearPhotoList()
        Try
            If photoListValue IsNot Nothing Then photoListValue.Clear()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClearPhotoList")
        End Try
    End Sub
    ''' <summary>
    ''' 根据包序号获得包内容
    ''' </summary>
    Public Function GetPhotoByPhotoNum(ByVal pn As Integer) As Byte()
        Try
            If photoListValue Is Nothing Then Return Nothing
            ' Unknown numbers and a disposed store both give Nothing.
            If photoListValue.ContainsKey(pn) Then
                Return photoListValue.Item(pn).PhotoData
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPhotoByPhotoNum")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取结束标记的位置
    ''' </summary>
    Public Function GetEndFlagIndex(ByVal photoData() As Byte) As Integer
        Try
            ' Scans for the first FF byte directly followed by D9 and returns the index of the FF.
            ' Arrays shorter than two bytes skip the loop and give -1. A Nothing array throws
            ' inside the Try, is logged, and also gives -1.
            For i = 0 To photoData.Length - 2
                If photoData(i) = &HFF And photoData(i + 1) = &HD9 Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEndFlagIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 获取照片组中最大的包序号
    ''' </summary>
    Public Function GetMaxPhotoNum() As Integer
        ' The list comes from a SortedDictionary, so its last element is the highest packet
        ' number. -1 means the store is empty or disposed.
        Dim lst As List(Of Integer) = GetPhotoNumList()
        If lst Is Nothing OrElse lst.Count = 0 Then Return -1
        Return lst(lst.Count - 1)
    End Function

    ''' <summary>
    ''' 获得包序列列表
    ''' </summary>
    Public Function GetPhotoNumList() As List(Of Integer)
        Try
            Dim lst As List(Of Integer) = New List(Of Integer)
            If photoListValue IsNot Nothing Then
                ' Keys are copied into a new list under the lock, so callers can inspect them
                ' after it is released. A disposed store gives Nothing rather than an empty list.
                SyncLock photoListLock
                    For Each kvp As KeyValuePair(Of Integer, ClassPhoto) In photoListValue
                        lst.Add(kvp.Key)
                    Next
                End SyncLock
                Return lst
            End If
            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPhotoNumList" & ex.StackTrace)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 取得缺失的包列表
    ''' </summary>
    Public Function CheckRequireList() As List(Of Integer)
        Try
            Dim pnlst As List(Of Integer) = GetPhotoNumList()
            ' Nothing here means the store has been disposed.
            If pnlst Is Nothing Then Return Nothing
            Return RequireResendList(pnlst)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckRequireList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 已收到的序列数组，返回此次需要重传序列
    ''' </summary>
    Public Function RequireResendList(ByVal recList As List(Of Integer)) As List(Of Integer)
        Try
            Dim lst As List(Of Integer) = New List(Of Integer)

            ' Counts from 0 up to the last element, which is the maximum only when recList is
            ' ascending, as GetPhotoNumList gives it. Example: having received 0, 1, 3 and 5 gives
            ' 2 and 4 to resend. An empty list makes recList(-1) throw; the Catch logs it and
            ' Nothing is returned.
            For j = 0 To recList(recList.Count - 1)
                If Not recList.Contains(j) Then
                    lst.Add(j)
                End If
            Next
            Return lst
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RequireResend")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' recList中的最大值
    ''' </summary>
    Public Function GetMax(ByVal recList As List(Of Integer)) As Integer
        ' Uses the LINQ Max aggregate. An empty list throws, and there is no Try here to catch it.
        Return Aggregate rl In recList Into Max(rl)
    End Function
#End Region
End Class
''' <summary>
''' 包数据类
''' </summary>
Public Class ClassPhoto
    Implements IDisposable
#Region "IDisposable Support"
    Protected Friend disposed As Boolean = False
    ' 重载支持处置。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请不要更改此代码。请将清理代码放入 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Drops the data reference and resets the number. The flag makes repeated calls do nothing
    ''' further.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposed Then
                If disposing Then
                    Me.photoDataValue = Nothing
                    Me.PhotoNum = 0
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPhoto_DISPOSE")
        End Try
    End Sub
#End Region
#Region "属性"
    Private photoNumValue As Integer
    ''' <summary>
    ''' 数据包序号
    ''' </summary>
    Public Property PhotoNum() As Integer
        Get
            Return photoNumValue
        End Get
        Set(ByVal value As Integer)
            photoNumValue = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, but BatchPhotoPack replaces it with whatever
    ''' array it is given.
    ''' </summary>
    Private photoDataValue As Byte() = New Byte(-1) {}
    ''' <summary>
    ''' 包数据
    ''' </summary>
    Public Property PhotoData() As Byte()
        Get
            Return photoDataValue
        End Get
        Set(ByVal value As Byte())
            photoDataValue = value
        End Set
    End Property
#End Region
End Class
