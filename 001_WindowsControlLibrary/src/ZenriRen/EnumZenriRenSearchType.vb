Namespace ZenriRen
''' <summary>
''' 在线
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenSearchType As Byte
    项目名称 = 0
    线路名称
    单号
    到达地点
    车牌号
    终端号
    ''' <summary>
    ''' Values count up from 0, so this is 6; inserting above shifts it.
    ''' </summary>
    sim卡号
    ''' <summary>
    ''' The names ClassZenriRenManager.GetFiveDataByDocNumberLike writes, for the members above.
    ''' </summary>
    projName = 项目名称
    Doc_Number = 单号
    Arrive_Site_Name = 到达地点
    Car_Card_Number = 车牌号
End Enum
End Namespace
