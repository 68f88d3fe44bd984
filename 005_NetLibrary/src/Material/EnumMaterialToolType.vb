' Category codes for materials and storage places. In both enums, 99 means all.
Namespace Material
Public Enum EnumMaterialToolType As Byte ' 物料工具分类
    物料 = 0
    工具 = 1
    电动车 = 2
    自行车 = 3
    摩托车 = 4
    所有 = 99
End Enum
Public Enum EnumStoreType As Byte
    库 = 0
    库位 = 1
    小区门 = 2
    单元门 = 3
    所有 = 99
End Enum
End Namespace
