Option Explicit On
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
Public Class ClassGBTextMsg

    'BYTE	0	标志
    'STRING	Len-1	文本信息

    Private txtMsgValue As String
    Public Property TxtMsg As String
        Get
            Return txtMsgValue
        End Get
        Set(value As String)
            txtMsgValue = value
        End Set
    End Property


    Private txtMsgFlagValue As ClassGBTextMsgFlag = New ClassGBTextMsgFlag
    Public Property TxtMsgFlag As ClassGBTextMsgFlag
        Get
            Return txtMsgFlagValue
        End Get
        Set(value As ClassGBTextMsgFlag)
            txtMsgFlagValue = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the body as one flag byte followed by the text's bytes, with the text capped at 1024
    ''' bytes. A 3-byte text gives a 4-byte array [flag, t0, t1, t2]. Any exception is logged and
    ''' Nothing is returned.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try

            Dim re() As Byte = ConvertStringToArray(TxtMsg)
            If re.Length > 1024 Then Array.Resize(re, 1024)
            ' A declared bound of re.Length gives re.Length + 1 elements, which leaves index 0
            ' free for the flag.
            Dim ackReSult(re.Length) As Byte
            ackReSult(0) = TxtMsgFlag.ToByte()
            Array.Copy(re, 0, ackReSult, 1, re.Length)
            Return ackReSult
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTextMsg_ToBytes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reverses ToBytes: byte 0 goes to TxtMsgFlag and bytes 1 onward become the text. A 1-byte
    ''' body yields an empty text, while an empty body throws on body(0), is logged and returns
    ''' False.
    ''' </summary>
    Public Function FromBytes(body() As Byte) As Boolean
        Try
            Dim len As Byte = body(0)
            Dim tempbt(body.Length - 2) As Byte
            Array.Copy(body, 1, tempbt, 0, tempbt.Length)
            TxtMsg = GetStringFromByteArray(tempbt)
            TxtMsgFlag.FromByte(len)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTextMsg")
        End Try
        Return False
    End Function

End Class
End Namespace
