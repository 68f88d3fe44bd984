' Builds and parses "*HQ" I2 frames exchanged over TITCP connections. BatchSend writes an ASCII
' header carrying tid, local time as HHmmss, a "T" time or "L" message-type field, the flag byte
' and the payload length. The raw content bytes and a '#' byte follow the header. BatchRecI2 finds
' the payload comma through GetPayloadSplitterIndex and GetPreSplitterIndex, copies the declared
' number of bytes and raises recI2TransMitData. The GenerateSendTest overloads build the same
' frames without a connection. Exceptions are logged through ClassMyLog instead of being raised to
' the caller.
Imports System.Text
Imports NetLibrary
Imports CommonDll
Imports System.Data.SqlClient

Public Class ClassI2Manager

#Region "事件"
    '不明消息事件
    Public Event RecI2TimeEvent(ByVal o As Object, ByVal tid As String, ByVal flag As EnumComControlType, ByVal posBytes() As Byte, ByVal content() As Byte, ByVal interval As Integer, ByVal itcp As TITCP)
    Public Event RecI2LMsgEvent(ByVal o As Object, ByVal tid As String, ByVal flag As EnumComControlType, ByVal posBytes() As Byte, ByVal content() As Byte, ByVal msgType As EnumI2MessageType, ByVal itcp As TITCP)
    ''' <summary>
    ''' Raised by BatchRecI2 with the whole received byte array as sender and the extracted payload
    ''' as content.
    ''' </summary>
    Public Event recI2TransMitData(ByVal o As Object, ByVal tid As String, ByVal content() As Byte)
    Public Event RecI2ErrorMsgEvent(ByVal o As Object, ByVal tid As String, ByVal recStr As String, ByVal recBytes() As Byte, ByVal itcp As TITCP)
    Public Event RecI2NormalICCard(ByVal o As Object, ByVal tid As String, ByVal dtQian As EnumDriverWorkState, ByVal cardNo As String, ByVal itcp As TITCP)
