''' <summary>
''' Serializable byte states 0 to 3, with &amp;HFF standing for 否.
''' </summary>
<Serializable()> _
    Public Enum EnumLoadOnState As Byte
        反转 = 0
        正转 = 1
        停转 = 2
        未知 = 3
        否 = &HFF
    End Enum
