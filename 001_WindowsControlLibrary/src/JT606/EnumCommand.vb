' Command bytes &H41 to &H48 for configuring and reading an oil-level probe.
Namespace JT606

    Public Enum EnumCommand As Byte
        设置波特率 = &H41
        查询设置调零值 = &H42
        查询设备调满值 = &H43
        设置油箱体积 = &H44
        读当前油位值 = &H45
        校时 = &H46
        设置查询探测ID号 = &H47
        查询设置阻尼 = &H48
    End Enum

End Namespace
