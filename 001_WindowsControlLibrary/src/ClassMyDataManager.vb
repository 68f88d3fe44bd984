Imports NetLibrary
Imports System.Text
Imports CommonDll
Imports System.Threading

Public Class ClassMyDataManager
    ''' <summary>
    ''' 0x3B (the ASCII ';') ends each frame; GetEndFlagPosition cuts frames at its first
    ''' occurrence, Escap rewrites it as FF D8 inside outgoing payloads, and UnEscap turns FF D8
    ''' back into it.
    ''' </summary>
    Private endFlag As Byte = &H3B 'EndFlag
    ''' <summary>
    ''' BatchRecDataThread compares these tags with the first six bytes of a complete frame after
    ''' lowercasing them; a frame matching none of them is handled as ';'-separated text commands.
    ''' </summary>
    Public Const tkepho As String = "tkepho"
    Public Const cmdhrt As String = "cmdhrt"
    Public Const ledcmd As String = "ledcmd"


#Region "组包和内部处理"
    ''' <summary>
    ''' The sender argument carries the enableThread Boolean from BatchRecData, and
    ''' ClassMyDataManager_RecEntireData reads it back to choose pool or inline processing.
    ''' </summary>
    Private Event RecEntireData(ByVal sender As Object, ByVal data As Byte(), ByVal srcTcp As Object)
    Public Event RecRemainData(ByVal sender As Object, ByVal data As Byte())
    ''' <summary>
    ''' Keyed by socketHandle, each entry holds the bytes after the last end flag of that
    ''' connection, waiting for the rest of the frame; the synchronized wrapper lets pool threads
    ''' and receive callbacks touch it concurrently.
    ''' </summary>
    Private remainHash As Hashtable = Hashtable.Synchronized(New Hashtable)


    ''' <summary>
    ''' 对传进来的数组进行组合，将组合后的数组在放到RecEntireData事件中，如果不完整保存起来，下次放进来在处理
    ''' 
    ''' </summary>
    ''' <param name="data">拼接后的数组数据</param>
    ''' <param name="srcTcp"></param>
    ''' <param name="enableThread">是否使用多线程广播第二个参数为拼接后的数组</param>
    ''' <remarks></remarks>
    Public Sub BatchRecData(data As Byte(), ByVal srcTcp As TITCP, ByVal enableThread As Boolean)
        Try
            If data Is Nothing Then Exit Sub
            Dim bytesremain() As Byte
            ' Item returns Nothing for a connection that has never left a partial frame.
            bytesremain = remainHash.Item(srcTcp.socketHandle)
            If bytesremain IsNot Nothing Then
                ' After a merge the entry stays in the table as an empty array, so a later call
                ' finds it non-Nothing but with nothing to prepend.
                If bytesremain.Length > 0 Then '如果是一个空的数组第二次没法转后续的语句
                    ' Example: a stored "CD" plus incoming "E;" gives the 4-byte buffer "CDE;",
                    ' which BatchData then treats as one frame.
                    Dim temp((bytesremain.Length + data.Length - 1)) As Byte
                    Array.Copy(bytesremain, 0, temp, 0, bytesremain.Length)
                    Array.Copy(data, 0, temp, bytesremain.Length, data.Length)
                    data = temp
                    Array.Resize(bytesremain, 0)
                    ' Array.Resize swaps in a new array through the ByRef local, so the table
                    ' still points at the old leftover until this assignment replaces it.
                    remainHash.Item(srcTcp.socketHandle) = bytesremain '必须要加上这句
                End If
            End If
            BatchData(data, srcTcp, enableThread)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecDataInvoke")
        End Try
    End Sub
    Private Sub ClientDispose(ByVal sender As Object, ByVal socketHandle As Integer)

        Try
            remainHash.Remove(socketHandle)
        Catch ex As Exception


            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClientDispose_myData")
        End Try
    End Sub
    ''' <summary>
    ''' Finds the first end flag, raises everything up to and including it as one frame, and
    ''' recurses on the tail. Example: "AB;CD" raises "AB;", then the recursive call on "CD" finds
    ''' no flag and stores it as the connection's remainder.
    ''' </summary>
    Private Sub BatchData(data As Byte(), ByVal srcTcp As TITCP, ByVal enableThread As Boolean)
        Try
            Dim pos As Integer
            pos = GetEndFlagPosition(data)
            If pos <> -1 Then
                ' Upper bound pos gives length pos+1, so the frame keeps its terminator;
                ' BatchRecDataThread's "- 1" when cutting payloads depends on that.
                Dim forsend((pos)) As Byte
                Array.Copy(data, 0, forsend, 0, forsend.Length)
                RaiseEvent RecEntireData(enableThread, forsend, srcTcp)
                ' When the flag is the last byte there is no tail, and the recursion ends without
                ' storing anything.
                If pos <> data.Length - 1 Then
                    ' Tail length is data.Length - pos - 1; for "AB;CD", 5 - 2 - 1 = 2.
                    Dim rr(data.Length - 1 - pos - 1) As Byte
                    Array.Copy(data, pos + 1, rr, 0, rr.Length)
                    BatchData(rr, srcTcp, enableThread)
                End If
            Else
                ' Nothing means no entry yet, so Add is used; an entry emptied by BatchRecData is
                ' non-Nothing and goes to the Else branch.
                If CType(remainHash.Item(srcTcp.socketHandle), Byte()) Is Nothing Then
                    remainHash.Add(srcTcp.socketHandle, data)
                    ' Removing before adding keeps exactly one disposal handler per connection,
                    ' however many partial frames it sends.
                    RemoveHandler srcTcp.clientDispose, AddressOf ClientDispose
                    AddHandler srcTcp.clientDispose, AddressOf ClientDispose
                Else
                    remainHash.Item(srcTcp.socketHandle) = data
                End If
                ' The partial bytes are passed as both sender and data.
                RaiseEvent RecRemainData(data, data)
            End If
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchData")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first end flag, or -1 when there is none or the scan throws.
    ''' </summary>
    Private Function GetEndFlagPosition(data As Byte()) As Integer

        Dim i As Integer
        Try


            For i = 0 To data.Length - 1
                If data(i) = endFlag Then
                    Return i
                End If
            Next
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEndFlagPosition")
        End Try
        Return -1
    End Function
