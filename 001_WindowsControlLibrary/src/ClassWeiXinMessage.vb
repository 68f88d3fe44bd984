''' <summary>
''' 向微信用户发送的非结构化消息
''' </summary>
Public Class ClassWeiXinMessage
    ''' <summary>
    ''' 推送文本标题，例如医生通知或者message通知
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property memo As String = ""

    ''' <summary>
    ''' 界面显示模板
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property msgType As EnumWeiXinMessageType = EnumWeiXinMessageType.文本

    ''' <summary>
    ''' 微信中的唯一标识
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property appID As String = ""
    ''' <summary>
    ''' 响应日期时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ackDate As DateTime = Now
    Public Property acker As String = ""
    ''' <summary>
    ''' 回复内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ackContent As String = ""
    ''' <summary>
    ''' 0-未确认
    ''' 1-已确认
    ''' 2-需要再确认
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isAck As EnumWeiXinMessageIsAck = EnumWeiXinMessageIsAck.未回复
    ''' <summary>
    ''' 推送日期时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sendDate As DateTime = Now
    ''' <summary>
    ''' 该消息为文字，推送文本
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sendContent As String = ""
    ''' <summary>
    ''' 推送人
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sender As String = ""
    ''' <summary>
    ''' 消息对应的序列号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sn As Int32 = -1
    ''' <summary>
    ''' 消息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property infoType As EnumWeiXinInfoType
End Class

#Region "websevice"
''' <summary>
''' websevice数据包对象（无数据） , 基础包，不包含涵括的泛型
''' </summary>
''' <remarks></remarks>
Public Class WSPacket
    ''' <summary>
    ''' 是否压缩
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isZip As NetLibrary.ModuleEnum.EnumIsZip
    ''' <summary>
    ''' 包头名称，用于存入xml数据的名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WsHead As EnumWsPacketType = EnumWsPacketType.POI修改
    ''' <summary>
    ''' 错误代码
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorCode As EnumWsResult = EnumWsResult.服务失败
    ''' <summary>
    ''' 抛出的结果数,Object类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GResult As Object = ""
    Public Property tag As Object = ""

End Class
''' <summary>
''' websevice数据包对象，有泛型
''' </summary>
''' <remarks></remarks>
Public Class WSPacket(Of t)
    ''' <summary>
    ''' 是否压缩
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property isZip As NetLibrary.ModuleEnum.EnumIsZip
    ''' <summary>
    ''' 包头名称，用于存入xml数据的名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WsHead As EnumWsPacketType = EnumWsPacketType.POI修改
    ''' <summary>
    ''' 错误代码
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorCode As EnumWsResult = EnumWsResult.服务失败
    ''' <summary>
    ''' 抛出的结果数(泛型)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GResult As t
    Public Property tag As Object = ""

End Class
#End Region
