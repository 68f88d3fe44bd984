''' <summary>
''' TEnumsType
''' </summary>
Public Enum TenumsType As Integer
    车辆品牌 = 1
    车辆供货商 = 2
    ''' <summary>
    ''' asection
    ''' </summary>
    燃料类型 = 3
    车型 = 4  ' bsection	
    设备类型 = 5
    排气量 = 6
    车辆颜色 = 7
    保险公司 = 8
    年检单位 = 9
    驾驶证类别 = 10
    准驾车型 = 11
    违章类型 = 12
    维修类型 = 13    ' 保养类型	
    保养类型 = 14
    缴费站 = 15
    加油站 = 16
    停车点 = 17
    维修点 = 18
    保养点 = 19
    回收企业 = 20
    产品 = 21
    方案 = 22
    案例 = 23
    声音 = 24
    所有 = 9999
End Enum
