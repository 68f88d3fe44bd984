' Call kinds: 普通 is 0, 等级 is 1 and 指派 is 2, each set explicitly.
Namespace TELVILIN
Public Enum EnumCallType
    普通 = 0
    等级 = 1
    指派 = 2
End Enum
End Namespace
