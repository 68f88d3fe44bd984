Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
''' <summary>
''' 是否分包
''' </summary>
''' <remarks></remarks>
Public Enum IsPacketSplit As Byte
    ''' <summary>
    ''' 短消息不需分包
    ''' </summary>
    ''' <remarks></remarks>
    短消息不需分包 = 0
    ''' <summary>
    ''' 长消息需分包
    ''' </summary>
    ''' <remarks></remarks>
    长消息需分包 = 1
End Enum
End Namespace
