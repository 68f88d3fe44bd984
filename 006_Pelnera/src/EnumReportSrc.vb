' Lists report source kinds as fixed codes 0 to 9, where 无 (zero) is the value an unassigned
' variable of this type holds.
Option Strict On
Option Explicit On
Option Infer Off

Public Enum EnumReportSrc
    无 = 0
    加油 = 1
    耗油 = 2
    停车 = 3
    行车 = 4
    超速 = 5
    怠速 = 6
    常速 = 7
    ACC开 = 8    'acc状态检查
    ACC关 = 9    'acc状态检查
End Enum
