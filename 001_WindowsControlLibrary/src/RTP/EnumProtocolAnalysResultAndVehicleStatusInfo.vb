Imports WindowsControlLibrary.JT808


Namespace RTP
    ''' <summary>
    ''' 协议解析结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumProtocolAnalysResult As Byte
        正常 = &H0
        长度不够
        校验错误
        解析错误
        长度错误
    End Enum

End Namespace

Namespace GBPlatform

    ''' <summary>
    ''' Each member's value is its position, counting from 0: TRANS_TYPE is 0, TSSL is 22 and DES_ST
    ''' is 29. Inserting or moving a member renumbers every member after it.
    ''' </summary>
    Public Enum EnumVehicleStatusInfo As Byte
        TRANS_TYPE                  '运输类型
        VIN                         '车辆识别号
        TRACTION                    '牵引车车牌号
        TRAILER_VIN                 '头车识别号
        VEHICLE_NATIONALITY         '车辆国别
        VEHICLE_TYPE                '车辆类型
        RTPN                        '行驶证号牌
        OWERS_NAME                  '业主名称
        OWERS_ORIG_ID               '业主身份证件/组织机构代码
        OWERS_TEL                   '业主电话
        RTOLN                       '道路运输证号牌
        VEHICLE_MODE                '车辆型号
        VEHICLE_COLOR               '车辆颜色
        VEHICLE_ORIG_ID             '车辆所有人身份证件号码/组织机构代码
        DRIVER_INFO                 '驾驶员信息
        GUARDS_INFO                 '押运员信息
        APPROVED_TONNAGE            '核准吨位
        DG_TYPE                     '危险货物类型
        CARGO_NAME                  '货物名称
        CARGO_TONNAGE               '货物吨位
        TRANSPORT_ORIGIN            '货运发站
        TRANSPORT_DES               '货运到站
        ''' <summary>
        ''' This is position 22. It must stay between TRANSPORT_DES and BUSSINESS_AREA for the later
        ''' members to keep their values.
        ''' </summary>
        TSSL
        BUSSINESS_AREA              '营业区域
        BANLINE_TYPE                '线路类别
        APPROVED_SEATS              '核准座位数
        ORIGIN                      '起点
        DESTINATION                 '终点
        DEPARTURE_ST                '发车时间
        DES_ST                      '预到达时间
    End Enum

End Namespace
