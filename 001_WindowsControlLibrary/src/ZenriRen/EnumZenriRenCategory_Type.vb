Namespace ZenriRen
''' <summary>
''' 产品类型
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenCategory_Type
    未定义 = 0
    机舱
    叶轮
    发电机
    叶片
End Enum
End Namespace
