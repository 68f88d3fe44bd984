' Splits a received block into a leading type byte, read as EnumDataTransType, and the message
' body after it.
Imports CommonDll
Namespace GBPlatform
Public Class ClassDataTransMit
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            Dim i As Integer = 0
            ' An empty body throws here, so the error is logged and False is returned. Any byte
            ' value is accepted as the type.
            Type = body(i)
            i += 1

            ' res has body.Length - 1 slots, so a one-byte block leaves MsgBody empty.
            Dim res(body.Length - 1 - 1) As Byte
            Array.Copy(body, i, res, 0, res.Length)
            MsgBody = res


            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransMit_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so MsgBody can be read before any FromBytes
    ''' call.
    ''' </summary>
    Private msgBodyValue() As Byte = {}
    Public Property MsgBody() As Byte()
        Get
            Return msgBodyValue
        End Get
        Set(ByVal Value As Byte())
            msgBodyValue = Value
        End Set
    End Property
    Private typeValue As EnumDataTransType
    Public Property Type() As EnumDataTransType
        Get
            Return typeValue
        End Get
        Set(ByVal Value As EnumDataTransType)
            typeValue = Value
        End Set
    End Property
End Class
End Namespace
