Option Explicit On
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
Public Class ClassTelephoneCallBack

    ''' <summary>
    ''' The implicit values are 0 for a normal call and 1 for monitoring, matching the flag byte.
    ''' </summary>
    Public Enum CallType
        普通通话
        监听

    End Enum
    Private flagValue As CallType
    Public Property Flag As CallType
        Get
            Return flagValue
        End Get
        Set(value As CallType)
            flagValue = value
        End Set
    End Property
    Private telephoneNumValue As String
    Public Property TelephoneNum As String
        Get
            Return telephoneNumValue
        End Get
        Set(value As String)
            telephoneNumValue = value
        End Set
    End Property


    ''' <summary>
    ''' Byte 0 becomes Flag without a range check, and the number is decoded from the bytes after it
    ''' by passing body.Length - 1 and the offset 1. An empty body throws on body(0), is logged, and
    ''' returns False.
    ''' </summary>
    Public Function CmdGetTelePhoneCallBack(body As Byte()) As Boolean
        Dim i As Integer = 0
        Try
            Flag = body(i)
            i += 1
            TelephoneNum = ModuleString.GetStringFromByteArray(body, body.Length - 1, i)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTelePhoneCallBack")
        End Try
        Return False
    End Function


End Class
End Namespace
