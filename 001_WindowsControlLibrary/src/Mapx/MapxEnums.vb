' Map constants: marker icons, overlay object types, line colours, road classes and zone
' categories. These are plain values with no shared state.
Namespace Mapx


    ''' <summary>
    ''' No underlying type is given, so this is Integer. Codes 0 to 7 are coloured pins and 8 to 28
    ''' are other icons.
    ''' </summary>
    Public Enum EnumMapxPointType


        黑色图钉 = 0
        蓝色图钉 = 1
        棕色图钉 = 2
        青色图钉 = 3
        绿色图钉 = 4
        粉红色图钉 = 5
        紫色图钉 = 6
        红色图钉 = 7
        酒吧 = 8
        购物 = 9
        垂钓 = 10
        高尔夫 = 11
        骑马 = 12
        休息住宿 = 13
        餐馆 = 14
        运动 = 15
        游泳 = 16
        树 = 17
        箭头 = 18
        大绿水滴 = 19
        开始 = 20
        暂停大黄 = 21
        红色停止 = 22
        绿旗帜 = 23
        绿点 = 24
        红旗帜 = 25
        绿水滴 = 26
        红水滴 = 27
        用户 = 28
    End Enum

    ''' <summary>
    ''' 覆盖物类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumMapxObjectType
        ''' <summary>
        ''' Point, Line and Region (0 to 2) are the base kinds that the later aliases map onto, and
        ''' all (3) means every kind.
        ''' </summary>
        Point = 0
        Line = 1
        Region = 2
        all = 3
        ' names 006_Pelnera writes
        miObjectPoint = Point
        miMapObjectsPoint = Point
        miPointFeature = Point
        miMapxPoint = Point
        miMark = Point
        miObjectLine = Line
        miMapObjectsPolyline = Line
        miLineFeature = Line
        miMapxLine = Line
        miObjectTypeLine = Line
        miPline = Line
        miObjectRegion = Region
        miMapObjectsRegion = Region
        miPolygonFeature = Region
        miMapxZone = Region
        miObjectTypeRegion = Region
        miObjectTypeRect = Region
        miPregion = Region
        ''' <summary>
        ''' Station and the obj members continue at 4 to 7, after all.
        ''' </summary>
        Station = 4
        objBuffer = 5
        objFeature = 6
        objLabel = 7
    End Enum

    ''' <summary>
    ''' Each colour is an Integer value, and 黑 is 0.
    ''' </summary>
    Public Enum EnumMapxColors As Integer
        红 = 11862016
        橙 = 13005853
        黄 = 14144512
        深蓝 = 19102
        青色 = 1552030
        天蓝 = 8110079
        绿 = 2133504
        黑 = 0
        紫 = 3997820
        粉色 = 13303990
    End Enum

    '注释不要改，会影响定图形的图片
    Public Enum EnumMapxLineType As Integer
        高速路 = 201
        省道 = 202
        县道 = 203
        乡道 = 204
        村道 = 205
    End Enum

    ''' <summary>
    ''' Apart from 普通 = 0, the categories are the contiguous codes 400 to 410.
    ''' </summary>
    Public Enum EnumMapxZoneType As Integer
        普通 = 0
        默认 = 400
        项目机位 = 401
        项目中转库 = 402
        战略中转库 = 403
        仓库 = 404
        装货地 = 405
        卸货地 = 406
        进场区域 = 407
        厂区 = 408
        机位 = 409
        港口 = 410
    End Enum
End Namespace
