Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
''' <summary>
''' 是否加密
''' </summary>
''' <remarks></remarks>
Public Enum IsEncrypt As Byte
    无加密 = 0
    ''' <summary>
    ''' Byte-backed; only 0 for none and 1 for RSA are defined.
    ''' </summary>
    RSA加密 = 1
End Enum
End Namespace
