Namespace Toilet


    ''' <summary>
    ''' 普通终端 KW
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumKWState As Byte

        无人 = &H0
        有人 = &H1
        故障 = &H2
    End Enum


End Namespace
