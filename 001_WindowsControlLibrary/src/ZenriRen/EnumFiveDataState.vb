Namespace ZenriRen
''' <summary>
''' 五态数据状态
''' </summary>
''' <remarks></remarks>
Public Enum EnumFiveDataState As Byte
    未出发 = 0
    在途
    卸货状态
    未知
    所有状态
    未签收状态
    到货确认状态
End Enum
End Namespace
