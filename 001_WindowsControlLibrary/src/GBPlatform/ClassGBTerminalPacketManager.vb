' Splits a raw receive buffer into frames delimited by 0x7E bytes, removes the 0x7D escape pairs
' from each frame body and raises RecEntireData once per frame. BatchRecDataPara and BatchRecData
' run the same loop. IsContainsFlag finds the opening and closing flags, UnEscap rewrites the body
' through ByRef, the event fires, and the method recurses on whatever follows the closing flag.
' The class keeps no buffer between calls, so bytes after the last complete frame are not carried
' over.
Imports CommonDll.ClassGPSApplication
Imports CommonDll.ModulePublic
Imports CommonDll.ClassMySqlConnection
Namespace GBPlatform
Public Class ClassGBTerminalPacketManager

    Private Enum EnumPlatFormFlag As Byte
        platHeadFlag = &H7E '标志位0x7E
        platHeadReplaceFlag = &H7D '定义行为对行为二不一样
    End Enum
    Private Enum EnumFlagPro As Byte
        _7d01 = &H0
        _7D02 = &H1
    End Enum
    ''' <summary>
    ''' recBytes is the unescaped body without its flag bytes. oriData is the buffer given to that
    ''' particular call, so for the second and later frames it is the tail left after the earlier
    ''' frames.
    ''' </summary>
    Public Event RecEntireData(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As NetLibrary.TITCP, ByVal trackManager As ClassTrackTidManager, ByVal oriData() As Byte)
    Public Sub BatchRecDataPara(ByVal recBytes() As Byte, ByVal itcp As NetLibrary.TITCP, ByVal other As Object, ByVal trackManager As ClassTrackTidManager)
        Try
            If recBytes Is Nothing Then
                Exit Sub
            End If
            ' The 10-byte check also applies to each tail passed back in by the recursion, so a
            ' final frame of fewer than 10 bytes in a batch is not raised here.
            If recBytes.Length < 10 Then
                Exit Sub
            End If
            Dim flagPos As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, 0)
            If flagPos = -1 Then
                Exit Sub
            End If
            ' Two adjacent 0x7E bytes are read as the end of one frame followed by the start of
            ' the next, so the second one becomes the opening flag. For example, 7E 7E 7E yields
            ' an empty body.
            If flagPos + 1 < recBytes.Length AndAlso recBytes(flagPos + 1) = &H7E Then
                flagPos = flagPos + 1
            End If
            Dim endFlagPos As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, flagPos + 1)
            If endFlagPos = -1 Then
                Exit Sub
            End If
            ' The closing search starts past flagPos, so this holds whenever a closing flag was
            ' found. After the increment, flagPos is the first body byte and the body length is
            ' endFlagPos - flagPos.
            If endFlagPos > flagPos Then
                flagPos = flagPos + 1
                Dim recMsgBytes(endFlagPos - flagPos - 1) As Byte
                System.Array.Copy(recBytes, flagPos, recMsgBytes, 0, recMsgBytes.Length)
                UnEscap(recMsgBytes, 0)
                RaiseEvent RecEntireData(other, recMsgBytes, itcp, trackManager, recBytes)
                endFlagPos = endFlagPos + 1
                If endFlagPos < recBytes.Length Then
                    ' Array.Resize allocates a new array, so the body already handed to the event
                    ' is not overwritten by the tail copied here.
                    Array.Resize(recMsgBytes, recBytes.Length - endFlagPos)
                    System.Array.Copy(recBytes, endFlagPos, recMsgBytes, 0, recMsgBytes.Length)
                    BatchRecDataPara(recMsgBytes, itcp, other, trackManager)
                End If
            End If
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "BatchRecData_ClassGBTerminalPacketManager" & er.StackTrace & BitConverter.ToString(recBytes))
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same framing as BatchRecDataPara, but without the 10-byte minimum, and the body
    ''' array itself is passed as the event sender. A Nothing buffer still ends early, because
    ''' IsContainsFlag returns -1.
    ''' </summary>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal itcp As NetLibrary.TITCP, ByVal trackManager As ClassTrackTidManager)
        Try
            Dim flagPos As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, 0)
            If flagPos = -1 Then
                Exit Sub
            End If
            If flagPos + 1 < recBytes.Length AndAlso recBytes(flagPos + 1) = &H7E Then
                flagPos = flagPos + 1
            End If
            Dim endFlagPos As Integer = IsContainsFlag(recBytes, EnumPlatFormFlag.platHeadFlag, flagPos + 1)
            If endFlagPos = -1 Then
                Exit Sub
            End If
            ' Example: for 7E AA BB 7E CC, flagPos becomes 1 and the body is AA BB. The call then
            ' recurses on CC, which has no flag and returns.
            If endFlagPos > flagPos Then
                flagPos = flagPos + 1
                Dim recMsgBytes(endFlagPos - flagPos - 1) As Byte
                System.Array.Copy(recBytes, flagPos, recMsgBytes, 0, recMsgBytes.Length)
                UnEscap(recMsgBytes, 0)
                RaiseEvent RecEntireData(recMsgBytes, recMsgBytes, itcp, trackManager, recBytes)
                endFlagPos = endFlagPos + 1
                If endFlagPos < recBytes.Length Then
                    Array.Resize(recMsgBytes, recBytes.Length - endFlagPos)
                    System.Array.Copy(recBytes, endFlagPos, recMsgBytes, 0, recMsgBytes.Length)
                    BatchRecData(recMsgBytes, itcp, trackManager)
                End If
            End If
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "BatchRecData_ClassGBTerminalPacketManager2")
        End Try
    End Sub

