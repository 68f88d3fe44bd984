Imports CommonDll
Namespace GBPlatform
''' <summary>
''' Packs the text-message flag byte: bits 0–1 hold txtMsgInfoType, bit 2 终端显示器显示, bit 3 终端TTS播报,
''' bit 4 广告屏显示, bit 5 canErrorCode and bit 6 isPhoneNum. Bit 7 is neither read nor written.
''' </summary>
Public Class ClassGBTextMsgFlag

    Private 广告屏显示Value As EnumGBEnableState
    Public Property 广告屏显示 As EnumGBEnableState
        Get
            Return 广告屏显示Value
        End Get
        Set(value As EnumGBEnableState)
            广告屏显示Value = value
        End Set
    End Property

    Private 终端TTS播报Value As EnumGBEnableState
    Public Property 终端TTS播报 As EnumGBEnableState
        Get
            Return 终端TTS播报Value
        End Get
        Set(value As EnumGBEnableState)
            终端TTS播报Value = value
        End Set
    End Property

    Private 终端显示器显示Value As EnumGBEnableState
    Public Property 终端显示器显示 As EnumGBEnableState
        Get
            Return 终端显示器显示Value
        End Get
        Set(value As EnumGBEnableState)
            终端显示器显示Value = value
        End Set
    End Property

    Private txtMsgInfoTypeValue As EnumGBTxtMsgInfoType
    Public Property txtMsgInfoType As EnumGBTxtMsgInfoType
        Get
            Return txtMsgInfoTypeValue
        End Get
        Set(value As EnumGBTxtMsgInfoType)
            txtMsgInfoTypeValue = value
        End Set
    End Property

    Private isPhoneNumValue As EnumGBEnableState
    Public Property isPhoneNum As EnumGBEnableState
        Get
            Return isPhoneNumValue
        End Get
        Set(value As EnumGBEnableState)
            isPhoneNumValue = value
        End Set
    End Property


    Private canErrorCodeValue As EnumGBEnableState
    Public Property canErrorCode As EnumGBEnableState
        Get
            Return canErrorCodeValue
        End Get
        Set(value As EnumGBEnableState)
            canErrorCodeValue = value
        End Set
    End Property

    Public Function FromByte(b As Byte) As Boolean
        Try
            Dim i As Integer = 0
            ' Mod binds tighter than shifts and shifts bind tighter than And, so this reads b And
            ' (1 + bit1 * 2), which equals the low two bits. For b = &H0B the mask is 3 and the
            ' type is 3; with bit 1 clear the mask is 1 and only bit 0 counts.
            txtMsgInfoType = b >> i Mod 8 And &H1 + (b >> (i + 1) Mod 8 And &H1) * 2
            i += 2
            终端显示器显示 = b >> i Mod 8 And &H1
            i += 1
            终端TTS播报 = b >> i Mod 8 And &H1
            i += 1
            广告屏显示 = b >> i Mod 8 And &H1
            i += 1
            canErrorCode = (b >> i Mod 8) And &H1
            i += 1
            isPhoneNum = (b >> i Mod 8) And &H1
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTextMsgFlag_FromByte")
        End Try
        Return False
    End Function

    Public Function ToByte() As Byte
        Dim re As Byte
        Try

            Dim i As Integer = 0
            ' Sums each field times 2 ^ i, so the bits line up with FromByte only while the type
            ' is 0–3 and each flag is 0 or 1. Type 1 with display and TTS on gives 1 + 4 + 8 = 13.
            re += txtMsgInfoType
            i += 2
            re += 终端显示器显示 * 2 ^ i
            i += 1
            re += 终端TTS播报 * 2 ^ i
            i += 1
            re += 广告屏显示 * 2 ^ i
            i += 1
            re += canErrorCode * 2 ^ i
            i += 1
            re += isPhoneNum * 2 ^ i
            i += 1
            Return re
        Catch ex As Exception
            ' A sum past 255 overflows the Byte and lands here, and the function then returns 0.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTextMsgFlag_ToByte")
        End Try
        Return 0
    End Function

End Class
End Namespace
