' Flag enum for GBPlatform where 否 is 0 and 是 is 1.
Namespace GBPlatform
Public Enum EnableState
    否 = 0
    是 = 1
End Enum
End Namespace
