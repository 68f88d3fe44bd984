Namespace ZenriRen
''' <summary>
''' 在途报表: one row of the on-the-way report, an order line with where its vehicle is and how its
''' transport went.
''' </summary>
Public Class ClassZenriRenOnlineReport
    ''' <summary>
    ''' There is no initializer, so rowIndex and Load_Amount start at 0.
    ''' </summary>
    Public Property rowIndex As Integer
    Public Property Doc_number As String = ""
    Public Property Rcv_Name As String = "" '项目名称
    Public Property area As String = "" '片区
    Public Property blade_model As String = ""
    Public Property machine_model As String = ""
    ''' <summary>
    ''' Starts as 未定义 until a category is assigned.
    ''' </summary>
    Public Property category_type As EnumZenriRenCategory_Type = EnumZenriRenCategory_Type.未定义
    Public Property Batch_Number As String = ""
    Public Property Serial_Number As String = ""
    Public Property item_desc As String = ""
    Public Property Load_Amount As Integer
    Public Property Carrier_Name As String = ""
    Public Property Car_Card_Number As String = ""
    Public Property Driver_Phone As String = ""
    ''' <summary>
    ''' Date fields default to Now at construction, so an unset time reads as the moment the row was
    ''' built.
    ''' </summary>
    Public Property Load_Date As Date = Now
    Public Property Req_Pick_Time As Date = Now
    Public Property beginDate As Date = Now
    Public Property Arrive_Date As Date = Now
    Public Property Arrive_Address As String = ""
    Public Property Rcv_Address As String = ""
    Public Property gpsDate As Date = Now '最后定位时间
    Public Property gpsAddr As String = "" '最后定位地址
    ''' <summary>
    ''' A new row counts as normal, and because is_solve has no initializer, it also counts as
    ''' unsolved.
    ''' </summary>
    Public Property is_Normal As Boolean = True
    Public Property abnormal_explain As String = "" '异常说明
    Public Property is_solve As Boolean
    Public Property measure_plan As String = "" '处理措施
    ''' <summary>
    ''' Held as text, unlike act_arrival_time and act_discharge_time, which are Dates.
    ''' </summary>
    Public Property act_on_way_time As String = "" '实际在途时间
    Public Property act_arrival_time As Date = Now '实际到达时间
    Public Property act_discharge_time As Date = Now '实际卸货时间
    ''' <summary>
    ''' press_time is also free text, and nothing here checks its format.
    ''' </summary>
    Public Property press_time As String = "" '压车时间
    Public Property dischargeMan As String = "" '卸货人
    Public Property memo As String = ""
End Class
End Namespace
