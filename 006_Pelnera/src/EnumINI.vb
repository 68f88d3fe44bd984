''' <summary>
''' Members take implicit values 0 to 8 by position, so inserting one renumbers every later key.
''' </summary>
Public Enum EnumINI
    serverIP '服务器ip
    serverPort '服务器端口
    oilAddValue '油量异常增加
    oilSubValue '油量异常减少
    overSpeedValue '超速值
    lowSpeedValue '低速提醒(防盗)
    appCopyRight
    appDisplayTitle
    appGaodeKey
End Enum 'EnumINI
