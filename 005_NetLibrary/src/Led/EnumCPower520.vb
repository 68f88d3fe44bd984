Namespace Led
''' <summary>
''' The value is a selector index, not the rate. r9600 is 4, so send the enum value and never the
''' baud number itself.
''' </summary>
Public Enum EnumCPower52BaudRate
    ''' <summary>
    '''   115200
    ''' </summary>
    r115200 = 0
    ''' <summary>
    '''   57600
    ''' </summary>
    r57600 = 1
    ''' <summary>
    '''   38400
    ''' </summary>
    r38400 = 2
    ''' <summary>
    '''   19200
    ''' </summary>
    r19200 = 3
    ''' <summary>
    '''   9600
    ''' </summary>
    r9600 = 4
    ''' <summary>
    '''   4800
    ''' </summary>
    r4800 = 5
    ''' <summary>
    '''   2400
    ''' </summary>
    r2400 = 6
End Enum
''' <summary>
''' 退出 is 0, so a zero-initialised field reads as exit.
''' </summary>
Public Enum EnumInOrOut As Byte
    退出 = 0
    进入 = 1
End Enum
''' <summary>
''' The codes don't follow the number of grey levels: 2-level is 0 and 256-level is 7, so never
''' derive one from the other.
''' </summary>
Public Enum EnumColorDepth As Byte
    _256级灰度 = 7
    _2级灰度 = 0
End Enum

Public Enum EnumCPower52PhotoDisplay As Byte
    居中 = 0
    按比例缩放 = 1
    拉伸 = 2
    平铺 = 3
End Enum


''' <summary>
''' Declared As Byte so &amp;HE8 (232) fits; a signed base type would not accept it. The two values
''' tell a received packet from a sent one.
''' </summary>
Public Enum EnumCPower52PacketType As Byte
    接收包 = &HE8
    发送包 = &H68
End Enum
Public Enum EnumCPower52IsNeedACK As Byte
    不要 = 0
    要 = 1
