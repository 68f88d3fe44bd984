' Numeric codes for the Baidu speech service: error codes 3300–3305, audio formats as ordinals
' 0–5, and sample rates whose values equal hertz.
Namespace BaiduApi
    Public Enum EnumVoiceErrMsg
        输入参数不正确 = 3300
        识别错误 = 3301
        验证失败 = 3302
        语音服务器后端问题 = 3303
        请求GPS过大_超过限额 = 3304
        产品线当前日请求数超过限额 = 3305
    End Enum
    Public Enum EnumBaiduVoiceFormat As Byte
        pcm
        wav
        opus
        speex
        amr
        x_flac
    End Enum
    Public Enum EnumBaiduVoiceSampleRate As Integer
        bd8000 = 8000
        bd16000 = 16000
    End Enum
End Namespace