#End Region

#Region "内部接收总入口"
    Public Event RecHeart(ByVal sender As Object, ByVal cmdstr As String, ByVal srcTcp As Object)
    Public Event RecPhotoData(ByVal sender As Object, ByVal cr As ClassPhotoReturn, ByVal oriData As Byte(), ByVal srcTcp As Object)
    Public Event RecLedData(ByVal sender As Object, ByVal transInfo As StruLedTransInfo, ByVal srcTcp As Object)
    Public Event RecNormalCmd(sender As Object, ByVal myRecStr As String, ByVal srcTcp As Object)

    ''' <summary>
    ''' Packs the three values into an Object() for WaitCallback; when queued, several frames cut
    ''' from one buffer can be processed concurrently and finish in any order.
    ''' </summary>
    Private Sub ClassMyDataManager_RecEntireData(sender As Object, data As Byte(), ByVal srcTcp As Object) Handles Me.RecEntireData
        Dim para As Object = New Object() {sender, data, srcTcp}
        If CType(sender, Boolean) Then
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf BatchRecDataThread), para)
        Else
            BatchRecDataThread(para)
        End If
    End Sub
    ''' <summary>
    ''' o is Object() {Boolean, Byte(), TITCP} built by ClassMyDataManager_RecEntireData, and the
    ''' frame still ends with its 0x3B.
    ''' </summary>
    Public Sub BatchRecDataThread(ByVal o As Object)
        Try
            Dim e As Boolean = CBool(o(0))
            Dim realData As Byte() = CType(o(1), Byte())
            Dim srcTcp As TITCP = CType(o(2), TITCP)
            Dim oritcp As TITCP = srcTcp
            ' A frame shorter than the 6-byte tag is dropped without any event.
            If realData.Length < 6 Then Exit Sub
            Dim pfType(5) As Byte
            Array.Copy(realData, 0, pfType, 0, 6)
            ' Encoding.Default plus ToLower makes the tag match case-insensitive.
            Select Case Encoding.Default.GetString(pfType).ToLower
                Case cmdhrt
                    ' The heartbeat is passed on as the whole frame text, tag and terminator
                    ' included.
                    Dim str As String = Encoding.Default.GetString(realData)
                    RaiseEvent RecHeart(e, str, srcTcp)
                Case tkepho
                    ' The payload starts after the 6-byte tag and one more byte and stops before
                    ' the terminator. A 20-byte frame yields 20 - 7 - 1 = 12 payload bytes,
                    ' indexes 7 to 18.
                    Dim pos As Integer = 6 + 1
                    Array.Resize(pfType, realData.Length - pos - 1)
                    Array.Copy(realData, pos, pfType, 0, pfType.Length)
                    ' Payloads must be unescaped before decoding so that FF D8 pairs become 0x3B
                    ' again.
                    pfType = GetUnEscapPF(pfType)
                    If pfType Is Nothing Then Exit Sub
                    Dim pr As New ClassPhotoReturn
                    ' RecPhotoData is raised only when the decode reports success.
                    If pr.GetUnCodePhotoClass(pfType) = True Then
                        RaiseEvent RecPhotoData(e, pr, realData, oritcp)
                    End If
                Case ledcmd
                    Dim pos As Integer = 6 + 1
                    Array.Resize(pfType, realData.Length - pos - 1)
                    Array.Copy(realData, pos, pfType, 0, pfType.Length)
                    pfType = GetUnEscapPF(pfType)

                    ' Payload layout: Int32 vsn, id-length byte, id, command byte, sub-command
                    ' byte, name-length byte, name, Int32 cmdSn, then the rest as data;
                    ' GetEsapForLed writes the same order.
                    pos = 0
                    Dim myVsn As Integer = GetInt32FromByteArray(pfType, pos)
                    pos += 4
                    Dim lenid As Byte = pfType(pos)
                    pos += 1
                    Dim transid As String = GetStringFromByteArray(pfType, lenid, pos)
                    pos += lenid
                    Dim myCmd As Byte = pfType(pos)
                    pos += 1
                    Dim mySubCmd As Byte = pfType(pos)
                    pos += 1
                    Dim cmdlen As Byte = pfType(pos)
                    pos += 1
                    Dim myCmdStr As String = GetStringFromByteArray(pfType, cmdlen, pos)
                    pos += cmdlen
                    Dim cmdSn As Integer = GetInt32FromByteArray(pfType, pos)
                    pos += 4
                    ' Everything after cmdSn is the data; a payload ending right after cmdSn gives
                    ' an empty array.
                    Dim data((pfType.Length - pos - 1)) As Byte
                    Array.Copy(pfType, pos, data, 0, data.Length)
                    Dim myTrans As New StruLedTransInfo
                    myTrans.data = data
                    myTrans.itcp = oritcp
                    myTrans.tid = transid
                    myTrans.vsn = myVsn
                    myTrans.command = myCmd
                    myTrans.subCmd = mySubCmd
                    myTrans.cmdName = myCmdStr
                    myTrans.cmdSn = cmdSn
                    ' The sender here is the unescaped payload.
                    RaiseEvent RecLedData(pfType, myTrans, oritcp)
                Case Else
                    ' Because ';' is also the frame terminator, the last split element is empty
                    ' and the length check skips it.
                    Dim sstr As String() = Encoding.Default.GetString(realData).Split(";"c)
                    For Each myRecStr As String In sstr
                        myRecStr = myRecStr.Replace(";", "")
                        If myRecStr.Length > 0 Then
                            RaiseEvent RecNormalCmd(e, myRecStr, oritcp)
                        End If
                    Next
            End Select

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMyDataManager_RecEntireData")
        End Try
    End Sub

    ''' <summary>
    ''' Serializes transInfo in the layout the ledcmd branch parses, then escapes it; the tag,
    ''' separator byte and terminator are not added here.
    ''' </summary>
    Public Function GetEsapForLed(transInfo As StruLedTransInfo) As Byte()
        Dim sstr1 As Byte() = ConvertStringToArray(transInfo.tid)
        Dim sstr2 As Byte() = ConvertStringToArray(transInfo.cmdName)
        ' Example: a 3-byte tid, 2-byte cmdName and 10 data bytes need 5 + 3 + 3 + 2 + 4 + 10 = 27
        ' bytes.
        Dim oritcp As Byte() = New Byte(5 + sstr1.Length + 1 + 1 + 1 + sstr2.Length + 4 + transInfo.data.Length - 1) {}
        Dim myint31 As Byte() = ConvertInt32ToArray(transInfo.vsn)
        Dim pos As Integer
        Array.Copy(myint31, 0, oritcp, pos, myint31.Length)
        pos += myint31.Length
        oritcp(pos) = CByte(sstr1.Length)
        pos += 1
        Array.Copy(sstr1, 0, oritcp, pos, sstr1.Length)
        pos += sstr1.Length
        oritcp(pos) = CByte(transInfo.command)
        pos += 1
        oritcp(pos) = CByte(transInfo.subCmd)
        pos += 1
        oritcp(pos) = CByte(sstr2.Length)
        pos += 1
        Array.Copy(sstr2, 0, oritcp, pos, sstr2.Length)
        pos += sstr2.Length
        myint31 = ConvertInt32ToArray(transInfo.cmdSn)
        Array.Copy(myint31, 0, oritcp, pos, myint31.Length)
        pos += myint31.Length
        Array.Copy(transInfo.data, 0, oritcp, pos, transInfo.data.Length)
        pos += 1
        Return GetEscap(oritcp)
    End Function

    ''' <summary>
    ''' Escap replaces its ByRef argument with a new array whenever it rewrites a flag, so the
    ''' returned array, not the caller's original, holds the result.
    ''' </summary>
    Public Function GetEscap(b As Byte()) As Byte()
        Escap(b, 0)
        Return b
    End Function
    ''' <summary>
    ''' Example: [01 3B 02] becomes [01 FF D8 02], and the scan resumes at pos + 2 so the inserted
    ''' pair is not examined again.
    ''' </summary>
    Private Sub Escap(ByRef b As Byte(), ByVal startPos As Integer)
        Try
            Dim pos As Integer = IsContainsFlag(b, startPos)
            If pos = -1 Then Exit Sub
            ' Upper bound b.Length makes the result one byte longer, room for the extra byte of
            ' the pair.
            Dim res(b.Length) As Byte
            Array.Copy(b, 0, res, 0, pos)
            res(pos) = &HFF
            res(pos + 1) = &HD8
            Array.Copy(b, pos + 1, res, pos + 2, res.Length - pos - 2)
            b = res
            Escap(b, pos + 2)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    Public Function GetUnEscapPF(b As Byte()) As Byte()
        UnEscap(b, 0)
        Return b
    End Function
    ''' <summary>
    ''' Example: [01 FF D8 02] becomes [01 3B 02], resuming at pos + 1, just after the restored
    ''' flag.
    ''' </summary>
    Private Sub UnEscap(ByRef b As Byte(), ByVal startPos As Integer)
        Try
            Dim pos As Integer = IsContainsFlagUnEscape(b, startPos)
            If pos = -1 Then Exit Sub
            ' Upper bound b.Length - 2 makes the result one byte shorter, since a pair collapses
            ' into one byte.
            Dim res(b.Length - 2) As Byte
            Array.Copy(b, 0, res, 0, pos)
            res(pos) = &H3B
            Array.Copy(b, pos + 2, res, pos + 1, res.Length - pos - 1)
            b = res
            UnEscap(b, pos + 1)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub

    Private Function IsContainsFlagUnEscape(b As Byte(), ByVal startPos As Integer) As Integer
        Dim i As Integer
        Try
            ' The loop stops one before the last byte so that b(i + 1) stays in range.
            For i = startPos To b.Length - 1 - 1
                If b(i) = &HFF And b(i + 1) = &HD8 Then
                    Return i
                End If
            Next
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsFlagUnEscape")
        End Try
        Return -1
    End Function
    Private Function IsContainsFlag(b As Byte(), ByVal startPos As Integer) As Integer
        Dim i As Integer
        Try
            If b Is Nothing Then Return -1
            For i = startPos To b.Length - 1
                If b(i) = &H3B Then
                    Return i
                End If
            Next
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMyDataManager_ IsContainsFlag")
        End Try
        Return -1
    End Function
#End Region
End Class
