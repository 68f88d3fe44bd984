' Enumerates the three top-level command keys for XF XML messages.
Namespace XFGPSConvert
Public Enum EnumXFXMLCommand
    MsgType
    MsgSendTime
    MsgContent
End Enum
End Namespace
