''' <summary>
''' Report source kinds, numbered in order: 无 is 0, up to ACC开 at 8 and ACC关 at 9.
''' </summary>
Public Enum EnumReportSrc
    无
    加油
    耗油
    停车
    行车
    超速
    怠速
    常速
    ACC开
    ACC关
End Enum 'EnumReportSrc
