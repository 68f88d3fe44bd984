''' <summary>
''' val is always a string; vT says how to read it, e.g. EnumValueType 1 for a double. cId, sId and
''' dId are separate ids.
''' </summary>
Public Interface ISensorData
    Property batInf As String '电池信息
    Property batType As EnumAlertBatchType '电池状态
    Property unit As String '单元  V
    Property att As EnumAlertType '报警类型
    Property alt As Boolean '是否报警
    Property id As Integer
    Property dt As DateTime '时间
    Property con As String '行政区域
    Property val As String '数值
    Property vT As EnumValueType '数值数据类型
    Property cId As Integer '检测点ID
    Property sId As Integer '传感器ID
    Property dId As Integer 'DTUID
    Property src As String '数值来源平台
End Interface