End Enum
''' <summary>
''' The Open, Write and Close codes are not evenly spaced (&amp;H30, &amp;H32, &amp;H33 against
''' &amp;H50, &amp;H51, &amp;H52), so never compute Write or Close from Open.
''' </summary>
Public Enum EnumCPower52CmdType As Byte
    显示命令 = &H7B
    查询及设置网络参数 = &H3C
    查询及设置ID号波特率 = &H3E
    重启硬件 = &H2D
    重启APP = &HFE
    交互式上传文件_Open = &H30
    交互式上传文件_Write = &H32
    交互式上传文件_Close = &H33
    快速更新文件或程序_Open = &H50
    快速更新文件或程序_Write = &H51
    快速更新文件或程序_Close = &H52
    时间查询和设置 = &H47
    亮度查询和设置 = &H46
    查询版本信息 = &H2E
    开关屏控制 = &H45
    软件开关屏控制 = &H76
    温度湿度查询 = &H75
    删除文件 = &H2C
    查询剩余空间 = &H29
End Enum
''' <summary>
''' Template-mode codes run 129 to 141 and direct window codes run 1 to 14 plus 18, so a value's
''' range tells its group. The base type is Integer though every value fits in a byte.
''' </summary>
Public Enum EnumCPowerCCSubCommand
    发送纯文本数据到指定窗口 = 18
    设置节目模板 = 129
    进入或退出节目模板方式 = 130
    查询节目模板方式状态参数 = 131
    删除节目 = 132
    发送文本到指定节目的指定窗口 = 133
    发送图片到指定节目的指定窗口 = 134
    发送显示时钟温度到指定节目的指定窗口 = 135
    发送独立节目 = 136
    设置节目属性 = 138
    设置播放计划 = 139
    删除播放计划 = 140
    查询播放计划 = 141
    划分显示窗口_区域 = 1
    发送文本数据到指定窗口 = 2
    发送图像数据到指定窗口 = 3
    发送静止文本数据到指定窗口 = 4
    发送时钟数据到指定窗口 = 5
    退出显示_回到播放内部节目 = 6
    保存_清除数据 = 7
    选播预存节目_单字节 = 8
    选播预存节目_双字节 = 9
    设置变量值 = 10
    选播单个预存节目_并设置变量值 = 11
    设置全局显示区域 = 12
    推移及设置变量 = 13
    秒表计时设置 = 14
End Enum

Public Enum EnumProgramModelType As Integer
    节目模板方式 = 1
    非节目模板方式 = 0
End Enum
Public Enum EnumProgramModelStatus As Integer
    模板可用 = 1
    模板不可用 = 0
End Enum
''' <summary>
''' 删除全部 is 0, so an unset Byte field selects deleting every program.
''' </summary>
Public Enum EnumDeleteProgramMode As Byte
    删除指定节目 = 1
    删除全部 = 0
End Enum

''' <summary>
''' Declaration order is not value order: left is 0, centre 1, right 2.
''' </summary>
Public Enum EnumHorizontalAlign As Integer '水平对齐方式
    左对齐 = &H0
    右对齐 = &H2
    水平居中 = &H1
End Enum
Public Enum EnumVerticalAlign As Integer '垂直对齐方式
    上对齐 = 0
    下对齐 = 2
    垂直居中 = 1
End Enum
Public Enum EnumLedDisplayMode As Byte
    ''' <summary>'显示方式, 按次数
    ''' </summary>
    按次数 = 0
    ''' <summary>'显示方式, 按时间
    ''' </summary>
    按时长 = 1
End Enum
Public Enum EnumLedIsPlayNow As Byte
    不立即播放 = 0
    ''' <summary>'立即播放
    ''' </summary>
    立即播放 = 1
End Enum

''' <summary>'显示优先级
''' </summary>
Public Enum EnumLedDisplayPriority As Byte
    ''' <summary>'批次（立即播放）
    ''' </summary>
    立即信息 = 0
    ''' <summary>'批次（报警类信息）
    ''' </summary>
    报警类信息 = 1
    ''' <summary>'批次（公众类信息）
    ''' </summary>
    公众类信息 = 2
    ''' <summary>'批次（公司类信息）
    ''' </summary>
    公司类信息 = 3
    ''' <summary>'批次（一般信息）
    ''' </summary>
    一般信息 = 4
    ''' <summary>'批次（其它）
    ''' </summary>
    其它 = 5
End Enum

Public Enum EnumLedDataSrcType As Byte
    无 = 0
    串口 = 1
    网络 = 2
End Enum
Public Enum EnumLedMsgType ' 发大屏的文本数据类型
    普通文本 = 0
    格式文本 = 1
    时钟 = 2
    温度 = 3
    图像 = 4
    ''' <summary>'格式化文本需要分割
    ''' </summary>
    静态文本 = 5
End Enum

''' <summary>
''' These codes differ from EnumCPower520Color (blue is 3 here and 4 there, white 6 here and 7
''' there), so convert between the two by name, never by casting.
''' </summary>
Public Enum EnumLedColor As Byte
    红色 = 1
    绿色 = 2
    黄色 = 4
    白色 = 6
    蓝色 = 3
    黑色 = 5
End Enum

''' <summary>'显示格式
''' </summary>
Public Enum EnumLedDisplayFormat As Byte
    ''' <summary>'缺省格式=0
    ''' </summary>
    缺省格式 = 0
    ''' <summary>'指定格式=1
    ''' </summary>
    指定格式 = 1
End Enum
''' <summary>
''' 56, 59 and 68 are not defined; a byte with one of these values casts to an unnamed member.
''' </summary>
Public Enum EnumCPower52Effect As Byte
    ''' <summary>'立即显示_无特效=0
    ''' </summary>
    立即显示_无特效 = 0
    ''' <summary>'左开=1
    ''' </summary>
    左开 = 1
    ''' <summary>'右开=2
    ''' </summary>
    右开 = 2
    ''' <summary>'横中开=3
    ''' </summary>
    横中开 = 3
    ''' <summary>'竖中开=4
    ''' </summary>
    竖中开 = 4
    ''' <summary>'百叶(垂直)=5
    ''' </summary>
    百叶_垂直 = 5
    ''' <summary>'左移=6
    ''' </summary>
    左移 = 6
    ''' <summary>'右移=7
    ''' </summary>
    右移 = 7
    ''' <summary>'上移=8
    ''' </summary>
    上移 = 8
    ''' <summary>'下移=9
    ''' </summary>
    下移 = 9
    ''' <summary>'向上滚动=10
    ''' </summary>
    向上滚动 = 10
    ''' <summary>'向左滚动=11
    ''' </summary>
    向左滚动 = 11
    ''' <summary>'向右滚动=12
    ''' </summary>
    向右滚动 = 12
    ''' <summary>'闪烁=13
    ''' </summary>
    闪烁 = 13
    ''' <summary>'连续向左滚动=14
    ''' </summary>
    连续向左滚动 = 14
    ''' <summary>'连续向右滚动=15
    ''' </summary>
    连续向右滚动 = 15
    ''' <summary>'百叶(水平)=16
    ''' </summary>
    百叶_水平 = 16
    ''' <summary>'顺时针展开=17
    ''' </summary>
    顺时针展开 = 17
    ''' <summary>'逆时针展开=18
    ''' </summary>
    逆时针展开 = 18
    ''' <summary>'风车=19
    ''' </summary>
    风车 = 19
    ''' <summary>'风车*-逆时针=20
    ''' </summary>
    风车_逆时针 = 20
    ''' <summary>'矩形向外=21
    ''' </summary>
    矩形向外 = 21
    ''' <summary>'矩形向内=22
    ''' </summary>
    矩形向内 = 22
    ''' <summary>'四角向外=23
    ''' </summary>
    四角向外 = 23
    ''' <summary>'四角向内=24
    ''' </summary>
    四角向内 = 24
    ''' <summary>'圆形向外=25
    ''' </summary>
    圆形向外 = 25
    ''' <summary>'圆形向内=26
    ''' </summary>
    圆形向内 = 26
    ''' <summary>'左上角展开=27
    ''' </summary>
    左上角展开 = 27
    ''' <summary>'右上角展开=28
    ''' </summary>
    右上角展开 = 28
    ''' <summary>'左下角展开=29
    ''' </summary>
    左下角展开 = 29
    ''' <summary>'右下角展开=30
    ''' </summary>
    右下角展开 = 30
    ''' <summary>'斜角展开=31
    ''' </summary>
    斜角展开 = 31
    ''' <summary>'反斜角展开=32
    ''' </summary>
    反斜角展开 = 32
    ''' <summary>'左上角进入=33
    ''' </summary>
    左上角进入 = 33
    ''' <summary>'右上角进入=34
    ''' </summary>
    右上角进入 = 34
    ''' <summary>'左下角进入=35
    ''' </summary>
    左下角进入 = 35
    ''' <summary>'右下角进入=36
    ''' </summary>
    右下角进入 = 36
    ''' <summary>'斜角进入=37
    ''' </summary>
    斜角进入 = 37
    ''' <summary>'反斜角进入=38
    ''' </summary>
    反斜角进入 = 38
    ''' <summary>'水平斑马线=39
    ''' </summary>
    水平斑马线 = 39
    ''' <summary>'垂直斑马线=40
    ''' </summary>
    垂直斑马线 = 40
    ''' <summary>'马赛克(大)=41
    ''' </summary>
    马赛克_大 = 41
    ''' <summary>'马赛克(小)=42
    ''' </summary>
    马赛克_小 = 42
    ''' <summary>'放射线(向上)=43
    ''' </summary>
    放射线_向上 = 43
    ''' <summary>'放射线(向下)=44
    ''' </summary>
    放射线_向下 = 44
    ''' <summary>'积聚=45
    ''' </summary>
    积聚 = 45
    ''' <summary>'下落=46
    ''' </summary>
    下落 = 46
    ''' <summary>'合并(水平)=47
    ''' </summary>
    合并_水平 = 47
    ''' <summary>'合并(垂直)=48
    ''' </summary>
    合并_垂直 = 48
    ''' <summary>'旋出=49
    ''' </summary>
    旋出 = 49
    ''' <summary>'旋入=50
    ''' </summary>
    旋入 = 50
    ''' <summary>'棋盘(水平)=51
    ''' </summary>
    棋盘_水平 = 51
    ''' <summary>'棋盘(垂直)=52
    ''' </summary>
    棋盘_垂直 = 52
    ''' <summary>'连续向上滚动=53
    ''' </summary>
    连续向上滚动 = 53
    ''' <summary>'连续向下滚动=54
    ''' </summary>
    连续向下滚动 = 54
    ''' <summary>'保留=55
    ''' </summary>
    保留 = 55
    ''' <summary>'逐步变大(上)=57
    ''' </summary>
    逐步变大_上 = 57
    ''' <summary>'逐步变大(下)=58
    ''' </summary>
    逐步变大_下 = 58
    ''' <summary>'逐步变大(垂直)=60
    ''' </summary>
    逐步变大_垂直 = 60
    ''' <summary>'闪动(水平)=61
    ''' </summary>
    闪动_水平 = 61
    ''' <summary>'闪动(垂直)=62
    ''' </summary>
    闪动_垂直 = 62
    ''' <summary>'飘雪=63
    ''' </summary>
    飘雪 = 63
    ''' <summary>'向下滚动=64
    ''' </summary>
    向下滚动 = 64
    ''' <summary>'左右滚动=65
    ''' </summary>
    左右滚动 = 65
    ''' <summary>'上下展开=66
    ''' </summary>
    上下展开 = 66
    ''' <summary>'扇形展开=67
    ''' </summary>
    扇形展开 = 67
    ''' <summary>'斑马条(水平)=69
    ''' </summary>
    斑马条_水平 = 69
    ''' <summary>'斑马条(垂直)=70
    ''' </summary>
    斑马条_垂直 = 70
End Enum

Public Enum EnumCPower52FontType As Byte
    缺省字体 = 0 '宋体
    字体1 = 1 '黑体
    字体2 = 2 '楷体_GB2312
    字体3 = 3 '仿宋_GB2312
    字体4 = 4 '隶书
    字体5 = 5 '幼圆
    字体6 = 6 '新宋体
    字体7 = 7 '莲花体
End Enum
''' <summary>
''' The value is an index 0 to 7, not a point size: pSize24 is 3.
''' </summary>
Public Enum EnumCPower52FontSize As Byte
    pSize8 = 0 '--8
    pSize12 = 1 '--12
    pSize16 = 2 '---16
    pSize24 = 3 '---24
    pSize32 = 4 '---32
    pSize40 = 5 '---40
    pSize48 = 6 '---48
    pSize56 = 7 '---56
End Enum
Public Enum EnumYesOrNo As Byte
    否 = 0
    是 = 1
End Enum
Public Enum EnumCPower5200Lines As Byte
    单行 = 0
    多行 = 1
End Enum
Public Enum EnumCPower5200TimeFormat As Byte
    显示12小时制 = 0
    显示24小时制 = 1
End Enum
Public Enum EnumCPower5200DateFormat As Byte
    公历时间日期 = 0
    农历时间日期 = 1
    农历节气 = 2
    农历时间日期节气 = 3
End Enum
Public Enum EnumCPower5200YearFormat As Byte
    显示4位 = 0
    显示2位 = 1
End Enum
''' <summary>
''' 0 is 无; real colours start at 1.
''' </summary>
Public Enum EnumCPower520Color As Byte
    无 = 0
    红 = 1
    绿 = 2
    黄 = 3
    蓝 = 4
    紫 = 5
    青 = 6
    白 = 7
End Enum
''' <summary>
''' 保存 is 0, so a zero byte saves rather than clears.
''' </summary>
Public Enum EnumSaveOrClear As Byte
    保存 = &H0
    清除 = &H1
End Enum
''' <summary>
''' 3 is not defined.
''' </summary>
Public Enum EnumLedPicType As Byte
    GIF图像文件 = 1
    控制卡上预存的GIF图像文件的文件名 = 2
    简单图片数据 = 4
End Enum

''' <summary>
''' Declaration order is not value order: 已存在 is 5 and 报警处理确认 is 4. 6 and 7 mark start and end.
''' </summary>
Public Enum EnumACKResult As Byte ' 0 成功, 1失败, 2消息有误, 3不支持, 4 报警处理 5是报警已有
    成功_确认 = 0
    失败 = 1
    消息有误 = 2
    不支持 = 3
    已存在 = 5
    报警处理确认 = 4
    开始 = 6 'start
    结束 = 7 'end
End Enum
Public Enum EnumIsEnable As Byte
    否 = 0
    是 = 1
End Enum
Public Enum EnumCPower52OpenCloseLed As Byte
    关屏 = 0
    开屏 = 1
End Enum

'=========
'信息的优先级
'=========
'::立即信息 当前播放
'::报警类信息 报警信息
' 公众类信息  社会信息
'::公司类信息 公司发布信息
'::一般信息 天气预报 等
Public Structure StruPictureFormat ' 发往大屏图片类型
    Dim picType As Byte
End Structure
Public Enum EnumModelSavePosition As Byte
    用户盘 = 0
    系统盘 = 1
End Enum
End Namespace
