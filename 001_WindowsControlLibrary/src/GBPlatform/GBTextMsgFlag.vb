Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
''' <summary>
''' 文本信息标志
''' </summary>
''' <remarks></remarks>
Public Enum GBTextMsgFlag As Byte
    紧急 = 0
    保留1 = 1
    终端显示器显示 = 2
    终端TTS播报 = 3
    广告屏显示 = 4
    保留5 = 5
    保留6 = 6
    保留7 = 7
End Enum
End Namespace