#Region "反转义"
    ''' <summary>
    ''' Decodes one escape pair per call and recurses for the next. The first 7D 01 or 7D 02 at or
    ''' after startPos becomes a single 7D or 7E, so b shrinks by one byte per pair and is replaced
    ''' through ByRef. For example, 01 7D 02 03 becomes 01 7E 03.
    ''' </summary>
    Public Sub UnEscap(ByRef b() As Byte, ByVal startPos As Integer)
        Try
            Dim flagPro As Byte = &H0
            Dim intFlag As Integer = 0
            Dim flagPos As Integer = IsContainsFlagUnEscape(b, intFlag, startPos)
            If intFlag = 2 Then
                flagPro = &H7E
            Else
                flagPro = &H7D
            End If
            If flagPos = -1 Then
                Exit Sub
            End If
            Dim tarBytes(b.Length - 2) As Byte
            '拷贝位置定位0，拷贝长度定位flagPos。因为拷贝的第一个长度是从0开始，所以实际长度包括0 ,即是 flagPos+1，
            System.Array.Copy(b, 0, tarBytes, 0, flagPos)
            tarBytes(flagPos) = flagPro
            '拷贝开始位置定位，flagPos+2因为要把 7d02 这个占两个字节给替换了。
            System.Array.Copy(b, flagPos + 2, tarBytes, flagPos + 1, tarBytes.Length - flagPos - 1)
            b = tarBytes
            ' Scanning resumes after the decoded byte, so 7D 01 02 becomes 7D 02 and is not
            ' decoded again.
            UnEscap(b, flagPos + 1)
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
#End Region
    '标志位0x7E,标志字节0x7E可表示为0x7D后紧跟一个0x02；
    '标志位0x7D,标志字节0x7D可表示为0x7D后紧跟一个0x01。
    ''' <summary>
    ''' 通用反转义
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="flag"></param>
    ''' <param name="startPos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsContainsFlagUnEscape(ByVal b() As Byte, ByRef flag As Integer, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            ' The loop stops at the next-to-last byte so index + 1 stays in range. Arrays shorter
            ' than two bytes return -1, and flag keeps the caller's value when nothing matches.
            For index As Integer = startPos To b.Length - 2
                If b(index) = &H7D And b(index + 1) = &H1 Then
                    flag = 1
                    Return index
                ElseIf b(index) = &H7D And b(index + 1) = &H2 Then
                    flag = 2
                    Return index
                End If
            Next
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ClassGBTerminalPacketManager_ IsContainsFlagPro")
        End Try
        Return -1
    End Function
    Private Function IsContainsFlag(ByVal b() As Byte, ByVal f As EnumPlatFormFlag, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then
                Return -1
            End If
            ' Returns the first index at or after startPos that holds the flag byte. A startPos
            ' past the end returns -1 without looping.
            For index As Integer = startPos To b.Length - 1
                If b(index) = f Then
                    Return index
                End If
            Next
        Catch er As Exception
            CommonDll.ClassMyLog.WriteException(er, TraceEventType.Critical, "ClassGBTerminalPacketManager_ IsContainsFlag")
        End Try
        Return -1
    End Function
End Class
End Namespace
