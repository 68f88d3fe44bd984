' Builds and parses the bodies of the warning, control and base business messages that a lower
' platform exchanges with its upper platform. Three envelope methods wrap any sub-body in the same
' 28-byte header (21-byte plate, color byte, 2-byte sub-type, 4-byte length). They hand the result
' to BatchSendMsg with their own outer data type and SendUpSerialNo. Each specific send method
' lays out only its own sub-body and then calls one of those three. The receive methods read
' fields from a body at fixed or length-prefixed offsets and return them through ByRef parameters
' or a return value. Every public method catches and logs its own exceptions without rethrowing,
' so a caller sees failure only as unchanged or partly filled outputs.
Imports CommonDll
Imports NetLibrary
Namespace GBPlatform
Partial Public Class ClassGBUPFLinkManager

#Region "属性"

#End Region

#Region "发送、接收消息"

#Region "上级平台 发送、接收 报警信息"
    ''' <summary>
    ''' Wraps a sub-body in the warning envelope and sends it as UP_WARN_MSG_INFO. The running idx
    ''' places the color at offset 21, the sub-type at 22, the length at 24 and the data at 28, so
    ''' reordering these copies changes the wire layout.
    ''' </summary>
    Public Sub Batch_Send_Up_Warn_Msg(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal subDataType As GBUpPlatformSubDataType, ByVal subDATA() As Byte, ByVal itcp As TITCP)
        Try
            '    ' 9.4.2 发送紧急报警附属信息（上级平台 → 下级平台）  5120 0x1400
            '    ' 9.7.1 主动安全告警信息（上级平台 → 下级平台）      5376 0x1500
            '    ' 9.8.1 终端高级驾驶辅助系统告警信息（上级平台 → 下级平台）   5632 0x1600
            '    '车牌号	21	BYTE[21]	GB18030编码，不足后补0x00
            '    '车牌颜色	1	BYTE	
            '    '子业务类型标识	2   WORD	
            '    '数据长度	4	DWORD	
            '    '数据	n	BYTE[n]	
            Dim arr(28 + subDATA.Length - 1) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte
            ' The plate is requested at width 21, matching the 21 bytes reserved ahead of the
            ' color byte in the buffer size.
            tarr = ConvertStringToArray(vno, 21)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = carColor
            idx += 1

            tarr = ConvertShortToArray(subDataType)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            ' The length written counts only the sub-body bytes, not the 28 header bytes.
            tarr = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = subDATA
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            ' The outer data type is all that separates this envelope from the control and base
            ' envelopes below, which build byte-for-byte the same layout.
            Me.BatchSendMsg(GBUpPlatFormDataType.UP_WARN_MSG_INFO, arr, itcp, Me.SendUpSerialNo)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg")
        End Try

    End Sub

    ''' <summary>
    ''' 9.4.3 上报报警督办（下级平台 → 上级平台）
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <param name="alertID"></param>
    ''' <param name="result"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Warn_Msg_Urge_Todo_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal itcp As TITCP, ByVal alertID As UInt32, ByVal result As EnumGBUpPlatformWarnMsgUrgeTodoAckResult)
        Try
            '告警编号	4	DWORD	   
            '处理结果	1	BYTE	
            '0x00：处理中；
            '0x01：已处理完毕；
            '0x02：不作处理
            '0x03：将来处理；
            '0xFE：条件不足；
            '0xFF：其他。
            Dim arr(4) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte = ConvertInt32ToArray(alertID)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            ' idx is 4 here, the last slot. Nothing follows, so idx is not advanced.
            arr(idx) = result

            Me.Batch_Send_Up_Warn_Msg(vno, carColor, GBUpPlatformSubDataType.UP_WARN_MSG_URGE_TODO_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_Urge_Todo_ACK")
        End Try

    End Sub
    ''' <summary>
    ''' 9.7.4 主动安全告警信息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Warn_Msg_ADPT_INFO(ByVal vno As String,
                                                ByVal carColor As EnumPlateColor,
                                                ByVal itcp As TITCP,
                                                ByVal alertMsg As String,
                                                ByVal ws As EnumGBUpPlatformWarnMsgADPTInfoWarnSrc,
                                                ByVal warnType As EnumGBAlarm,
                                                ByVal warnTime As Date,
                                                ByVal warnID As UInt32)
        Try
            '信息来源	1	BYTE	
            '0x01：终端；
            '0x02：视频厂商平台；
            '0x09：其他
            '告警类型	2	WORD	部标行驶记录仪，驾驶员挂失（0x0022）
            '报警时间	8	BYTE	从 GB/T 19056 中获取
            '报警ID	4	DWORD	
            '附件数量	1	BYTE	
            '附件名	n1	STRING	附件列表。全路径文件名长度不大于 100 个字节（一个汉字等于两个字节）
            '……	……	……	
            '告警标识信息：信息来源	1	byte	1-终端，2-视频厂商平台，9-其他
            'byte[1] -- 时 -- 日 -- 月 -- 年 -- 秒 -- 分--高4位（10位制+4位1的补码）
            'byte[2] -- 月 -- 年 低4位（10位制+4位1的补码）-秒-分-时--日-月
            Dim tmp = ConvertStringToArray(alertMsg)
            ' The 19 fixed bytes are source 1, warning type 2, time 8, warning ID 4 and content
            ' length 4. For alert text that encodes to 10 bytes, the sub-body is 29 bytes and the
            ' envelope 57.
            Dim arr(19 + tmp.Length - 1) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte

            arr(idx) = ws
            idx += 1
            tarr = ConvertShortToArray(warnType)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length
            ' The time passes through ConvertDateToUtc and is written with ConvertLongToArray; the
            ' sizing above reserves 8 bytes for it.
            tarr = ConvertLongToArray(ConvertDateToUtc(warnTime))
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length
            tarr = ConvertInt32ToArray(warnID)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length
            '报警内容
            tarr = ConvertInt32ToArray(tmp.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = tmp
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length


            Me.Batch_Send_Up_Warn_Msg(vno, carColor, GBUpPlatformSubDataType.UP_WARN_MSG_ADPT_INFO, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_ADPT_INFO")
        End Try

    End Sub


    ''' <summary>
    ''' 9.8.9主动安全告警处理情况查询应答消息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Warn_Msg_ADPT_Todo_INFO(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal itcp As TITCP, ByVal warnID As UInt32, ByVal result As EnumGBUpPlatformWarnMsgUrgeTodoAckResult)
        Try
            '告警编号	4	DWORD	   
            '处理结果	1	BYTE	
            '0x00：处理中；
            '0x01：已处理完毕；
            '0x02：不作处理
            '0x03：将来处理；
            '0xFE：条件不足；
            '0xFF：其他。
            Dim arr(4) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte = CommonDll.ModulePublic.ConvertInt32ToArray(warnID)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = result

            Me.Batch_Send_Up_Warn_Msg(vno, carColor, GBUpPlatformSubDataType.UP_WARN_MSG_ADPT_TODO_INFO, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Warn_Msg_ADPT_Todo_INFO")
        End Try

    End Sub
#End Region

#Region "上级平台 发送、接收 控制信息"
    Public Sub Batch_Send_Up_Ctrl_Msg(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal subDataType As GBUpPlatformSubDataType, ByVal subDATA() As Byte, ByVal itcp As TITCP)
        ' The written layout matches Batch_Send_Up_Warn_Msg (plate, color, sub-type, length, data);
        ' only the outer data type UP_CTRL_MSG differs.
        Try
            '     '  9.1.5 车辆监听（上级平台 → 下级平台）  5376 0x1500
            '    ' 9.2.2 车辆拍照（上级平台 → 下级平台）  5377 0x1501
            '    ' 9.2.7 下发车辆文本信息(上级平台 → 下级平台）  5376 0x1500
            '    ' 9.3.3 录音开始命令（上级平台 → 下级平台） 5376 0x1500
            '    ' 9.4.1 平台紧急监控指令（上级平台 → 下级平台） 5376 0x1500
            '    '平台接入码	25	BYTE	车辆唯一编号
            '    '控制指令	1	BYTE[1]	
            '    '附加数据	n	BYTE[n]	max：411
            Dim arr(28 + subDATA.Length - 1) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte
            tarr = ConvertStringToArray(vno, 21)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = carColor
            idx += 1

            tarr = ConvertShortToArray(subDataType)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = subDATA
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            ' Control bodies go out through the same BatchSendMsg call and serial number property
            ' as the warning envelope, tagged UP_CTRL_MSG.
            Me.BatchSendMsg(GBUpPlatFormDataType.UP_CTRL_MSG, arr, itcp, Me.SendUpSerialNo)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg")
        End Try

    End Sub


    ''' <summary>
    ''' 9.1.6 车辆监听应答消息 5377 0x1501
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Ctrl_Msg_Monitor_Vehicle_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal result As EnumGBPlatformUpCtrlMsgMonitorVehicleACK, ByVal itcp As TITCP)
        Try
            '终端回复状态	1	BYTE	0x00：成功
            '0x01：忙碌；
            '0x02：不存在；
            '0x03：命令不支持。
            Dim arr(0) As Byte
            arr(0) = result
            Me.Batch_Send_Up_Ctrl_Msg(vno, carColor, GBUpPlatformSubDataType.UP_CTRL_MSG_MONITOR_VEHICLE_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Monitor_Vehicle_ACK")
        End Try

    End Sub

    ''' <summary>
    ''' 9.2.6 发送拍照应答消息（下级平台 → 上级平台）5377 0x1501
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Ctrl_Msg_Take_Photo_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal result As EnumGBUpPlatformPhotoRspFlag, ByVal gnssData() As Byte, ByVal LensID As Byte, ByVal resolution As EnumResolution, ByVal photoType As EnumGBMultiMediaFormatCode, ByVal photos() As Byte, ByVal itcp As TITCP)
        ' The body is result, gnssData, lens ID, 4-byte photo length, resolution and format, then
        ' the photo bytes, so 8 bytes besides gnssData sit ahead of the photos. The buffer is
        ' sized from those 8 bytes, gnssData and the photos, so the body holds exactly these fields.
        Try
            '应答标志	1	byte	0=成功；1=通道不支持
            '位置信息汇报	28	28字节	定位信息的附加数据块
            '摄像头ID	1	byte   
            '图像数据长度	4	DWORD	n（大端模式）
            '图像分辨率	1	BYTE	0：320x240 
            '1：640x480 
            '2：800x600 
            '3：1024x768 
            '4：1280x960 
            '5：1440x960 
            '6：1600x1200 
            '7：1920x1080 
            '255：其他
            '图像格式	1	BYTE	0:JPGE

            'byte数组	n	byte	多媒体格式见5.4.3（上划第一个0）
            Dim arr(8 + gnssData.Length + photos.Length - 1) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte
            arr(idx) = result
            idx += 1

            Array.Copy(gnssData, 0, arr, idx, gnssData.Length)
            idx += gnssData.Length

            arr(idx) = LensID
            idx += 1

            ' The length counts only the photo bytes. Resolution and format follow it, so the
            ' photo starts at offset 8 + gnssData.Length.
            tarr = ConvertInt32ToArray(photos.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = resolution
            idx += 1

            arr(idx) = photoType
            idx += 1

            ' The last copy needs no idx advance. A Nothing photos or gnssData raises an exception
            ' that is only logged.
            Array.Copy(photos, 0, arr, idx, photos.Length)

            Me.Batch_Send_Up_Ctrl_Msg(vno, carColor, GBUpPlatformSubDataType.UP_CTRL_MSG_TAKE_PHOTO_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Take_Photo_ACK")
        End Try

    End Sub

    Public Sub Batch_Send_Up_Ctrl_Msg_Text_Info_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal result As EnumGBUPPlatformCtrlMsgTextInfoACK, ByVal msgID As UInt32, ByVal itcp As TITCP)
        Try
            '消息ID	4	DWORD   
            '应答结果	1	BYTE	
            '0x00：成功
            '0x01：失败
            Dim arr(4) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte = ConvertInt32ToArray(msgID)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = result

            Me.Batch_Send_Up_Ctrl_Msg(vno, carColor, GBUpPlatformSubDataType.UP_CTRL_MSG_TEXT_INFO_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_Text_Info_ACK")
        End Try

    End Sub
    Public Sub Batch_Send_Up_Ctrl_Msg_TAKE_TRAVEL_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal cmdType As EnumGBTrackRecordControlCmd, ByVal travelData As String, ByVal itcp As TITCP)
        Try
            '命令字	1	BYTE
            Dim tmp = ConvertStringToArray(travelData)
            ' Dim arr(4 + n) gives 5 + n bytes: command byte, 4-byte length, then the encoded
            ' text. An empty travelData yields a 5-byte body with length 0.
            Dim arr(4 + tmp.Length) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte
            arr(idx) = cmdType
            idx += 1

            ' The length prefix counts only the encoded text bytes that follow it.
            tarr = ConvertInt32ToArray(tmp.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            Array.Copy(tmp, 0, arr, idx, tmp.Length)

            Me.Batch_Send_Up_Ctrl_Msg(vno, carColor, GBUpPlatformSubDataType.UP_CTRL_MSG_TAKE_TRAVEL_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg_TAKE_TRAVEL_ACK")
        End Try


    End Sub

    ''' <summary>
    ''' 9.4.1 平台紧急监控指令
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Ctrl_Msg__EMERGENCY_MONITORING_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal result As EnumGBUpPlatformCtrlMsgEmergencyMonitoringACK, ByVal itcp As TITCP)
        Try

            ' The sub-body is a single result byte with no other fields.
            Dim arr(0) As Byte
            arr(0) = result
            Me.Batch_Send_Up_Ctrl_Msg(vno, carColor, GBUpPlatformSubDataType.UP_CTRL_MSG_EMERGENCY_MONITORING_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Ctrl_Msg__EMERGENCY_MONITORING_ACK")
        End Try


    End Sub

    ''' <summary>
    ''' 9.1.5 车辆监听（上级平台 → 下级平台）
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Function Batch_Slave_Rec_Down_Ctrl_Msg_Monitor_Vehicle_Req(ByVal data() As Byte, ByVal itcp As TITCP) As String
        ' res starts empty so a failed decode returns an empty string rather than Nothing.
        Dim res As String = String.Empty
        Try
            '监听电话号码
            res = GetStringFromByteArray(data)
            ' Hyphens are stripped, so a number such as "010-1234" comes back as "0101234".
            res = res.Replace("-", "")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Monitor_Vehicle_Req")
        End Try

        Return res
    End Function
    ''' <summary>
    ''' 9.2.2 车辆拍照（上级平台 → 下级平台）
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="itcp"></param>
    ''' <param name="lensID"></param>
    ''' <param name="resolution"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Take_Photo_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef lensID As Byte, ByRef resolution As EnumResolution)
        ' Reads byte 0 as the lens ID and byte 1 as the resolution into the caller's variables.
        ' With a 1-byte body, lensID is set before the read at index 1 fails, so resolution keeps
        ' whatever the caller passed in.
        Try
            Dim idx As Integer = 0
            '摄像头ID	1	BYTE	
            lensID = data(idx)
            idx += 1
            '拍照分辨率	1	BYTE	资源列表中有相关定义
            resolution = data(idx)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Take_Photo_Req")
        End Try

    End Sub
    ''' <summary>
    ''' 9.2.7 下发车辆文本信息(上级平台 → 下级平台）  GBUpPlatFormDataType.DOWN_CTRL_MSG  5376 0x1500
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Text_Info_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef msgID As UInt32, ByRef msgPriority As EnumGBPlatformSuperVisionLevel, ByRef msgContent As String)
        ' Offsets are ID 0–3, priority 4, length 5–8 and content from 9. If a read fails, outputs
        ' assigned before the failure keep their new values and the rest keep the caller's.
        Try
            Dim idx As Integer = 0
            '消息ID	4	DWORD   
            msgID = GetInt32FromByteArray(data, idx)
            idx += 4
            '消息优先级	1	BYTE
            msgPriority = data(idx)
            idx += 1
            '消息长度	4	DWORD
            Dim msgLenght As Integer = GetInt32FromByteArray(data, idx)
            idx += 4
            ' Guards the copy by throwing on a negative length or one larger than the bytes left
            ' after offset 9. The Catch then logs it, and msgContent stays unchanged. For example,
            ' a 12-byte body allows at most 3 content bytes.
            If msgLenght < 0 OrElse msgLenght > data.Length - idx Then
                Throw New ArgumentOutOfRangeException("data")
            End If
            '消息内容	m	STRING    
            Dim t(msgLenght - 1) As Byte
            Array.Copy(data, idx, t, 0, t.Length)

            msgContent = GetStringFromByteArray(t)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Text_Info_Req")
        End Try
    End Sub

    Public Sub Batch_Slave_Rec_Down_Ctrl_Msg_Take_Travel_Req(ByVal data() As Byte, ByVal itcp As TITCP, ByRef cmdType As EnumGBTrackRecordControlCmd)
        Try
            '命令字	1	BYTE	
            cmdType = data(0)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Take_Travel_Req")
        End Try

    End Sub
    Public Function Batch_Slave_Rec_Down_Ctrl_Msg_Emergency_Monitoring_Req(ByVal data() As Byte, ByVal itcp As TITCP) As ClassGBTerminalControl
        'byte[10] 监控平台鉴权码	BYTE[10]	
        'byte[20] 拨号点名称	BYTE[20]	
        'byte[49] 拨号用户名	BYTE[49]	
        'byte[22] 拨号密码	BYTE[22]	
        'byte[32] 地址	BYTE[32]	
        'word TCP端口	WORD	
        'word UDP端口	WORD	
        '连接到指定服务器结束时间
        Dim r As New ClassGBTerminalControl
        Try
            ' The fixed offsets are: auth code 0, dial point 10, user name 30, password 79,
            ' address 101, TCP port 133, UDP port 135, end time from 137. idx must advance by
            ' exactly each field's width for later fields to line up.
            Dim idx As Integer = 0
            r.监控平台鉴权码 = GetStringFromByteArray(data, 10, idx)
            idx += 10
            r.拨号点名称 = GetStringFromByteArray(data, 20, idx)
            idx += 20
            r.拨号用户名 = GetStringFromByteArray(data, 49, idx)
            idx += 49
            r.拨号密码 = GetStringFromByteArray(data, 22, idx)
            idx += 22
            r.地址 = GetStringFromByteArray(data, 32, idx)
            idx += 32
            r.TCP端口 = GetShortFromByteArray(data, idx)
            idx += 2
            r.UDP端口 = GetShortFromByteArray(data, idx)
            idx += 2
            ' This is the last read, so idx is not advanced. The body must hold 137 bytes plus
            ' whatever width GetLongFromByte reads.
            r.连接到指定服务器结束时间 = GetLongFromByte(data, idx)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Ctrl_Msg_Emergency_Monitoring_Req")
        End Try
        Return r
    End Function
#End Region

#Region "上级平台 发送、接收 日常业务　5632 0x1600"
    Public Sub Batch_Send_Up_Base_Msg(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal subDataType As GBUpPlatformSubDataType, ByVal subDATA() As Byte, ByVal itcp As TITCP)
        Try

            ' Same 28 + n envelope as the warning and control senders; only UP_BASE_MSG at the
            ' send differs.
            Dim arr(28 + subDATA.Length - 1) As Byte
            Dim idx As Integer = 0
            Dim tarr() As Byte
            tarr = ConvertStringToArray(vno, 21)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            arr(idx) = carColor
            idx += 1

            tarr = ConvertShortToArray(subDataType)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = ConvertInt32ToArray(subDATA.Length)
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            tarr = subDATA
            Array.Copy(tarr, 0, arr, idx, tarr.Length)
            idx += tarr.Length

            Me.BatchSendMsg(GBUpPlatFormDataType.UP_BASE_MSG, arr, itcp, Me.SendUpSerialNo)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Base_Msg")
        End Try


    End Sub


    ''' <summary>
    ''' 9.5.9 平台车辆增加应答消息（上级平台 → 下级平台）  5633 0x1601
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="carInfo"></param>
    ''' <param name="itcp"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_Up_Base_Msg_Added_ACK(ByVal vno As String, ByVal carColor As EnumPlateColor, ByVal carInfo As String, ByVal itcp As TITCP)
        Try
            '  车辆颁发的道路运输证上的唯一编号 
            Dim arr() As Byte = ConvertStringToArray(carInfo)
            Me.Batch_Send_Up_Base_Msg(vno, carColor, GBUpPlatformSubDataType.UP_BASE_MSG_VEHICLE_ADDED_ACK, arr, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Base_Msg_Added_ACK")
        End Try

    End Sub
#End Region


#End Region

#Region "事件接口"

#Region "车辆接入模块"


#End Region


#Region "上级平台　发送 控制指令  5376 0x1500"

#End Region

#Region "上级平台 报警督办　5634 0x1602"

#End Region

#End Region
End Class
End Namespace
