' Lists the seven sub-command keys defined for XF XML processing.
Namespace XFGPSConvert
Public Enum EnumXFXMLSubCommand
    SJHM
    CPH
    X
    Y
    FX
    SD
    CLZT
End Enum
End Namespace
