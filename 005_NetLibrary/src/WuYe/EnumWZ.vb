Namespace WuYe

''' <summary>
''' Codes start at 1; 0 is not defined, so an unset Byte field holds an unnamed value.
''' </summary>
Public Enum ENumBuildingSYXS As Byte ' :  1自用  2出租  3闲置

    自用 = 1
    出租 = 2
    闲置 = 3
End Enum
''' <summary>
''' Codes step by 10 with 90 for other; values in between are not defined.
''' </summary>
Public Enum EnumBuildingFWLB As Byte ' :      10单元楼/公寓楼  20筒子楼  30别墅  40自建楼  50平房  60四合院  90其他

    单元楼_公寓楼 = 10
    筒子楼 = 20
    别墅 = 30
    自建楼 = 40
    平房 = 50
    四合院 = 60
    其他 = 90
End Enum
Public Enum EnumBuildingFWXZ As Byte ' :      10国有房产  20集体所有房产  30私有房产  40联营企业房产  50股份制企业房产  60港澳台胞房产  70涉外房产  90其他

    国有房产 = 10
    集体所有房产 = 20
    私有房产 = 30
    联营企业房产 = 40
    股份制企业房产 = 50
    港_澳_台胞房产 = 60
    涉外房产 = 70
    其他 = 90
End Enum
Public Enum EnumBuildingFWYT As Byte ' :      10住宅  20工业/交通/仓储  30商业/金融/信息  40教育/医疗/卫生/科研  50文化/娱乐/体育  60办公  70军事  90其他

    住宅 = 10
    工业_交通_仓储 = 20
    商业_金融_信息 = 30
    教育_医疗_卫生_科研 = 40
    文化_娱乐_体育 = 50
    办公 = 60
    军事 = 70
    其他 = 90
End Enum
''' <summary>
''' Two-digit codes grouped by the first digit: 10 heads 11 to 13 and 20 heads 21 to 25. Members are
''' declared out of order, and the comment above lists only part of them.
''' </summary>
Public Enum EnumSYRKGLLBDM ' -- 11本地户籍人口  12非本地户籍人口  13未落户人员  90其他

    本地户籍人口 = 11
    非本地户籍人口 = 12
    境外来华停居留人员 = 20
    未落户人员 = 13
    其他 = 90
    境内人员 = 10
    外国停居留人员 = 21
    华侨停居留人员 = 22
    港澳地区停居留人员 = 23
    台湾地区停居留人员 = 24
    境外其他人员 = 25
End Enum
''' <summary>
''' Six-digit region codes exceed Byte, so keep the default Integer base.
''' </summary>
Public Enum EnumSSXQBM ' 370696高新技术产业开发区  370600烟台市  370601市辖区  370602芝罘区  370611福山区  370612牟平区  370613莱山区  370634长岛县  370681龙口市  370682莱阳市  370683莱州市  370684蓬莱市  370685招远市  370686栖霞市  370687海阳市  370699经济技术开发区

    高新技术产业开发区 = 370696
    烟台市 = 370600
    市辖区 = 370601
    芝罘区 = 370602
    福山区 = 370611
    牟平区 = 370612
    莱山区 = 370613
    长岛县 = 370634
    龙口市 = 370681
    莱阳市 = 370682
    莱州市 = 370683
    蓬莱市 = 370684
    招远市 = 370685
    栖霞市 = 370686
    海阳市 = 370687
    经济技术开发区 = 370699
End Enum
''' <summary>
''' Hundreds give the category and tens the subtype, e.g. 310 and 360 fall under 300.
''' </summary>
Public Enum EnumDWLX ':: 物理内码描述

    机关团体 = 100
    国家机关 = 110
    党政机关 = 120
    社会团体 = 130
    基层群众_自治组织 = 140
    事业单位 = 200
    卫生事业 = 210
    体育事业 = 220
    社会事业 = 230
    教育事业 = 240
    文化艺术业 = 250
    官博电影电视业 = 260
    科学研究业 = 270
    综合技术服务业 = 280
    企业单位 = 300
    国有 = 310
    集体 = 320
    个体 = 330
    私有 = 340
    外资 = 350
    混合所有制 = 360
    其他 = 900
