Imports WindowsControlLibrary.GBPlatform
Namespace GBPlatform
''' <summary>
''' 多媒体类型
''' </summary>
''' <remarks></remarks>
Public Enum EnumMultiMediaType As Byte
    图像 = 0
    音频 = 1
    视频 = 2


End Enum

''' <summary>
''' 多媒体编码类型：
''' </summary>
''' <remarks>图像：0.JPEG；1.TIF；2.MP3，3.WAV，4.WMV</remarks>
Public Enum EnumMultiMediaEnCodeType As Byte
    ''' <summary>
    ''' Image, audio and video encodings share one byte sequence, numbered 0 to 4.
    ''' </summary>
    JPEG = 0
    TIF = 1
    MP3 = 2
    WAV = 3
    WMV = 4
End Enum

End Namespace
