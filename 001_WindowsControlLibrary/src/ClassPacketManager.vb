' Frames and unframes packets of a byte protocol in which 0x5B opens and 0x5D closes each packet.
' GetEscap rewrites payload bytes 0x5A, 0x5B, 0x5E and 0x5D as the pairs 5A 02, 5A 01, 5E 02 and
' 5E 01, so no flag byte appears inside a payload, and then adds the two flags. The BatchRecData
' methods find each flagged packet in a received buffer, restore its payload with GetUnEscapPF,
' raise RecEntireData, and recurse on the bytes after the closing flag. Errors are logged and
' swallowed.
Imports CommonDll
Imports System.Timers
Imports NetLibrary

Public Class ClassPacketManager

    ''' <summary>
    ''' 0x5B and 0x5D frame a packet; 0x5A and 0x5E are the lead bytes of the escape pairs that
    ''' stand in for these bytes inside a payload.
    ''' </summary>
    Public Enum PlatFormFlag
        platHeadFlag = &H5B
        platEndFlag = &H5D
        platHeadReplaceFlag = &H5A
        platEndReplaceFlag = &H5E
    End Enum
    ''' <summary>
    ''' Each member is one escape pair, named by its two bytes; IsContainsFlagUnEscape searches for
    ''' that pair, and UnEscap turns it back into a single byte.
    ''' </summary>
    Public Enum FlagPro
        _5A01
        _5A02
        _5E01
        _5E02
    End Enum
    ''' <summary>
    ''' Raised once per packet with the unescaped payload and the flags removed; the sender is the
    ''' caller's object in BatchRecDataPara and the payload array itself in BatchRecData.
    ''' </summary>
    Public Event RecEntireData(ByVal sender As Object, ByVal recBytes As Byte(), ByVal itcp As TITCP)
    ''' <summary>
    ''' 批量，方式一
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub BatchRecDataPara(ByVal recBytes As Byte(), ByVal itcp As TITCP, ByVal other As Object)
        Try

            If recBytes Is Nothing Then
                Return
            End If
            ' Buffers shorter than 10 bytes are ignored, and this includes a trailing remainder
            ' passed back by the recursion below.
            If recBytes.Length < 10 Then
                Return
            End If
            Dim startPos As Integer
            Dim flagEnd As Integer
            Dim dataBuffer As Byte()
            startPos = IsContainsFlag(recBytes, PlatFormFlag.platHeadFlag, 0)
            If startPos = -1 Then
                Return
            End If
            ' The closing flag is searched for from the opening flag onward. Bytes before the
            ' first 0x5B are skipped, and an opening flag with no closing flag is dropped rather
            ' than kept for a later call.
            flagEnd = IsContainsFlag(recBytes, PlatFormFlag.platEndFlag, startPos)
            If flagEnd = -1 Then
                Return
            End If
            If flagEnd > startPos Then
                startPos += 1
                ' The payload length is flagEnd minus the advanced startPos, so adjacent flags 5B
                ' 5D give an empty payload.
                ReDim dataBuffer(flagEnd - startPos - 1)
                Array.Copy(recBytes, startPos, dataBuffer, 0, dataBuffer.Length)

                dataBuffer = GetUnEscapPF(dataBuffer)
                RaiseEvent RecEntireData(other, dataBuffer, itcp)

                flagEnd += 1
                If flagEnd < recBytes.Length Then
                    Array.Resize(dataBuffer, recBytes.Length - flagEnd)
                    Array.Copy(recBytes, flagEnd, dataBuffer, 0, dataBuffer.Length)
                    BatchRecDataPara(dataBuffer, itcp, other)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecData_ClassPacketManager")
        End Try

    End Sub

    ''' <param name="recBytes"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub BatchRecData(ByVal recBytes As Byte(), ByVal itcp As TITCP)
        Try

            Dim startPos As Integer
            Dim flagEnd As Integer
            Dim dataBuffer As Byte()
            startPos = IsContainsFlag(recBytes, PlatFormFlag.platHeadFlag, 0)
            If startPos = -1 Then
                Return
            End If
            flagEnd = IsContainsFlag(recBytes, PlatFormFlag.platEndFlag, startPos)
            If flagEnd = -1 Then
                Return
            End If
            If flagEnd > startPos Then
                ' Example: for 11 5B 01 02 5D 5B 03 5D, the flags are at 1 and 4, and startPos
                ' becomes 2, so the payload 01 02 is raised. The remainder 5B 03 5D then recurses
                ' and raises 03. Unlike BatchRecDataPara, this method has no 10-byte minimum.
                startPos += 1
                ReDim dataBuffer(flagEnd - startPos - 1)
                Array.Copy(recBytes, startPos, dataBuffer, 0, dataBuffer.Length)

                dataBuffer = GetUnEscapPF(dataBuffer)
                RaiseEvent RecEntireData(dataBuffer, dataBuffer, itcp)

                flagEnd += 1
                If flagEnd < recBytes.Length Then
                    Array.Resize(dataBuffer, recBytes.Length - flagEnd)
                    Array.Copy(recBytes, flagEnd, dataBuffer, 0, dataBuffer.Length)
                    BatchRecData(dataBuffer, itcp)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecData_ClassPacketManager1")
        End Try


    End Sub
    ''' <summary>
    ''' 将其有转义符的报文还原
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnEscapPF(ByVal b As Byte()) As Byte()

        ' 5A 01 is undone before 5A 02 because every 0x5A in an escaped payload leads a pair. The
        ' reverse order would fail: the original bytes 5A 01 are sent as 5A 02 01, and restoring
        ' 5A 02 first would produce 5A 01, which the next pass would wrongly turn into 5B.
        UnEscap(b, FlagPro._5A01)
        UnEscap(b, FlagPro._5A02)
        UnEscap(b, FlagPro._5E01)
        UnEscap(b, FlagPro._5E02)
        Return b
    End Function
    ''' <summary>
    ''' 还原
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Private Sub UnEscap(ByRef b As Byte(), ByVal f As FlagPro, Optional ByVal startPos As Integer = 0)

        Try
            Dim replaceFlag As Byte
            Select Case f
                Case FlagPro._5A01
                    replaceFlag = &H5B
                Case FlagPro._5A02
                    replaceFlag = &H5A
                Case FlagPro._5E01
                    replaceFlag = &H5D
                Case FlagPro._5E02
                    replaceFlag = &H5E
            End Select
            Dim isEscapPos As Integer
            isEscapPos = IsContainsFlagUnEscape(b, f, startPos)
            If isEscapPos = -1 Then
                Return
            End If
            Dim recB As Byte()
            ReDim recB(b.Length - 1 - 1)

            ' Example: 01 5A 01 02 with _5A01 finds the pair at 1, copies 01, writes 0x5B, then
            ' copies the remaining 02, giving 01 5B 02, one byte shorter.
            Array.Copy(b, 0, recB, 0, isEscapPos)
            recB(isEscapPos) = replaceFlag
            Array.Copy(b, isEscapPos + 2, recB, isEscapPos + 1, recB.Length - isEscapPos - 1)
            b = recB
            ' Resuming at isEscapPos + 1 keeps a restored byte from being matched again. For
            ' instance, 5A 02 02 must become 5A 02 in the _5A02 pass, not 5A.
            UnEscap(b, f, isEscapPos + 1)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    Private Function IsContainsFlagUnEscape(ByVal b As Byte(), ByVal f As FlagPro, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then Return -1
            Dim flagAr(1) As Byte
            Select Case f
                Case FlagPro._5A01
                    flagAr(0) = &H5A
                    flagAr(1) = &H1
                Case FlagPro._5A02
                    flagAr(0) = &H5A
                    flagAr(1) = &H2
                Case FlagPro._5E01
                    flagAr(0) = &H5E
                    flagAr(1) = &H1
                Case FlagPro._5E02
                    flagAr(0) = &H5E
                    flagAr(1) = &H2
            End Select
            ' The loop stops one byte early so that b(i + 1) stays in range; arrays shorter than
            ' two bytes yield -1.
            For i As Integer = startPos To b.Length - 1 - 1
                If ((b(i) = flagAr(0)) And (b(i + 1) = flagAr(1))) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPacketManager_ IsContainsFlagUnEscape")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 转义
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEscap(ByVal b As Byte()) As Byte()
        ' 0x5A and 0x5E are escaped before 0x5B and 0x5D so that the lead bytes inserted for the
        ' flags are not escaped again. Example: payload 01 5B 02 becomes 01 5A 01 02 and is sent
        ' as 5B 01 5A 01 02 5D.
        Escap(b, 0, PlatFormFlag.platHeadReplaceFlag)
        Escap(b, 0, PlatFormFlag.platHeadFlag)
        Escap(b, 0, PlatFormFlag.platEndReplaceFlag)
        Escap(b, 0, PlatFormFlag.platEndFlag)

        ' VB array bounds give the upper index, so recB holds b.Length + 2 bytes: the payload plus
        ' the two flags.
        Dim recB(b.Length + 1) As Byte
        recB(0) = PlatFormFlag.platHeadFlag
        Array.Copy(b, 0, recB, 1, b.Length)
        recB(recB.Length - 1) = PlatFormFlag.platEndFlag
        Return recB
    End Function
    ''' <summary>
    ''' 转义处理
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="startPos"></param>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Private Sub Escap(ByRef b As Byte(), ByVal startPos As Integer, ByVal f As PlatFormFlag)

        Try
            Dim replaceFlag As Byte
            Dim replacedFlag As Byte
            Select Case f
                Case PlatFormFlag.platHeadFlag
                    replaceFlag = &H1
                    replacedFlag = PlatFormFlag.platHeadReplaceFlag
                Case PlatFormFlag.platHeadReplaceFlag
                    replaceFlag = &H2
                    replacedFlag = PlatFormFlag.platHeadReplaceFlag
                Case PlatFormFlag.platEndFlag
                    replaceFlag = &H1
                    replacedFlag = PlatFormFlag.platEndReplaceFlag
                Case PlatFormFlag.platEndReplaceFlag
                    replaceFlag = &H2
                    replacedFlag = PlatFormFlag.platEndReplaceFlag
            End Select
            Dim isEscapPos As Integer
            isEscapPos = IsContainsFlag(b, f, startPos)
            If isEscapPos = -1 Then
                Return
            End If
            Dim recB As Byte()
            ReDim recB(b.Length)

            Array.Copy(b, 0, recB, 0, isEscapPos)
            recB(isEscapPos) = replacedFlag
            recB(isEscapPos + 1) = replaceFlag
            ' The array grows by one byte. The lead byte replaces the flag at isEscapPos, the
            ' pair's second byte follows it, and the rest of the array shifts right by one.
            Array.Copy(b, isEscapPos + 1, recB, isEscapPos + 2, recB.Length - isEscapPos - 2)
            b = recB
            ' The search resumes past the new pair, so the inserted bytes are never scanned again.
            Escap(b, isEscapPos + 2, f)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    Private Function IsContainsFlag(ByVal b As Byte(), ByVal f As PlatFormFlag, ByVal startPos As Integer) As Integer
        Try
            If b Is Nothing Then Return -1

            For i As Integer = startPos To b.Length - 1
                If (b(i) = f) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassPacketManager_ IsContainsFlag")
        End Try
        Return -1
    End Function

End Class
