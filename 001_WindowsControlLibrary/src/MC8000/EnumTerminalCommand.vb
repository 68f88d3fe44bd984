' Byte-sized command codes, so each value must stay within 0 to 255, the highest being 193. Codes
' 1 to 6 cover GPS data and photo transfers, and 113 upward are settings, commands and replies.
Namespace MC8000
''' <summary>
''' 命令的消息流水号
''' </summary>
''' <remarks></remarks>
Public Enum EnumTerminalCommand As Byte
    ''' <summary>
    ''' There are two GPS codes, 1 and 2. Photo and photo-directory results each get a not-finished
    ''' code and a finished code.
    ''' </summary>
    GPS信息 = 1
    GPS信息1 = 2
    照片_未结束 = 3
    照片_结束 = 4
    照片目录查询结果_未结束 = 5
    照片目录查询结果_结束 = 6
    ''' <summary>
    ''' 这个是统一的，MC8000的110命令解析过来在转成121
    ''' </summary>
    ''' <remarks></remarks>
    设置车辆点火且运动时GPS传输方式 = 121
    ''' <summary>
    ''' 这个是统一的，MC8000的110命令解析过来在转成137
    ''' </summary>
    ''' <remarks></remarks>
    设置车辆熄火或静止时GPS传输方式 = 137
    设置超速报警命令 = 138
    设置判断车辆静止的速度阈值 = 139
    点名 = 142
    圆形区域范围设置 = 144
    矩形区域范围设置 = &H91
    区域限制取消 = 149
    手动报警取消 = 150
    设置IO信号触发照相后照片的处理方式 = 155
    设置触发照相用IO信号的触发电平 = 157
    设置超速的持续时间 = 156
    预设中心号码 = 143
    设置允许呼入的电话号码 = 146
    设置允许呼出的电话号码 = 154
    监听 = 151
    照相 = 118
    设置自动照相间隔时间 = 119
    ''' <summary>
    ''' The query and its response take the consecutive codes 147 and 148.
    ''' </summary>
    IC卡查询 = 147
    IC卡查询响应 = 148
    设置固定短语 = 113
    设置固定短语证实 = 116
    显示调度中心的调度命令 = 114
    应答内容 = 115
    主动上传短语 = 117
    发送货号 = 129
    断油断电 = 152
    取消断油断电 = 153
    校时 = 160
    更改心跳间隔时间 = 162
    双向数据透明传输通道1 = 161
    双向数据透明传输通道2 = 166
    查询照片目录 = 163
    查询指定序号的照片 = 165
    检查硬件状态 = 167
    硬件状态检测结果 = 168
    清空NANDFLASH = 169
    双向数据透明传输通道3 = 177
    双向数据透明传输通道4 = 193
End Enum
End Namespace
