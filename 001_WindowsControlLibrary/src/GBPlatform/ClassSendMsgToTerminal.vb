Option Explicit On
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
Public Class ClassSendMsgToTerminal
    '===================================================================
    '批量发送报文给客户端
    '===================================================================
    Private blockSize As UShort = 512
    ''' <summary>
    ''' Splits msgBody into 512-byte chunks and hands each one to crcList.GetSerialNo with the
    ''' connection. Every returned serial is written into qd.SerialNoForAck, so after the loop qd
    ''' holds the last chunk's serial.
    ''' </summary>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, simCard As String, msgBody() As Byte, itcp As NetLibrary.TITCP, crcList As ClassCrcSendByte, isNeedACK As EnumGBIsNeedAck, qd As ClassGBQuestionDownload)
        Try

            Dim bodyLen As Integer = msgBody.Length
            Dim oldBodyLen As Integer = bodyLen
            Dim i As Integer = 0
            Dim N As UShort = bodyLen \ blockSize
            ' Rounds up and forces at least one chunk: 1100 bytes gives 2 + 1 = 3 chunks (512,
            ' 512, 76), 1024 bytes gives exactly 2, and an empty body still produces one empty
            ' chunk.
            If bodyLen Mod blockSize <> 0 OrElse bodyLen = 0 Then N += 1
            Dim totalPackageCount As Integer = N
            For i = 1 To N
                ' Any chunk that ends before the body's end is full. Otherwise the else branch
                ' takes the remainder, which is a full 512 bytes when the length is an exact
                ' multiple.
                If i * blockSize < bodyLen Then
                    Dim Data(blockSize - 1) As Byte
                    Array.Copy(msgBody, (i - 1) * blockSize, Data, 0, Data.Length)
                    Dim serialNo As UInteger = crcList.GetSerialNo(Data, itcp)
                    qd.SerialNoForAck = serialNo
                Else
                    ' The bound bodyLen - (i - 1) * blockSize - 1 is -1 for an empty body, giving
                    ' a zero-length array, which is why the copy is guarded.
                    Dim Data(bodyLen - (i - 1) * blockSize - 1) As Byte
                    If bodyLen <> 0 Then Array.Copy(msgBody, (i - 1) * blockSize, Data, 0, Data.Length)
                    Dim serialNo As UInteger = crcList.GetSerialNo(Data, itcp)
                    qd.SerialNoForAck = serialNo
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendMsg1")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same chunking as the overload above, but the serials returned by GetSerialNo are
    ''' discarded.
    ''' </summary>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, simCard As String, msgBody() As Byte, itcp As NetLibrary.TITCP, crcList As ClassCrcSendByte, EnumGBIsNeedAck As EnumGBIsNeedAck)
        Try

            Dim bodyLen As Integer = msgBody.Length
            Dim oldBodyLen As Integer = bodyLen
            Dim i As Integer = 0
            Dim N As UShort = bodyLen \ blockSize
            If bodyLen Mod blockSize <> 0 OrElse bodyLen = 0 Then N += 1
            Dim totalPackageCount As Integer = N
            For i = 1 To N
                If i * blockSize < bodyLen Then
                    Dim Data(blockSize - 1) As Byte
                    Array.Copy(msgBody, (i - 1) * blockSize, Data, 0, Data.Length)
                    crcList.GetSerialNo(Data, itcp)
                    If EnumGBIsNeedAck = EnumGBIsNeedAck.需要确认 Then
                    End If
                Else
                    Dim Data(bodyLen - (i - 1) * blockSize - 1) As Byte
                    If bodyLen <> 0 Then Array.Copy(msgBody, (i - 1) * blockSize, Data, 0, Data.Length)
                    crcList.GetSerialNo(Data, itcp)

                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMsgForArray2")
        End Try
    End Sub
    ''' <summary>
    ''' Builds a 5-byte acknowledgement body: the terminal's serial number and command ID, each high
    ''' byte first, then the result byte. Serial &amp;H1234 becomes &amp;H12, &amp;H34.
    ''' </summary>
    Public Sub SendNormalACKToTerminal(simCard As String, TITCP As NetLibrary.TITCP, crclist As ClassCrcSendByte, terminalSerialNo As UShort, terminalCmdID As EnumGBMsgDefine, result As EnumACKResult)
        Try

            Dim body(4) As Byte
            Dim i As Integer = 0

            ' Shifts bind tighter than And, so this is (terminalSerialNo >> 8) And &HFF.
            body(i) = terminalSerialNo >> 8 And &HFF
            i += 1
            body(i) = terminalSerialNo And &HFF
            i += 1
            body(i) = terminalCmdID >> 8 And &HFF
            i += 1
            body(i) = terminalCmdID And &HFF
            i += 1
            body(i) = result
            ' Five bytes is below blockSize, so this goes out as a single chunk.
            BatchSendMsg(32769, simCard, body, TITCP, crclist, EnumGBIsNeedAck.不需要确认)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendNormalACKToTerminal")
        End Try
    End Sub


End Class
End Namespace