#End Region

    ''' <summary>
    ''' Looks backward from i - 1 and stops before position 0, so 0 means no comma was found; e.g.
    ''' in "*HQ,7,4,AB" with i = 7 it returns 5.
    ''' </summary>
    Function GetPreSplitterIndex(ByVal recStr As String, ByVal i As Integer) As Integer
        i -= 1
        Dim findindex As Integer = 0
        While (i > 0)
            If recStr(i) = "," Then
                findindex = i
                Exit While
            End If
            i -= 1
        End While
        Return findindex
    End Function

    ''' <summary>
    ''' Each comma is tested from the left, and the last comma is the fallback when none passes. For
    ''' bytes "*HQ,9,3,A,B" (11 bytes), comma 3 has no earlier comma past position 0. Comma 5
    ''' declares 9 bytes, which overrun the buffer. Comma 7 declares 3 bytes ending at 11 with no
    ''' comma byte from there, so 7 is returned and the payload is "A,B".
    ''' </summary>
    Private Function GetPayloadSplitterIndex(ByVal recStr As String, ByVal recBytes() As Byte) As Integer
        Dim c As Integer = recStr.IndexOf(",")
        While c > 0
            Dim p As Integer = GetPreSplitterIndex(recStr, c)
            Dim n As Integer
            ' Array.IndexOf with a start equal to the length returns -1, so a payload that ends
            ' exactly at the buffer end passes.
            If p > 0 AndAlso Integer.TryParse(recStr.Substring(p + 1, c - p - 1), n) AndAlso n >= 0 AndAlso c + 1 + n <= recBytes.Length AndAlso Array.IndexOf(recBytes, CByte(&H2C), c + 1 + n) < 0 Then
                Return c
            End If
            c = recStr.IndexOf(",", c + 1)
        End While
        Return recStr.LastIndexOf(",")
    End Function

    ''' <summary>
    ''' The field before the payload comma is the payload length, and the payload starts right
    ''' after that comma. The payload comma is the first one whose length field covers every later
    ''' comma byte. Example: for "...,4,ABCD" the field "4" copies the 4 bytes after that
    ''' comma. Byte offsets come from recStr positions, so recStr must hold one character per byte
    ''' up to that comma. A parse or copy failure is logged and no event is raised.
    ''' </summary>
    Public Sub BatchRecI2(ByVal recStr As String, ByVal recBytes() As Byte, ByVal tcp As TITCP)
        Try
            ' tid is the second comma-separated field; Split on a frame with no comma throws,
            ' which the Catch logs.
            Dim tid As String = recStr.Split(",")(1)
            Dim startIndex As Integer = GetPayloadSplitterIndex(recStr, recBytes)
            Dim valueLen As Integer
            Dim i As Integer = GetPreSplitterIndex(recStr, startIndex) + 1
            ' Mid is 1-based, so start i + 1 and length startIndex - i take the characters between
            ' the two commas; CInt throws on a non-numeric field.
            Dim midStrNew As String = Mid(recStr, i + 1, startIndex - i)
            valueLen = CInt(midStrNew)

            ' A length of 0 gives an empty array and an event with empty content.
            Dim dubData(valueLen - 1) As Byte
            Array.Copy(recBytes, startIndex + 1, dubData, 0, dubData.Length)
            RaiseEvent recI2TransMitData(recBytes, tid, dubData)
            startIndex += 1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecI2")
        End Try
    End Sub

    Public Sub BatchSend(ByVal itcp As TITCP, ByVal tid As String, ByVal time As Integer, ByVal flag As EnumComControlType, ByVal content() As Byte, ByVal isCancel As Byte)
        Try
            Dim l As Byte
            l = flag
            Dim len As Integer = content.Length
            ' isCancel = 0 sends a frame with length 0 and no payload; any other value sends
            ' content as given. Resize only rebinds the local parameter, so the caller's array is
            ' unchanged.
            If isCancel = 0 Then
                len = 0
                Array.Resize(content, 0)
            End If
            ' E.g. tid "123", time 30, flag 2, 4 content bytes, sent at 12:34:56 give
            ' "*HQ,123,I2,123456,T30,2,4,"; the flag is written as its decimal value.
            Dim preHead As String = "*HQ," & tid & ",I2," + Now.ToString("HHmmss") + ",T" & time & "," & l & "," & len & ","
            Dim preHeadBytes() As Byte
            preHeadBytes = Encoding.ASCII.GetBytes(preHead)
            Dim sendBytes() As Byte
            ' Header plus content plus one terminator byte; a 26-byte header and 4 content bytes
            ' give 31 bytes.
            ReDim sendBytes(preHeadBytes.Length + content.Length + 1 - 1)
            Dim iOff As Integer = 0
            Array.Copy(preHeadBytes, 0, sendBytes, iOff, preHeadBytes.Length)
            iOff += preHeadBytes.Length
            Array.Copy(content, 0, sendBytes, iOff, content.Length)
            iOff += content.Length
            sendBytes(iOff) = &H23
            itcp.Send(sendBytes)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2T")
        End Try

    End Sub

    Public Sub BatchSend(ByVal itcp As TITCP, ByVal tid As String, ByVal msgType As EnumI2MessageType, ByVal flag As EnumComControlType, ByVal content() As Byte, ByVal isCancel As Byte)
        Try
            Dim l As Byte
            l = flag
            Dim len As Integer = content.Length
            If isCancel = 0 Then
                len = 0
                Array.Resize(content, 0)
            End If
            Dim mt As Byte
            mt = msgType
            ' Same frame as the "T" overload, except that the fourth field is "L" followed by the
            ' message type's byte value.
            Dim preHead As String = "*HQ," & tid & ",I2," + Now.ToString("HHmmss") + ",L" & mt & "," & l & "," & len & ","
            Dim preHeadBytes() As Byte
            preHeadBytes = Encoding.ASCII.GetBytes(preHead)
            Dim sendBytes() As Byte
            ReDim sendBytes(preHeadBytes.Length + content.Length + 1 - 1)
            Dim iOff As Integer = 0
            Array.Copy(preHeadBytes, 0, sendBytes, iOff, preHeadBytes.Length)
            iOff += preHeadBytes.Length
            Array.Copy(content, 0, sendBytes, iOff, content.Length)
            iOff += content.Length
            sendBytes(iOff) = &H23
            itcp.Send(sendBytes)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try

    End Sub

    Public Sub GenerateSendTest(ByVal tid As String, ByVal msgType As EnumI2MessageType, ByVal flag As EnumComControlType, ByVal content() As Byte, ByVal isCancel As Byte)
        Try
            Dim l As Byte
            l = flag
            Dim len As Integer = content.Length
            If isCancel = 0 Then
                len = 0
                Array.Resize(content, 0)
            End If
            Dim mt As Byte
            mt = msgType
            ' The frame is built exactly as in the "L" overload of BatchSend, but it stays in a
            ' local array and nothing is sent.
            Dim preHead As String = "*HQ," & tid & ",I2," + Now.ToString("HHmmss") + ",L" & mt & "," & l & "," & len & ","
            Dim preHeadBytes() As Byte
            preHeadBytes = Encoding.ASCII.GetBytes(preHead)
            Dim sendBytes() As Byte
            ReDim sendBytes(preHeadBytes.Length + content.Length + 1 - 1)
            Dim iOff As Integer = 0
            Array.Copy(preHeadBytes, 0, sendBytes, iOff, preHeadBytes.Length)
            iOff += preHeadBytes.Length
            Array.Copy(content, 0, sendBytes, iOff, content.Length)
            iOff += content.Length
            sendBytes(iOff) = &H23

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try

    End Sub

    Public Sub GenerateSendTest(ByVal tid As String, ByVal time As Integer, ByVal flag As EnumComControlType, ByVal content() As Byte, ByVal isCancel As Byte)
        Try
            Dim l As Byte
            l = flag
            Dim len As Integer = content.Length
            If isCancel = 0 Then
                len = 0
                Array.Resize(content, 0)
            End If
            ' Builds the "T" frame of BatchSend in a local array without sending it.
            Dim preHead As String = "*HQ," & tid & ",I2," + Now.ToString("HHmmss") + ",T" & time & "," & l & "," & len & ","
            Dim preHeadBytes() As Byte
            preHeadBytes = Encoding.ASCII.GetBytes(preHead)
            Dim sendBytes() As Byte
            ReDim sendBytes(preHeadBytes.Length + content.Length + 1 - 1)
            Dim iOff As Integer = 0
            Array.Copy(preHeadBytes, 0, sendBytes, iOff, preHeadBytes.Length)
            iOff += preHeadBytes.Length
            Array.Copy(content, 0, sendBytes, iOff, content.Length)
            iOff += content.Length
            sendBytes(iOff) = &H23
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try

    End Sub

    Public Sub GenerateRecTest(ByVal content() As Byte)
        ' The content bytes are appended after this fixed prefix in a new local array.
        Dim mayAdd() As Byte = {&H24, &H41, &H0, &H40, &H3, &H33, &H0, &H22, &H37, &H6, &H5, &H10, &H36, &H41, &H27, &H25, &H0, &H11, &H70, &H29, &H75, &H8E, &H0, &H0, &H0, &HFF, &HFF, &HDF, &HFF, &HFF, &H0, &H13, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H4A, &H54, &HDD, &H23, &HDE}
        Dim nbyte() As Byte
        ReDim nbyte(mayAdd.Length + content.Length - 1)
        Array.Copy(mayAdd, 0, nbyte, 0, mayAdd.Length)
        Array.Copy(content, 0, nbyte, mayAdd.Length, content.Length)

    End Sub

End Class
