' Builds the text commands sent to vehicle terminals. Each public Get function first checks the
' terminal id with IsValidTid, and some also check their other arguments. A failed check returns
' Nothing, so callers must test for it. Otherwise the function returns one comma-separated line:
' the command name, csn, tid and the parameters, ended by a semicolon. Earlier builders type the
' name literally, while later ones take it from the EnumTerminalCmdEnglish member names, so those
' spellings are part of the output. GetChineseCmd and ReplaceTidWithVnoForWebCommands work on such
' built lines afterwards, and no state is shared between any of the functions.
Imports NetLibrary
Imports CommonDll


Public Module ModuleTerminalCommand
    ''' <summary>
    ''' Display names held as Byte values 0 to 38 in declaration order. GetChineseCmd pairs each one
    ''' with the EnumTerminalCmdEnglish member of the same value, so the n-th name here must
    ''' describe the n-th English member. Adding or reordering members in only one of the two enums
    ''' shifts every later mapping.
    ''' </summary>
    Public Enum EnumTerminalCmdChinese As Byte
        查询参数
        设置时间间隔
        设置超速报警
        下发短消息
        下发断油电和通油电
        修改设备ID
        修改设备Ip
        取消报警
        监听
        重启
        拍照
        点名
        短信透传
        自动拍照
        点火熄火报警
        传输模式
        里程设置
        远程升级
        拐点补传
        定距上传
        怠速报警
        停车超时报警
        休眠
        驾驶超时报警
        位移报警
        压缩模式
        封存报警
        控制加热外设
        长待机定位间隔
        语音对讲参数查询
        修改对讲通道
        修改语音对讲监听通道
        修改语音对讲服务器参数
        修改语音对讲锁定状态
        语音广告
        对讲功能状态
        出租车调价
        自动拍照部标
        报警值设置
    End Enum

    ''' <summary>
    ''' Member names are used as exact, case-sensitive text in two places: the builders that call
    ''' Enum.GetName write them onto the wire, and GetChineseCmd parses them from the first field.
    ''' Renaming a member therefore changes the command that is sent, and it also changes which
    ''' commands can be mapped to a display name.
    ''' </summary>
    Public Enum EnumTerminalCmdEnglish As Byte
        cmdquery
        cmdinterval
        cmdoverspeed
        cmdsendmsg
        cmdcut
        cmdmodifyid
        cmdmodifyip
        cmdcancelalert
        cmdlisten
        cmdreset
        cmdtakephoto
        cmdposition
        cmdmsg
        cmdatpopen
        cmdaccalert
        cmdmodeselect
        cmddistance
        cmdupdate
        cmdgdian
        cmdsetdis
        cmdlowspdalert
        cmdstopalert
        cmdsleep
        cmddltalert
        cmdjzarea
        cmdcompress
        cmdsealalert
        cmdctrequ
        cmdSetLtInterval
        cmdVoiceQryPara '语音查询参数
        cmdVoiceModiSpkChn '修改室内通道
        cmdVoiceModiLtnChn '修改拾音通道
        cmdVoiceModiSvr '修改服务器
        cmdVoiceModiLckSta '锁定状态修改
        cmdVoiceAdv '语音广告
        cmdVoiceOpenClose '语音开关
        cmdTaxiFeeSet '计价器控制
        cmdatpopengb '行标端拍照开启
        cmdSingleValueAlertSet '单值报警设置
    End Enum
    ''' <summary>
    ''' 获取query命令
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="subCmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdQuery(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumQueryCommand) As String
        ' Same guard as every builder: a tid of six characters or more is required, otherwise the
        ' caller gets Nothing instead of a command.
        If IsValidTid(tid) = False Then Return Nothing
        ' Narrowing the enum to Byte makes String.Format write its numeric value rather than its
        ' member name.
        Dim subCmdValue As Byte = subCmd
        Return String.Format("cmdquery,{0},{1},{2};", csn, tid, subCmdValue)
    End Function

    ''' <summary>
    ''' 获取命令interval,vno（身份证码） batchNum（批次号）driverNotLoginInterval（司机未登录间隔） EmergencyInterval（进入紧急状态时间间隔）2018-11-19  输入参数全部设置为0新增参数不修改
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="batchNum"></param>
    ''' <param name="powerOnInterval"></param>
    ''' <param name="powerOffInterval"></param>
    ''' <param name="heartInterval"></param>
    ''' <param name="vno"></param>
    ''' <returns></returns>
    ''' <remarks>  
    '''  2017-08-26 广播指令去掉101代码中不存在的参数
    ''' </remarks>
    Public Function GetCmdInterval(ByVal csn As Integer, ByVal tid As String, ByVal vno As String, Optional ByVal batchNum As Integer = 0,
                                   Optional ByVal powerOnInterval As Integer = 60, Optional ByVal powerOffInterval As Integer = 120,
                                   Optional ByVal heartInterval As Integer = 60, Optional ByVal driverNotLoginInterval As Integer = 120, Optional ByVal emergencyInterval As Integer = 30) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' All six values must lie in 0 to 65535. And does not short-circuit, so every check runs,
        ' and a single out-of-range value makes the whole command Nothing.
        If (IsValidInterval(batchNum) And IsValidInterval(powerOnInterval) And IsValidInterval(powerOffInterval) And IsValidInterval(heartInterval) And IsValidInterval(driverNotLoginInterval) And IsValidInterval(emergencyInterval)) = False Then
            Return Nothing
        End If
        ' Field order differs from parameter order: vno comes after the three intervals and before
        ' batchNum. With csn 7, tid "ABCDEF1", vno "V1" and all defaults, the result is
        ' "cmdinterval,7,ABCDEF1,60,120,60,V1,0,120,30;".
        Return String.Format("cmdinterval,{0},{1},{2},{3},{4},{5},{6},{7},{8};", csn, tid, powerOnInterval, powerOffInterval, heartInterval, vno, batchNum, driverNotLoginInterval, emergencyInterval)
    End Function

    Private Function IsValidInterval(ByVal i As Integer) As Boolean
        ' Inclusive range 0 to 65535, so each value fits in an unsigned 16-bit field. For example,
        ' 65535 passes and 65536 or -1 fail.
        Return IIf(i >= 0 And i < 65536, True, False)
    End Function

    ''' <summary>
    ''' 获取速度设置命令
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="speed"></param>
    ''' <param name="continueTime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdOverSpeed(ByVal csn As Integer, ByVal tid As String, Optional ByVal speed As Integer = 80, Optional ByVal continueTime As Integer = 60) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Only speeds from 1 to 254 are accepted. continueTime is passed through without any
        ' check.
        If speed <= 0 Or speed >= 255 Then Return Nothing
        '作用设备 设备应答 @01,8000,1,q867z006#
        Return String.Format("cmdoverspeed,{0},{1},{2},{3};", csn, tid, speed, continueTime)
    End Function

    Public Function GetCmdSendMsg(ByVal csn As Integer, ByVal tid As String, ByVal msg As String, ByVal isPhoneNum As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The text is trimmed first, so leading and trailing spaces never reach the device.
        msg = Trim(msg)
        ' A semicolon would end the command and a comma would start a new field, so each is
        ' replaced. ";" becomes two slashes and "," becomes two backslashes, because VB strings
        ' have no escapes. For example, "a,b;c" becomes a\\b//c.
        msg = msg.Replace(";", "//").Replace(",", "\\")
        ' isPhoneNum is formatted as the text True or False, not as 1 or 0.
        Return String.Format("cmdsendmsg,{0},{1},{2},{3};", csn, tid, msg, isPhoneNum)
    End Function


    Public Function GetCmdCut(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumCmdCutMode, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The mode is written through an Integer here, not a Byte, but the output is still its
        ' numeric value.
        Dim subCmdValue As Integer = subCmd
        Return String.Format("cmdcut,{0},{1},{2},{3};", csn, tid, subCmdValue, vno)
    End Function

    Public Function GetCmdModifyId(ByVal csn As Integer, ByVal tid As String, ByVal newId As String, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The new id must meet the same length rule as the current tid.
        If IsValidTid(newId) = False Then Return Nothing
        Return String.Format("cmdmodifyid,{0},{1},{2},{3};", csn, tid, newId, vno)
    End Function

    Public Function GetCmdModifyIp(ByVal csn As Integer, ByVal tid As String, ByVal newIp As String, ByVal vno As String, ByVal newPort As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The address test is ModulePublic.IsValideAddr. If it returns False, no command is built.
        If ModulePublic.IsValideAddr(newIp) = False Then Return Nothing
        ' The port must be positive. No upper limit is checked here.
        If newPort <= 0 Then Return Nothing
        Return String.Format("cmdmodifyip,{0},{1},{2},{3},{4};", csn, tid, newIp, vno, newPort)
    End Function

    Public Function GetCmdCancelAlert(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdcancelalert,{0},{1};", csn, tid)
    End Function
    Public Function GetcmdsetshakeAlert(ByVal csn As Integer, ByVal tid As String, xAlert As Double, yAlert As Double, zAlert As Double, xWarning As Double, yWarning As Double, zWarning As Double) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The six doubles are formatted with the current culture's number format.
        ' "cmdsetshakealert" has no member in EnumTerminalCmdEnglish, so GetChineseCmd cannot map
        ' this command and returns "".
        Return String.Format("cmdsetshakealert,{0},{1},{2},{3},{4},{5},{6},{7};", csn, tid, xAlert, yAlert, zAlert, xWarning, yWarning, zWarning)
    End Function
    Private Function IsValidTid(ByVal tid As String) As Boolean
        ' tid must not be Nothing, because Length is read directly. Only the length is tested, not
        ' the content: "123456" passes and "12345" fails.
        Return IIf(tid.Length > 5, True, False)
    End Function
    ''' <summary>
    ''' 创建监听命令
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="phoneNo"></param>
    ''' <param name="subCmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdListen(ByVal csn As Integer, ByVal tid As String, ByVal phoneNo As String, ByVal subCmd As EnumListenType, ByVal vno As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        '2 盒子主动发起呼叫, 4盒子主动静默侦听 8平台反向寻呼 01-10 改为 120
        Dim subCmdValue As Byte = subCmd
        ' phoneNo goes before the mode value and vno last. Neither phoneNo nor vno is checked.
        Return String.Format("cmdlisten,{0},{1},{2},{3},{4};", csn, tid, phoneNo, subCmdValue, vno)
    End Function

    Public Function GetCmdReset(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdreset,{0},{1};", csn, tid)
    End Function

    Public Function GetCmdTakePhoto(ByVal csn As Integer, ByVal tid As String, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Both enum arguments are narrowed to Byte, so their numeric values are written, followed
        ' by the camera number.
        Dim phoneType As Byte = photoType
        Dim phoneResolution As Byte = photoResolution
        Return String.Format("cmdtakephoto,{0},{1},{2},{3},{4};", csn, tid, phoneType, phoneResolution, camera)
    End Function

    Public Function GetCmdPosition(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        Return String.Format("cmdposition,{0},{1};", csn, tid)
    End Function

    Public Function GetCmdMsg(ByVal csn As Integer, ByVal tid As String, ByVal isTrans As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The Boolean is sent as 1 or 0.
        Dim tranType As Byte = IIf(isTrans, 1, 0)
        Return String.Format("cmdmsg,{0},{1},{2};", csn, tid, tranType)
    End Function

    ''' <summary>
    ''' 指令关闭，标段未知 @01,8017,5,2442,2013-4-9_8:49:00,2013-2-1_8:49:00,1,1,0,q867z364#
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="subCmd"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <param name="camera"></param>
    ''' <param name="interval"></param>
    ''' <param name="resolution"></param>
    ''' <returns></returns>
    ''' <remarks>C++：cmdatpopen,csn,tid,querytype,starttime,endtime,camera,interval,Resolution</remarks>
    Public Function GetCmdAtpOpen(ByVal csn As Integer, ByVal tid As String, ByVal subCmd As EnumSetModePara, ByVal startTime As Date, ByVal endTime As Date, ByVal camera As Byte, ByVal interval As Byte, ByVal resolution As EnumPhotoResolution) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim subCmdValue As Byte = subCmd
        Dim resolutionValue As Byte = resolution
        ' startTime and endTime use Date's default text form, which follows the current culture.
        ' Eight fields follow the name, in the same order the remarks list them.
        Return String.Format("cmdatpopen,{0},{1},{2},{3},{4},{5},{6},{7};", csn, tid, subCmdValue, startTime, endTime, camera, interval, resolutionValue)
    End Function

    Public Function GetCmdAtpOpenGB(ByVal csn As Integer, ByVal tid As String, ByVal paraString As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' paraString is inserted exactly as given, so any commas in it become separate fields on
        ' the device side. The caller must supply it already in field form.
        Return String.Format("cmdatpopengb,{0},{1},{2};", csn, tid, paraString)
    End Function
    ''' <summary>
    ''' 单指标报警参数设置指令
    ''' 123,cmdsinglevaluealertset,&lt;csn&gt;,&lt;tid&gt;,&lt;alertType&gt;,&lt;alertValue&gt;
    ''' 指令功能:单条人工指示单个参数报警参数,具体报警类型下放后,
    ''' 设备根据参数判断是打开/关闭正常或告警状态
    ''' </summary>
    ''' <param name="csn">通信流水号</param>
    ''' <param name="tid">终端标识</param>
    ''' <param name="alertType">报警类型</param>
    ''' <param name="alertValue">报警值</param>
    ''' <returns>指令串</returns>
    ''' <remarks>2019-09-12</remarks>
    Public Function GetCmdSingleValueAlertSet(ByVal csn As Integer, ByVal tid As String, ByVal alertType As EnumGBAlarm, ByVal alertValue As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The numeric value of the alert type is written, so it has to fit in a Byte after passing
        ' through UInt16.
        Dim alertTypeValue As Byte = CType(alertType, UInt16)
        ' The name goes out in lowercase as "cmdsinglevaluealertset", and tid is sent as given.
        Return String.Format("cmdsinglevaluealertset,{0},{1},{2},{3};", csn, tid, alertTypeValue, alertValue)
    End Function
    Public Function GetCmdAccAlert(ByVal csn As Integer, ByVal tid As String, ByVal Open As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim setOpen As Byte
        ' The Boolean is sent as 1 or 0.
        setOpen = IIf(Open, 1, 0)
        Return String.Format("cmdaccalert,{0},{1},{2};", csn, tid, setOpen)
    End Function


    Public Function GetCmdModeSelect(ByVal csn As Integer, ByVal tid As String, ByVal transMode As Byte, ByVal deviceModel As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Both bytes are written as given, with no range check.
        Return String.Format("cmdmodeselect,{0},{1},{2},{3};", csn, tid, transMode, deviceModel)
    End Function

    Public Function GetCmdDistance(ByVal csn As Integer, ByVal tid As String, ByVal modeSelect As EnumDistanceMode, ByVal disSet As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The distance mode is sent as its numeric value, followed by disSet unchanged.
        Dim disMode As Byte = modeSelect
        Return String.Format("cmddistance,{0},{1},{2},{3};", csn, tid, disMode, disSet)
    End Function

    ''' <summary>
    ''' 远程升级 远程升级通过cmdupdate发送
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdUpdate(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The command carries only its name, csn and tid, with no parameters.
        Return String.Format("cmdupdate,{0},{1};", csn, tid)
    End Function
    Public Function GetCmdGDian(ByVal csn As Integer, ByVal tid As String, ByVal angle As Int16) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Only an upper bound is checked. Any Int16 up to 90, including negative values, is
        ' accepted.
        If angle > 90 Then Return Nothing
        Return String.Format("cmdgdian,{0},{1},{2};", csn, tid, angle)
    End Function
    ''' <summary>
    ''' 里程设置指令 2018-01-27 增加司机分类距离报警设置
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="distance"></param>
    ''' <param name="vno"></param>
    ''' <returns></returns>
    ''' <remarks>time: {2} vno:{3}</remarks>
    Public Function GetCmdSetDis(ByVal csn As Integer, ByVal tid As String, ByVal distance As Integer, ByVal vno As String,
                                 ByVal DistanceDriverNotLogin As Integer, ByVal DistanceSleep As Integer, ByVal DistanceEmergency As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' Seven fields follow the name: distance, then vno, then the three driver, sleep and
        ' emergency distances. None of them is checked.
        Return String.Format("cmdsetdis,{0},{1},{2},{3},{4},{5},{6};", csn, tid, distance, vno, DistanceDriverNotLogin, DistanceSleep, DistanceEmergency)
    End Function

    Public Function GetCmdLowSpdAlert(ByVal csn As Integer, ByVal tid As String, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeValue As Byte = oprMode
        ' stopTime comes before the mode value. GetCmdStopLongTimeAlert uses the same layout under
        ' a different command name.
        Return String.Format("cmdlowspdalert,{0},{1},{2},{3};", csn, tid, stopTime, oprModeValue)
    End Function

    Public Function GetCmdStopLongTimeAlert(ByVal csn As Integer, ByVal tid As String, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeValue As Byte = oprMode
        ' Same layout as GetCmdLowSpdAlert, but the name is "cmdstopalert".
        Return String.Format("cmdstopalert,{0},{1},{2},{3};", csn, tid, stopTime, oprModeValue)
    End Function

    Public Function GetCmdSleep(ByVal csn As Integer, ByVal tid As String, ByVal sleepMode As EnumSleepMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The mode goes through CInt and then into a Byte, so its numeric value is written.
        Dim sleepState As Byte = CInt(sleepMode)
        Return String.Format("cmdsleep,{0},{1},{2};", csn, tid, sleepState)
    End Function

    Public Function GetCmdDriveLongTimeAlert(ByVal csn As Integer, ByVal tid As String, ByVal oprMode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim oprModeValue As Byte = oprMode
        ' The mode comes first and the two times after it, the reverse of the stop-time alerts
        ' above.
        Return String.Format("cmddltalert,{0},{1},{2},{3},{4};", csn, tid, oprModeValue, workTime, restTime)
    End Function

    Public Function GetCmdWeiYiAlert(ByVal csn As Integer, ByVal tid As String, ByVal distance As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The name written is "cmdjzarea", which matches the member that GetChineseCmd maps to
        ' 位移报警.
        Return String.Format("cmdjzarea,{0},{1},{2};", csn, tid, distance)
    End Function

    Public Function GetCmdCompress(ByVal csn As Integer, ByVal tid As String, ByVal compressMode As EnumCompressMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The compression mode is written as its numeric value.
        Dim compressModeValue As Byte = compressMode
        Return String.Format("cmdcompress,{0},{1},{2};", csn, tid, compressModeValue)
    End Function

    ''' <summary>
    ''' 获取封存报警参数指令
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="accAlertSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdSealAlert(ByVal csn As Integer, ByVal tid As String, ByVal accAlertSet As ClassAccAlert) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The name comes from the enum member, giving "cmdsealalert". tid is validated but not
        ' written: the line holds only the name, csn and whatever accAlertSet.ToString produces.
        Return String.Format("{0},{1},{2};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdsealalert), csn, accAlertSet.ToString)
    End Function


    ''' <summary>
    ''' 获取长待机定位间隔指令 获得长待机定位时间间隔参数设置指令  定位类型  设置时间间隔单位分钟
    '''  C++: 28,cmdsetltinterval,index, csn, tid, setIntervalOpt, setInterval, cnt
    '''  PyCmd = cmdName + "," + csn + "," + tid + "," + setIntervalOpt + "," + setInterval + "," + cnt;
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="isValideGpsInfo "></param>
    ''' <param name="setInterval"></param>
    ''' <param name="count"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdSetLtInterval(ByVal csn As Integer, ByVal tid As String, ByVal isValideGpsInfo As EnumIsValideGps, ByVal setInterval As Byte, ByVal count As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim ltIntervals As Byte = isValideGpsInfo
        ' Enum.GetName keeps the member's mixed case, so the command starts "cmdSetLtInterval". It
        ' is followed by the GPS option value, the interval and the count.
        Return String.Format("{0},{1},{2},{3},{4},{5};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdSetLtInterval), csn, tid, ltIntervals, setInterval, count)
    End Function

    ''' <summary>
    ''' 查询语音对讲参数
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdVoiceQueryPara(ByVal csn As Integer, ByVal tid As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The name is taken from the enum, and the only fields after it are csn and tid.
        Return String.Format("{0},{1},{2};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceQryPara), csn, tid)
    End Function
    ''' <summary>
    ''' 设置语音通道
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="listenChn"></param>
    ''' <returns></returns>
    ''' <remarks>新增指令cmdVoiceModiLtnChn提交测试 2018-06-01</remarks>
    Public Function GetCmdVoiceModiLtnChn(ByVal csn As Integer, ByVal tid As String, listenChn As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The listen channel byte is written as a number after tid.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiLtnChn), csn, tid, listenChn)
    End Function

    ''' <summary>
    ''' 设置语音锁定状态
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="isLockIt"></param>
    ''' <returns></returns>
    ''' <remarks>新增指令cmdVoiceModiLckSta提交测试 2018-06-01</remarks>
    Public Function GetCmdVoiceModiLockStatus(ByVal csn As Integer, ByVal tid As String, isLockIt As Boolean) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' isLockIt is formatted as True or False, not 1 or 0.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiLckSta), csn, tid, isLockIt)
    End Function

    ''' <summary>
    ''' 设置室内通道
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="spkChn"></param>
    ''' <returns></returns>
    ''' <remarks>2018-07-23</remarks>
    Public Function GetCmdVoiceModiSpkChn(ByVal csn As Integer, ByVal tid As String, spkChn As Byte) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The speaker channel byte is written as a number after tid.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiSpkChn), csn, tid, spkChn)
    End Function

    ''' <summary>
    ''' 下发语音广告
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="advType"></param>
    ''' <param name="advContent"></param>
    ''' <param name="advProperty"></param>
    ''' <returns></returns>
    ''' <remarks>2018-06-08</remarks>
    Public Function GetCmdVoiceAdv(ByVal csn As Integer, ByVal tid As String, advType As Byte, advContent As String, advProperty As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' advContent and advProperty go as Base64, which ClassNormalGate reads back with
        ' FromBase64NoZip, so a comma or semicolon in them can't shift or end the fields.
        Return String.Format("{0},{1},{2},{3},{4},{5};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceAdv), csn, tid, advType, ToBase64NoZip(advContent), ToBase64NoZip(advProperty))
    End Function

    ''' <summary>
    ''' The form ModuleZip.FromBase64NoZip reads: the UTF-8 byte count in 4 bytes, then the UTF-8
    ''' bytes, all as Base64.
    ''' </summary>
    Private Function ToBase64NoZip(ByVal s As String) As String
        ' Nothing is encoded like an empty string, giving a count of 0 and no text bytes.
        Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(If(s, String.Empty))
        ' The length comes first as four bytes from BitConverter, in the machine's byte order. For
        ' "ab" on a little-endian machine, the bytes are 02 00 00 00 61 62, which Base64 turns
        ' into "AgAAAGFi".
        Return Convert.ToBase64String(BitConverter.GetBytes(arr.Length).Concat(arr).ToArray())
    End Function

    ''' <summary>
    ''' 语音对讲服务器修改
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <returns></returns>
    ''' <remarks>新增指令cmdVoiceModiSvr提交测试 </remarks>
    Public Function GetCmdVoiceModiSvr(ByVal csn As Integer, ByVal tid As String, ip As String, port As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' ip and port are written without the address and port checks that GetCmdModifyIp applies.
        Return String.Format("{0},{1},{2},{3},{4};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceModiSvr), csn, tid, ip, port)
    End Function

    ''' <summary>
    ''' 语音功能打开关闭
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="openMode"></param>
    ''' <returns></returns>
    ''' <remarks> 
    ''' 2018-07-10 新增指令cmdVoiceOpenClose提交测试
    ''' </remarks>
    Public Function GetCmdVoiceOpenClose(ByVal csn As Integer, ByVal tid As String, ByVal openMode As WindowsControlLibrary.GBPlatform.EnumVoiceOpenCloseMode) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' The open/close mode is sent as its numeric value.
        Dim idleType As Byte = openMode
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdVoiceOpenClose), csn, tid, idleType)
    End Function

    ''' <summary>
    ''' CMD_TAXI_FEE_SET:出租车计价费率设置
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="feeSetJson">设置的JSON串</param>
    ''' <returns></returns>
    ''' <remarks>2018-07-23</remarks>
    Public Function GetCmdTaxiFeeSet(ByVal csn As Integer, ByVal tid As String, ByVal feeSetJson As String) As String
        If IsValidTid(tid) = False Then Return Nothing
        ' feeSetJson goes URL-encoded after tid, as ClassNormalGate reads it back, so the commas of
        ' the JSON stay in its field.
        Return String.Format("{0},{1},{2},{3};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdTaxiFeeSet), csn, tid, Web.HttpUtility.UrlEncode(feeSetJson))
    End Function

    ''' <summary>
    ''' 桌子摆渡车,设备控制,
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="tid"></param>
    ''' <param name="Open"></param>
    ''' <param name="workTime"></param>
    ''' <param name="tempUpper"></param>
    ''' <param name="tempLower"></param>
    ''' <returns></returns>
    ''' <remarks>  C++:cmdctrequ,csn,tid,state,workTime,tempupper,templower
    ''' PyCmd = cmdName + "," + csn + "," + tid + "," + state + "," + workTime + "," + tempupper + "," + templower;</remarks>
    Public Function GetCmdCtrlEquipmentForZALNOTOR(ByVal csn As Integer, ByVal tid As String, ByVal Open As Boolean, workTime As Integer, tempUpper As Integer, tempLower As Integer) As String
        If IsValidTid(tid) = False Then Return Nothing
        Dim setOpen As Byte
        ' The Boolean is sent as 1 or 0 for the state field.
        setOpen = IIf(Open, 1, 0)
        ' The fields follow the order in the remarks: state, workTime, then the upper and lower
        ' temperature. None of them is range-checked.
        Return String.Format("{0},{1},{2},{3},{4},{5},{6};", [Enum].GetName(GetType(EnumTerminalCmdEnglish), EnumTerminalCmdEnglish.cmdctrequ), csn, tid, setOpen, workTime, tempUpper, tempLower)
    End Function

    ''' <summary>
    ''' 操作指令发生变化的相关处理
    ''' </summary>
    ''' <param name="cmdTxt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChineseCmd(ByVal cmdTxt As String) As String
        Try
            ' Blank or whitespace-only input maps to "" without attempting a parse.
            If Trim(cmdTxt).Length = 0 Then Return ""
            ' Only the first comma-separated field, the command name, is used.
            Dim s() As String = cmdTxt.Split(New Char() {","c})
            ' Enum.Parse is case-sensitive and returns the English member. Its value is then
            ' reused as the Chinese member of the same number. For example, "cmdreset,5,ABCDEF1;"
            ' gives "cmdreset", value 9, and the result 重启.
            Dim cmdName As EnumTerminalCmdChinese = [Enum].Parse(GetType(EnumTerminalCmdEnglish), s(0))
            Return [Enum].GetName(GetType(EnumTerminalCmdChinese), cmdName)
        Catch ex As Exception
            ' A first field that is not an English member name makes Enum.Parse throw. The error
            ' is logged as Critical with the input, and the function returns "".
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetChineseCmd:" + cmdTxt)
        End Try
        Return ""
    End Function

    '调用设备编号获取webcommands指令的功能将所有包括TID的句子 替换为vno
    Public Function ReplaceTidWithVnoForWebCommands(ByVal cmdTxt As String, ByVal tid As String, ByVal vno As String) As String
        Try
            ' A Nothing command is returned unchanged as Nothing.
            If (cmdTxt Is Nothing) Then
                Return Nothing
            End If
            ' Fields are split on commas only. The closing semicolon stays attached to the last
            ' field, so a tid there is still found.
            Dim cmds() As String = cmdTxt.Split(New Char() {","c})
            Dim hasReplaced As Boolean = False
            Dim count As Integer = 0
            Dim stb As New System.Text.StringBuilder
            For Each cmd As String In cmds
                ' The test is a substring match, so a field that merely contains tid also counts.
                If cmd.Contains(tid) Then
                    ' The first field containing tid is kept as it is. Every later field
                    ' containing it has all occurrences replaced by vno. For example, with tid
                    ' "ABCDEF1" and vno "V9", "cmdsendmsg,1,ABCDEF1,hi ABCDEF1,False;" becomes
                    ' "cmdsendmsg,1,ABCDEF1,hi V9,False;".
                    If hasReplaced Then
                        stb.Append(cmd.Replace(tid, vno) + ",")
                    Else
                        hasReplaced = True
                        stb.Append(cmd + ",")
                    End If
                Else
                    stb.Append(cmd + ",")
                End If
                count += 1
            Next
            ' Every field was appended with a trailing comma, so the final one is removed to
            ' restore the original separators.
            If Right(stb.ToString, 1) = "," Then
                Return Left(stb.ToString, stb.ToString.Length - 1)
            Else
                Return stb.ToString
            End If
        Catch ex As Exception
            ' Any exception, such as tid being Nothing in Contains, is logged as Critical, and the
            ' function returns Nothing.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReplaceTidWithVno")
        End Try
        Return Nothing
    End Function
End Module
