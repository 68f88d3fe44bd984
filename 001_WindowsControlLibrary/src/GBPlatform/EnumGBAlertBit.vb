Namespace GBPlatform
''' <summary>
''' Members are bit positions, not masks. Test a flag by shifting 1 left by the member's value; for
''' example, 碰撞报警 = 29 gives &amp;H20000000. 保留 = 12 stands for the whole reserved range 12 to 17.
''' The explicit 18 on 当天累计驾驶超时 keeps it and every later member on its own bit, up to 保留2 = 31.
''' Removing that 18 would move them down to 13 onward.
''' </summary>
Public Enum EnumGBAlertBit
    '- BIT 0   1    紧急报警，触动报警开关后触发              0  否  1  是  
    '- BIT 1   1    超速报警                                  0  否  1  是  
    '- BIT 2   1    疲劳驾驶                                  0  否  1  是  
    '- BIT 3   1    预警                                      0  否  1  是  
    '- BIT 4   1    GNSS 模块发生故障                         0  否  1  是  
    '- BIT 5   1    GNSS 天线未接或被剪断                     0  否  1  是  
    '- BIT 6   1    GNSS 天线短路                             0  否  1  是  
    '- BIT 7   1    终端主电源欠压                            0  否  1  是  
    '- BIT 8   1    终端主电源掉电                            0  否  1  是  
    '- BIT 9   1    终端LCD 或显示器故障                      0  否  1  是  
    '- BIT 10  1    TTS 模块故障                              0  否  1  是  
    '- BIT 11  1    摄像头故障                                0  否  1  是  
    '- BTI 12~17    保留                                                                      
    '- BIT 18  1    当天累计驾驶超时                          0  否  1  是  
    '- BIT 19  1    超时停车                                  0  否  1  是  
    '- BIT 20  1    进出区域                                  0  否  1  是 
    '- BIT 21  1    进出路线                                  0  否  1  是
    '- BIT 22  1    路段行驶时间不足或过长                    0  否  1  是 
    '- BIT 23  1    路线偏离报警                              0  否  1  是 
    '- BIT 24  1    车辆VSS故障                               0  否  1  是  
    '- BIT 25  1    车辆油量异常                              0  否  1  是  
    '- BIT 26  1    车辆被盗（通过车辆防盗器）                0  否  1  是  
    '- BIT 27  1    车辆非法点火                              0  否  1  是  
    '- BIT 28  1    车辆非法位移                              0  否  1  是  
    '- BIT 29  1    碰撞报警                                  0  否  1  是  
    '- BIT 30  1    侧翻报警                                  0  否  1  是   
    '- BIT 31  1    保留                                                                      
    紧急报警
    超速报警
    疲劳驾驶
    预警
    ''' <summary>
    ''' This is 4, matching BIT 4 in the table above.
    ''' </summary>
    GNSS模块发生故障
    GNSS天线未接或被剪断
    GNSS天线短路
    终端主电源欠压
    终端主电源掉电
    终端LCD或显示器故障
    TTS模块故障
    摄像头故障
    保留
    当天累计驾驶超时 = 18  '  18  2015-11-14 16:30:32
    超时停车  '  19  2015-11-14 16:30:32
    进出区域  '  20  2015-11-14 16:30:32
    进出路线  '  21  2015-11-14 16:30:32
    路段行驶时间不足或过长  '  22  2015-11-14 16:30:32
    路线偏离报警  '  23  2015-11-14 16:30:32
    车辆VSS故障  '  24  2015-11-14 16:30:32
    车辆油量异常  '  25  2015-11-14 16:30:32
    车辆被盗  '  26  2015-11-14 16:30:32
    车辆非法点火  '  27  2015-11-14 16:30:32
    车辆非法位移  '  28  2015-11-14 16:30:32
    碰撞报警  '  29  2015-11-14 16:30:32
    侧翻报警  '  30  2015-11-14 16:30:32
    保留2  '  31  2015-11-14 16:30:32
End Enum
End Namespace
