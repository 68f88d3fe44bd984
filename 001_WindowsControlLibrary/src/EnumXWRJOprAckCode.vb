''' <summary>
''' Failure codes run implicitly from &amp;H91, so 重新连接中心 is &amp;H96.
''' </summary>
Public Enum EnumXWRJOprAckCode As Byte
    压缩报文_成功 = &H20
    明文 = &H30
    解压解密失败 = &H91
    CRC校验不通过
    数据库操作失败
    终端验证失败
    未知错误
    重新连接中心

    后面为3DES加密 = &HFF
End Enum
