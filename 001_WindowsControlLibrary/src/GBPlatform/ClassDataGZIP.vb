' Splits a byte block into its leading length byte and the message body that follows, and keeps
' both in properties.
Imports CommonDll
Namespace GBPlatform
Public Class ClassDataGZIP
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            Dim i As Integer = 0
            ' An empty body throws here, so FromBytes logs the error and returns False. The length
            ' field can only hold 0 to 255.
            GzipLen = body(i)
            i += 1

            ' The array is one byte shorter than body, so a one-byte body leaves an empty message
            ' body.
            Dim res(body.Length - 1 - 1) As Byte
            Array.Copy(body, i, res, 0, res.Length)
            GzipMsgBody = res


            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataGZIP_FromBytes")
        End Try
        Return False
    End Function
    Private gzipMsgBodyValue() As Byte
    Public Property GzipMsgBody() As Byte()
        Get
            Return gzipMsgBodyValue
        End Get
        Set(ByVal Value As Byte())
            gzipMsgBodyValue = Value
        End Set
    End Property
    Private gzipLenValue As Int32
    Public Property GzipLen() As Int32
        Get
            Return gzipLenValue
        End Get
        Set(ByVal Value As Int32)
            gzipLenValue = Value
        End Set
    End Property
End Class
End Namespace
