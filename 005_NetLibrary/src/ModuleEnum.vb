Public Module ModuleEnum
    ''' <summary>
    ''' 其他 is 11 and declared first; 0 is not defined.
    ''' </summary>
    Public Enum EnumCarBodyColor As Byte
        其他 = 11
        白 = 1
        灰 = 2
        黄 = 3
        粉 = 4
        红 = 5
        紫 = 6
        绿 = 7
        蓝 = 8
        棕 = 9
        黑 = 10
    End Enum

    ''' <summary>
    ''' Some values are shared: 班车客运 and 营运班车 are both 1100, and 危险品运输车 and 男人 are both 40, so
    ''' ToString on those values can return either name. 所有 = 0 stands for all. Values above 255
    ''' need the Integer base.
    ''' </summary>
    Public Enum EnumCarTypeCn
        ''' <summary>
        ''' 1100班车客运
        ''' </summary>
        班车客运 = 1100

        ''' <summary>
        ''' 班车客运车辆 = 10
        ''' </summary>
        客车 = 10

        ''' <summary>
        ''' 大型客车 = 11
        ''' </summary>
        大型客车 = 11

        ''' <summary>
        ''' 中型客车 = 12
        ''' </summary>
        中型客车 = 12

        ''' <summary>
        ''' 小型客车 = 13
        ''' </summary>
        小型客车 = 13
        ''' <summary>
        ''' 轿车 = 14
        ''' </summary>
        轿车 = 14

        ''' <summary>
        ''' 大型卧铺客车 = 15
        ''' </summary>
        大型卧铺客车 = 15

        ''' <summary>
        ''' 中型卧铺客车 = 16
        ''' </summary>
        中型卧铺客车 = 16

        ''' <summary>
        ''' 普通货车 = 20
        ''' </summary>
        普通货车 = 20

        ''' <summary>
        ''' 大型普通货车 = 21
        ''' </summary>
        大型普通货车 = 21

        ''' <summary>
        ''' 中型普通货车 = 22
        ''' </summary>
        中型普通货车 = 22

        ''' <summary>
        ''' 小型普通货车 = 23
        ''' </summary>
        小型普通货车 = 23

        ''' <summary>
        ''' 专用运输 = 30
        ''' </summary>
        专用运输车 = 30

        ''' <summary>
        ''' 集装箱车 = 31
        ''' </summary>
        集装箱车 = 31

        ''' <summary>
        ''' 大件运输车 = 32
        ''' </summary>
        大件运输车 = 32

        ''' <summary>
        ''' 保温冷藏车 = 33
        ''' </summary>
        保温冷藏车 = 33

        ''' <summary>
        ''' 商品车运输专用车辆 = 34
        ''' </summary>
        商品车运输专用车辆 = 34

        ''' <summary>
        ''' 罐车 = 35
        ''' </summary>
        罐车 = 35

        ''' <summary>
        ''' 牵引车 = 36
        ''' </summary>
        牵引车 = 36

        ''' <summary>
        ''' 挂车 = 37
        ''' </summary>
        挂车 = 37

        ''' <summary>
        ''' 平板车 = 38
        ''' </summary>
        平板车 = 38

        ''' <summary>
        ''' 其他专用车 = 39
        ''' </summary>
        其他专用车 = 39

        ''' <summary>
        ''' 危险品运输车 = 40
        ''' </summary>
        危险品运输车 = 40

        ''' <summary>
        ''' 农用车 = 50
        ''' </summary>
        农用车 = 50

        ''' <summary>
        ''' 拖拉机 = 60
        ''' </summary>
        拖拉机 = 60

        ''' <summary>
        ''' 轮式拖拉机 = 61
        ''' </summary>
        轮式拖拉机 = 61

        ''' <summary>
        ''' 手扶拖拉机 = 62
        ''' </summary>
        手扶拖拉机 = 62

        ''' <summary>
        ''' 履带拖拉机 = 63
        ''' </summary>
        履带拖拉机 = 63

        ''' <summary>
        ''' 特种拖拉机 = 64
        ''' </summary>
        特种拖拉机 = 64

        ''' <summary>
        ''' 厢式货车 = 66
        ''' </summary>
        厢式货车 = 66

        ''' <summary>
        ''' 翻斗车 = 69
        ''' </summary>
        翻斗车 = 69

        ''' <summary>
        ''' 摩托车 = 76
        ''' </summary>
        摩托车 = 76

        ''' <summary>
        ''' 出租车 = 81
        ''' </summary>
        出租车 = 81

        ''' <summary>
        ''' 教练车 = 82
        ''' </summary>
        教练车 = 82

        ''' <summary>
        ''' 其他车辆 = 90
        ''' </summary>
        其他车辆 = 90

        承运商车辆 = 91  '2105

        ''' <summary>
        ''' 新增，为现场服务车辆	
        ''' </summary>
        现场服务车辆 = 92
        ''' <summary>
        ''' 公务车
        ''' </summary>
        公务车辆 = 93

        '新增，为私家车辆	
        私家车辆 = 94

        网约车 = 95
        ''' <summary>
        ''' 1200旅游包车
        ''' </summary>
        旅游包车 = 1200

        ''' <summary>
        ''' 1100 营运客车 
        ''' </summary>
        营运班车 = 1100

        男人 = 40
        女人 = 41
        轮船 = 97
        通用车 = 121
        通用形状 = 217
        通用箭头 = 218
        水滴 = 219
        带A标识水滴 = 220
        带箭头圆点 = 221
        带黑点水滴 = 222
        图钉 = 223
        小水滴 = 224

        ''' <summary>
        ''' /厂租作业类 ，
        ''' </summary>
        作业车辆 = 250    '2105

        ''' <summary>
        ''' /1 厂租定位点位 ， 垃圾转运站
        ''' </summary>
        转运站 = 251  '2105

        ''' <summary>
        ''' /1 厂租定位点位
        ''' </summary>
        垃圾箱 = 252  '2105

        ''' <summary>
        ''' 1 厂租定位点位
        ''' </summary>
        公厕 = 253    '2105

        ''' <summary>
        ''' 1 厂租定位点位， 扫把，垃圾桶
        ''' </summary>
        电动车 = 254      '2105

        ''' <summary>
        ''' 1 厂租定位点位
        ''' </summary>
        灰土检测车 = 255   '2105

        天然气作业车辆 = 256      '2105

        摄像机 = 257

        租赁车 = 300

        ''' <summary>
        '''  厂租定位点位
        ''' </summary>
        卡口路口 = 301    '2105,2203

        报警点 = 310

        ''' <summary>
        ''' 厂租定位点位
        ''' </summary>
        风车 = 311  '2105
        电机 = 312
        机舱变桨 = 313
        零担 = 314
        井盖 = 315
        倒运 = 317

        手机定位 = 400
        运营车辆 = 999

        运营车辆2 = 1000

        运营车辆3 = 1001

        ''' <summary>
        ''' 0是所有
        ''' </summary>
        所有 = 0
        全部 = 所有
        未知 = 99
    End Enum
    ''' <summary>
    ''' 无压缩 is 0, so the default means no compression.
    ''' </summary>
    Public Enum EnumIsZip As Byte
        无压缩 = 0
        原有压缩 = 1
        GZIP压缩 = 2
        ' names 006_Pelnera writes
        None = 无压缩
        Zip = 原有压缩
        GZip = GZIP压缩
    End Enum
    Public Enum EnumEvalObject As Integer
        无 = 0
        服务 = 1
        气味 = 2
        照明 = 3
        器具清洁度 = 4
        地面清洁度 = 5
        墙面清洁度 = 6
    End Enum

    ''' <summary>
    ''' 0-无评价
    ''' </summary>
    Public Enum EnumPingJiaQi As Byte
        无评价 = 0
        很差 = 1
        较差 = 2
        一般 = 3
        较好 = 4
        很好 = 5
        所有 = 99
    End Enum

    ''' <summary>
    ''' 小时 = 5 comes after 年, so value order no longer follows period length.
    ''' </summary>
    Public Enum EnumDateType As Byte
        日 = 0
        周 = 1
        月 = 2
        季 = 3
        年 = 4

        ''' <summary>
        ''' 2206 小时
        ''' </summary>
        小时 = 5

        ' names 001's ClassOcSensorDailyReportManager writes: the caller gives the start and end
        Custom = 6
        CustomDay = 7
    End Enum
    ''' <summary>
    ''' :: 1蓝色 2黄色 3黑色 4白色 9其它
    ''' </summary>
    Public Enum EnumPlateColor As Byte
        蓝色 = 1
        黄色 = 2
        黑色 = 3
        白色 = 4
        其它 = 9
    End Enum


    ''' <summary>
    ''' The value is an index, not the separator character; map it to the character by name.
    ''' </summary>
    Public Enum SplitStrType As Byte
        双斜线 = 0
        井号 = 1
        星号 = 2
        逗号 = 3
        分号 = 4
        中横线 = 5
        冒号 = 6
        点号 = 7
        正斜线 = 8
        竖线分割符 = 9
        冒号分割符 = 冒号
    End Enum

    ''' <summary>
    ''' No explicit values: planetdata is 0 and taxiMsg is 14. Inserting or reordering members
    ''' changes every later value.
    ''' </summary>
    Public Enum EnumTableName As Integer
        planetdata
        photos
        alert
        OfflineTable
        dailyReport
        VehicleStateReport
        workState
        TaxiRunningInfo
        voice
        oilReport
        multiLog
        sensorData
        ocData
        ocDataDailyReport
        taxiMsg
        多媒体传输表
        Run
        ClassWorkState
        multi_logs
        Message
        PhotoData
        SendMsgTable
        tb_DailyReport
        定位数据
    End Enum
    ''' <summary>
    ''' byMonth is 0, so the default storage type splits by month.
    ''' </summary>
    Public Enum EnumTableStoreType As Byte
        byMonth
        byDaily
        月表 = byMonth
        分月存储 = byMonth
        month = byMonth
        oneMonth = byMonth
        EveryMonth = byMonth
        day = byDaily
        Daily = byDaily
        everyday = byDaily
        ' names 001 writes: IndividualDB is a table for each day (ClassWriteDailyReport), 数据表 one table
        ' without a date (ClassMultiLogManager)
        IndividualDB = byDaily
        数据表 = 2
    End Enum

    ''' <summary>
    ''' 2 is not defined.
    ''' </summary>
    Public Enum EnumSmsProvider As Byte
        广州易信 = 1
        榛子短信 = 3
        阿里云 = 4
        短信猫 = 5
    End Enum

    Public Enum EnumTransDataFormat As Byte
        字符串 = 0 '特殊字符串以 15 开始，16 结束
        空格分隔HEX = 1 '24 25 ab cd  所有数字EF  仅标识 24 25 aa bb
        无分隔HEX = 2
        横线分隔HEX = 3
    End Enum

    ''' <summary>
    ''' 0 is not defined; 未知 is 99 and 所有 is 100.
    ''' </summary>
    Public Enum EnumAccessDeviceType As Byte
        微信 = 2   '20200805加
        IOS = 3
        安卓 = 4
        短信 = 5
        网页 = 6
        CS客户端 = 8

        ''' <summary>　网约车安卓司机端 = 50
        ''' </summary>
        网约车安卓司机端 = 50

        ''' <summary>
        ''' 网约车苹果司机端 = 51
        ''' </summary>
        网约车苹果司机端 = 51

        ''' <summary>
        ''' 网约车安卓乘客端 = 52
        ''' </summary>
        网约车安卓乘客端 = 52

        ''' <summary>
        ''' 网约车苹果乘客端 = 53
        ''' </summary>
        网约车苹果乘客端 = 53

        zxAPP客户端 = 60
        zx网页服务端 = 61

        未知 = 99
        ''' <summary>
        ''' 0为所有
        ''' </summary>
        所有 = 100

    End Enum
    ''' <summary>
    ''' Only 主动报警 = 0 is defined; ISensorData.att uses this type.
    ''' </summary>
    Public Enum EnumAlertType As Byte
        主动报警 = 0
    End Enum
End Module