End Enum
''' <summary>
''' 57 to 96 are unused; 97 and 98 are the two catch-all codes.
''' </summary>
Public Enum EnumMZDM ' :  1汉族  2蒙古族  3回族  4藏族  5维吾尔族  6苗族  7彝族  8壮族  9布依族
    ' 10朝鲜族  11满族  12侗族  13瑶族  14白族  15土家族  16哈尼族  17哈萨克族  18傣族  19黎族
    ' 20傈僳族  21佤族  22畲族  23高山族  24拉祜族  25水族  26东乡族  27纳西族  28景颇族  29柯尔克兹族
    ' 30土族  31达斡尔族  32仫佬族  33羌族  34布朗族  35撒拉族  36毛南族  37仡佬族  38锡伯族  39阿昌族
    ' 40普米族  41塔吉克族  42怒族  43乌孜别克族  44俄罗斯族  45鄂温克族  46德昂族  47保安族  48裕固族  49京族
    ' 50塔塔尔族  51独龙族  52鄂伦春族  53赫哲族  54门巴族  55珞巴族  56基诺族  97其他  98外国血统中国籍人士

    汉族 = 1
    蒙古族 = 2
    回族 = 3
    藏族 = 4
    维吾尔族 = 5
    苗族 = 6
    彝族 = 7
    壮族 = 8
    布依族 = 9
    朝鲜族 = 10
    满族 = 11
    侗族 = 12
    瑶族 = 13
    白族 = 14
    土家族 = 15
    哈尼族 = 16
    哈萨克族 = 17
    傣族 = 18
    黎族 = 19
    傈僳族 = 20
    佤族 = 21
    畲族 = 22
    高山族 = 23
    拉祜族 = 24
    水族 = 25
    东乡族 = 26
    纳西族 = 27
    景颇族 = 28
    柯尔克族 = 29
    土族 = 30
    达斡尔族 = 31
    仫佬族 = 32
    羌族 = 33
    布朗族 = 34
    撒拉族 = 35
    毛南族 = 36
    仡佬族 = 37
    锡伯族 = 38
    阿昌族 = 39
    普米族 = 40
    塔吉克族 = 41
    怒族 = 42
    乌孜别克族 = 43
    俄罗斯族 = 44
    鄂温克族 = 45
    德昂族 = 46
    保安族 = 47
    裕固族 = 48
    京族 = 49
    塔塔尔族 = 50
    独龙族 = 51
    鄂伦春族 = 52
    赫哲族 = 53
    门巴族 = 54
    珞巴族 = 55
    基诺族 = 56
    其他 = 97
    外国血统中国籍人士 = 98
End Enum
''' <summary>
''' 手机 is 0, so an unset value reads as phone.
''' </summary>
Public Enum EnumSQLX ' ：: 0手机  1指纹  2相机人脸识别抓拍 3门禁人脸识别抓拍 4门禁卡  5按键 6身份证 7其他

    手机 = 0
    指纹 = 1
    相机人脸识别抓拍 = 2
    门禁人脸识别抓拍 = 3
    门禁卡 = 4
    按键 = 5
    身份证 = 6
    其他 = 7
End Enum

''' <summary>
''' Codes start at 1; 0 is not an open method.
''' </summary>
Public Enum EnumOpenType ' : 1门禁卡开锁  2App开锁  3人脸开锁   4二维码开锁   5远程开锁    6远程密码    7密码开锁
    门禁卡开锁 = 1
    App开锁 = 2
    人脸开锁 = 3
    二维码开锁 = 4
    远程开锁 = 5
    远程密码 = 6
    密码开锁 = 7
End Enum
Public Enum EnumRHFLBZ ' ： 0人户一致  1户在人不在 2人在户不在

    人户一致 = 0
    户在人不在 = 1
    人在户不在 = 2
End Enum

''' <summary>
''' The tens digit gives the level: 41 and 42 fall under 40, 61 and 62 under 60.
''' </summary>
Public Enum EnumDZYSLXDM ' -- ::取值:

    '-- -- 地址要素类型
    ' 11   省
    '	 12   市
    '	 13   县
    '	 19   类行政区域
    ' 21   建制乡
    '	 22   建制镇
    '	 23   街道办事处
    '	 29   特殊区域
    ' 31   社区
    '	 32   居委会
    '	 33   村委会
    '	 34   组
    '	 35   社区(警务)网格
    ' 40   街路巷、小区
    '	 41   街路巷
    '	 42   小区
    '	 43   单位、住宅、院
    '	 44   自然村
    ' 50   建筑物
    ' 60   建筑物单元、房屋
    '	 61   单元、门
    '	 62   室、号
    省 = 11
    市 = 12
    县 = 13
    类行政区域 = 19
    建制乡 = 21
    建制镇 = 22
    街道办事处 = 23
    特殊区域 = 29
    社区 = 31
    居委会 = 32
    村委会 = 33
    组 = 34
    社区_警务_网格 = 35
    街路巷_小区 = 40
    街路巷 = 41
    小区 = 42
    单位_住宅_院 = 43
    自然村 = 44
    建筑物 = 50
    建筑物单元房屋 = 60
    单元_门 = 61
    室_号 = 62
End Enum

''' <summary>
''' 0 is unknown; 5 to 8 are the diagonals, each paired with its reverse.
''' </summary>
Public Enum EnumWyDirection As Byte ' :: 0未知  1由东向西  2由西向东  3由南向北  4由北向南  5由东南到西北  之后的类推

    未知 = 0
    由东向西 = 1
    由西向东 = 2
    由南向北 = 3
    由北向南 = 4
    由东南到西北 = 5
    由西北到东南 = 6
    由东北到西南 = 7
    由西南到东北 = 8
End Enum
Public Enum EnumInstallPos As Byte
    未知 = 0
    社区大门 = 1
    楼或单元门 = 2
    停车场 = 3
    家庭 = 4
End Enum
Public Enum EnumDwgljb As Integer
    正常管理 = 1
    加强管理 = 2
    重点管理 = 3
End Enum
End Namespace
