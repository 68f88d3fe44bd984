Namespace ZenriRen
''' <summary>
''' 项目状态
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenProjectStatus As Byte
    ''' <summary>
    ''' 最新项目
    ''' </summary>
    ''' <remarks></remarks>
    最新项目 = 0

    ''' <summary>
    ''' 询价中
    ''' </summary>
    ''' <remarks></remarks>
    询价中 = 1

    ''' <summary>
    ''' 在建中
    ''' </summary>
    ''' <remarks></remarks>
    在建项目 = 2
    ''' <summary>
    ''' 已经完成
    ''' </summary>
    ''' <remarks></remarks>
    已完成 = 3
End Enum

End Namespace
