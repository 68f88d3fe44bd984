Imports NetLibrary
Imports CommonDll
Namespace GBPlatform
Public Class ClassGBNormalAck
    Private serialNoValue As UInt16
    Private ackSnValue As EnumGBMsgDefine
    Private resultValue As EnumACKResult

    Public Property SerialNo() As UInt16
        Get
            Return serialNoValue
        End Get
        Set(ByVal Value As UInt16)
            serialNoValue = Value
        End Set
    End Property
    Public Property AckSN() As EnumGBMsgDefine
        Get
            Return ackSnValue
        End Get
        Set(ByVal Value As EnumGBMsgDefine)
            ackSnValue = Value
        End Set
    End Property

    Public Property Result() As EnumACKResult
        Get
            Return resultValue
        End Get
        Set(ByVal Value As EnumACKResult)
            resultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Body layout is bytes 0-1 SerialNo, bytes 2-3 AckSN and byte 4 Result, with any extra bytes
    ''' ignored. A body shorter than 5 bytes returns False and leaves the properties unchanged.
    ''' </summary>
    Public Function FromBytes(ByVal mc As ClassGBMsgContent) As Boolean
        ' i is the running read offset, moved past each field by its width, so reads start at 0, 2
        ' and 4.
        Dim i As Integer = 0
        ' The check covers the last read at offset 4, so a five-byte body is the smallest one
        ' accepted.
        If mc.Msgbody.Length < 5 Then Return False
        Try
            Me.SerialNo = ModulePacket.GetWordFromByte(mc.Msgbody, i)
            i += 2
            ' The 16-bit word is cast to EnumGBMsgDefine as it stands, with no check that it names
            ' a defined message.
            Me.AckSN = CType(ModulePacket.GetWordFromByte(mc.Msgbody, i), EnumGBMsgDefine)
            i += 2
            ' The single byte is cast to EnumACKResult directly, so any value from 0 to 255 passes
            ' through.
            Me.Result = CType(mc.Msgbody(i), EnumACKResult)
            Return True
        Catch ex As Exception
             ' After logging, control falls through to Return False, and any properties already
             ' assigned keep their new values.
             ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNormalAck")
        End Try
        Return False
    End Function
End Class
End Namespace
