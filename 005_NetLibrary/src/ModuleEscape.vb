' Escapes and unescapes framed byte data and searches byte arrays for single bytes or multi-byte
' markers. Escap turns each occurrence of one byte into a two-byte pair and UnEscap turns each
' occurrence of a two-byte pair back into one byte. Both rebuild the array one occurrence at a
' time, recurse past the rewritten spot, and replace the caller's array through ByRef. The search
' helpers return a start index or -1, and several of them log and swallow exceptions, returning -1
' or False.
Imports CommonDll

Public Module ModuleEscape

    ''' <summary>
    ''' 反转义函数,查找0x7D 0x02,并将0x7D 0x02转成0x7E,非0x7d ,0x01转成0x7d
    ''' </summary>
    ''' <param name="b">源数组</param>
    ''' <param name="searchFlag">要查找的标记</param>
    ''' <param name="replaceFlag">要替换的标记</param>
    ''' <param name="startPos">开始位置</param>
    Public Sub UnEscap(ByRef b As Byte(), ByVal searchFlag() As Byte, ByVal replaceFlag As Byte, ByVal startPos As Integer)
        Try
            Dim pos As Integer = IsContainsFlagUnEscape(b, searchFlag, replaceFlag, startPos)
            If pos = -1 Then
                Exit Sub
            End If
            ' Each occurrence shrinks the array by one byte: bytes before pos are kept, the pair
            ' becomes replaceFlag, and the tail is copied from pos + 2. For example, 01 7D 02 03
            ' with pair 7D 02 and replaceFlag 7E becomes 01 7E 03.
            Dim result(b.Length - 2) As Byte
            Array.Copy(b, 0, result, 0, pos)
            result(pos) = replaceFlag
            Array.Copy(b, pos + 2, result, pos + 1, (result.Length - pos - 1))
            ' b is replaced only after the new array is complete, so if a later step throws the
            ' caller keeps the last fully unescaped array.
            b = result
            ' The scan resumes just after the written byte, so it is not matched again; each
            ' occurrence costs a full array copy and one more recursion level.
            UnEscap(b, searchFlag, replaceFlag, pos + 1)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UnEscap")
        End Try
    End Sub

    ''' <summary>
    ''' 判断数组中是否包含标示符
    ''' </summary>
    ''' <param name="b">原数组</param>
    ''' <param name="fB">要查找的标示符数组</param>
    ''' <param name="startPos">开始位置</param>
    ''' <returns>存在，返回标示符在数组中的索引；不存在返回-1</returns>
    Private Function IsContainsFlagUnEscape(ByVal b() As Byte, ByVal fB() As Byte, ByVal replaceFlag As Byte, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            ' Stopping at Length - 2 keeps b(i + 1) in range; only the first two bytes of fB are
            ' compared.
            For i As Integer = startPos To b.Length - 2
                If b(i) = fB(0) And b(i + 1) = fB(1) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ModulePacket_ IsContainsFlagUnEscape")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 转义函数,遇到0x7E的字节,会改成0x7d,0x02,0x7d,会改成0x7d,0x01
    ''' </summary>
    ''' <param name="b">源数组</param>
    ''' <param name="searchFlag">要查找的标记</param>
    ''' <param name="replaceFlag">要替换的标记</param>
    ''' <param name="startPos">开始位置</param>
    Public Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal searchFlag As Byte, ByVal replaceFlag() As Byte)
        Try
            Dim nextByte As Byte = replaceFlag(1)
            Dim temp As Byte = replaceFlag(0)
            '查找标志位置,遇到7e,7d转换成7d,02
            '遇到7d,则转换成7d,01
            Dim pos As Integer = IsContainsFlag(b, searchFlag, startPos)
            If pos = -1 Then
                '不包含，则退出
                Exit Sub
            End If
            ' Each occurrence grows the array by one byte: the found byte becomes replaceFlag(0),
            ' replaceFlag(1) follows, and the old tail shifts right by one.
            Dim result(b.Length) As Byte
            Array.Copy(b, 0, result, 0, pos)
            result(pos) = temp
            result(pos + 1) = nextByte
            Array.Copy(b, pos + 1, result, pos + 2, (result.Length - pos - 2))
            b = result
            ' Resuming at pos + 2 skips the inserted pair, so a pair that starts with searchFlag
            ' itself, such as 7D becoming 7D 01, is not escaped again and the recursion ends.
            Escap(b, pos + 2, searchFlag, replaceFlag)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Escap")
        End Try
    End Sub

    ''' <summary>
    ''' 判断数组中是否包含标示符
    ''' </summary>
    ''' <param name="b">原数组</param>
    ''' <param name="searchFlag">标示符</param>
    ''' <param name="startPos">开始位置</param>
    ''' <returns>存在，返回标示符在数组中的索引；不存在返回-1</returns>
    Public Function IsContainsFlag(ByVal b() As Byte, ByVal searchFlag As Byte, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            ' A startPos at or past the end runs no iterations and yields -1.
            For i As Integer = startPos To b.Length - 1
                If b(i) = searchFlag Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ModulePacket_ IsContainsFlag")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 判断数组中是否包含标示符
    ''' </summary>
    ''' <param name="searchBytes">原数组</param>
    ''' <param name="flag">标示符</param>
    ''' <param name="sindex">开始位置</param>
    ''' <returns>存在，返回标示符在数组中的索引；不存在返回-1</returns>
    Public Function IsContainsFlag(ByVal searchBytes() As Byte, ByVal flag() As Byte, ByVal sindex As Integer) As Integer
        Try
            If searchBytes Is Nothing Then
                Return -1
            End If
            ' A start position with too little room left for the whole flag cannot match.
            If (sindex > searchBytes.Length - flag.Length) Then
                Return -1
            End If
            While sindex <= searchBytes.Length - flag.Length
                Dim result As Integer = GetFlagIndexInArray(searchBytes, flag, sindex)
                ' -1 (first byte absent) and a real index both end the search; only -2 (first byte
                ' found but the rest differs) moves sindex forward by one from its previous value
                ' and asks again.
                If result >= -1 Then
                    Return result
                End If
                sindex += 1
            End While
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ModulePacket_ IsContainsFlag")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 判断数组中是否包含标示符
    ''' </summary>
    ''' <param name="searchBytes">原数组</param>
    ''' <param name="flag">标示符</param>
    ''' <param name="sindex">开始位置</param>
    ''' <returns>存在，返回标示符在原数组中的索引；不存在返回-1，首字节匹配但标示符不一致，返回-2</returns>
    Private Function GetFlagIndexInArray(ByVal searchBytes() As Byte, ByVal flag() As Byte, ByVal sindex As Integer) As Integer
        Try
            ' Only the first occurrence of flag(0) at or after sindex is tested.
            Dim PacketHeadIndex As Integer = Array.IndexOf(searchBytes, flag(0), sindex)
            If PacketHeadIndex = -1 Then
                Return -1
            End If
            Dim temp(flag.Length - 1) As Byte
            ' If that occurrence is within flag.Length bytes of the end, the copy throws and the
            ' empty catch turns it into -1.
            Array.Copy(searchBytes, PacketHeadIndex, temp, 0, temp.Length)
            If IsArrayEquals(temp, flag) Then
                Return PacketHeadIndex
            Else
                Return -2
            End If
        Catch ex As Exception
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 判断两个数组是否一样
    ''' </summary>
    ''' <param name="ar1">第1个数组</param>
    ''' <param name="ar2">第2个数组</param>
    ''' <returns>如果一样，返回true，否则返回false</returns>
    Public Function IsArrayEquals(ByVal ar1() As Byte, ByVal ar2() As Byte) As Boolean
        Try
            ' Arrays of different lengths are unequal without comparing elements; a Nothing
            ' argument throws, is logged, and gives False.
            If ar1.Length <> ar2.Length Then
                Return False
            End If
            For i As Integer = 0 To ar1.Length - 1
                If ar1(i) <> ar2(i) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "IsArrayEquals")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the index of the first zero byte, or -1 when there is none.
    ''' </summary>
    Public Function GetZeroIndex(ByVal tmp() As Byte) As Integer
        Dim index As Integer = 0
        For Each b As Byte In tmp
            If b = 0 Then
                Return index
            End If
            index += 1

        Next
        Return -1


    End Function

    ''' <summary>
    ''' Returns the index of the first byte equal to c, or -1.
    ''' </summary>
    Public Function GetCharIndex(ByVal tmp() As Byte, ByVal c As Byte) As Integer
        For i As Integer = 0 To tmp.Length - 1
            If tmp(i) = c Then
                Return i
            End If


        Next
        Return -1
    End Function
    Public Function GetFlagIndex(ByVal recData() As Byte, ByVal flag() As Byte) As Integer
        ' Searches the whole array from index 0.
        Return GetFlagIndex(recData, flag, 0)
    End Function
    Public Function GetFlagIndex(ByVal recData() As Byte, ByVal flag() As Byte, ByVal startIndex As Integer) As Integer
        ' An empty or missing flag, or data shorter than the flag, can never match.
        If flag Is Nothing OrElse flag.Length = 0 Then
            Return -1
        End If
        If recData Is Nothing OrElse recData.Length < flag.Length Then
            Return -1
        End If
        Dim zeroByte As Byte = flag(0) '第0字节
        Dim i As Integer = startIndex
        Dim index As Integer
        Do While i < recData.Length
            index = 0
            ' Array.IndexOf jumps straight to the next candidate that matches the flag's first
            ' byte.
            index = Array.IndexOf(recData, zeroByte, i)
            If index = -1 Then
                Return -1
            End If
            ' Later candidates would sit even closer to the end, so an overrun here means no match
            ' is possible.
            If index + flag.Length > recData.Length Then
                '越界
                Return -1
            End If

            Dim j As Integer = 0
            Dim isFind As Boolean = True
            Do While j < flag.Length
                If flag(j) <> recData(index + j) Then
                    isFind = False
                    Exit Do
                End If
                j += 1
            Loop
            If isFind Then
                Return index
            End If
            ' The search restarts one past the failed candidate, so overlapping matches are found:
            ' 7E 7E 01 with flag 7E 01 fails at 0 and matches at 1.
            i = index
            i += 1
        Loop
        Return -1
    End Function

End Module
