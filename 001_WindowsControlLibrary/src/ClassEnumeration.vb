''' <summary>
''' Values count from 0, so 无评价 is 0 and 投诉 is 4.
''' </summary>
Public Enum EnumPingJiaQi As Byte
    无评价
    满意
    一般
    不满意
    投诉

End Enum

''' <summary>
''' 字符串 is 0, and the hex formats are 1 to 3.
''' </summary>
Public Enum EnumTransDataFormat As Byte
    ''' <summary>
    ''' 不用格式,直接按 string 传输
    ''' </summary>
    ''' <remarks></remarks>
    字符串

    ''' <summary>
    ''' 采用空格分隔的16进制数
    ''' </summary>
    ''' <remarks></remarks>
    空格分隔HEX

    ''' <summary>
    ''' 采用15 36 这种方式代表0x15,0x36
    ''' </summary>
    ''' <remarks></remarks>
    无分隔HEX

    横线分隔HEX

    Nomal = 横线分隔HEX
    JT808 = 空格分隔HEX
    NJGB = 无分隔HEX
    文本 = 字符串
End Enum
