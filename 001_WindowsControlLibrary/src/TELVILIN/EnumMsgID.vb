' After 订单请求下发 at 1, the order messages count up implicitly to 5.
Namespace TELVILIN
Public Enum EnumMsgID As Integer
    心跳消息 = &H19810803
    登陆请求 = &HD00001
    登陆回应 = &HD00002
    订单请求下发 = &H1

    有车订单响应

    无车抢答
    乘客取消订单
    出租车取消订单
End Enum
End Namespace
