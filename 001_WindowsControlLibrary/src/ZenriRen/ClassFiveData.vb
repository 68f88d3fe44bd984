Namespace ZenriRen
''' <summary>五联单表头，明细在 FiveDetailDataList</summary>
Public Class ClassFiveData
    ''' <summary>
    ''' Starts at -1 until a value read from the table replaces it.
    ''' </summary>
    Public Property sn As Integer = -1 '序列号(表内自增)
    Public Property Header_Id As String = ""
    Public Property Doc_Number As String = ""
    Public Property Business_Mod As String = "" '业务模式
    Public Property Sub_Business_Mod As String = ""
    Public Property Ld_Status_Code As String = ""
    Public Property Carrier_Number As String = "" '承运商编码
    Public Property Carrier_Name As String = "" '承运商
    ''' <summary>
    ''' Every Date field defaults to Now, read separately for each field at construction. An unset
    ''' date therefore looks like the creation time rather than an empty value.
    ''' </summary>
    Public Property Load_Date As Date = Now '装车时间
    Public Property Receipt_Date As Date = Now '签收时间
    Public Property Send_Type As String = ""
    Public Property Send_Name As String = ""
    Public Property Send_Site_Name As String = ""
    Public Property Send_Address As String = ""
    Public Property Receive_Type As String = ""
    Public Property Rcv_Name As String = "" '接收方(项目名称)
    Public Property Rcv_Site_Name As String = "" '到达地点
    Public Property Rcv_Address As String = ""
    Public Property Req_Pick_Time As Date = Now '要求提货时间
    ''' <summary>
    ''' There is no initializer, so this starts at 0 days.
    ''' </summary>
    Public Property Req_Inway_Day As Integer '要求在途天数
    Public Property Driver_Name As String = ""
    Public Property Driver_Phone As String = ""
    Public Property Car_Card_Number As String = "" '车牌号
    Public Property Arrive_Date As Date = Now '到货时间
    ''' <summary>
    ''' Strings start empty rather than Nothing, so they can be joined or compared without a null
    ''' check.
    ''' </summary>
    Public Property Gps_Num As String = "" '终端号
    ''' <summary>
    ''' 出发扫描时间，InsertFiveData 以创建时间填入
    ''' </summary>
    Public Property beginDate As Date = Now
    ''' <summary>
    ''' 到达(卸货)扫描时间
    ''' </summary>
    Public Property endDate As Date = Now
    ''' <summary>
    ''' A new object starts in the Created state until other code moves it on.
    ''' </summary>
    Public Property currentState As EnumFiveDataState = EnumFiveDataState.Created
    Public Property updateDate As Date = Now
    Public Property beginImei As String = "" '出发扫描的手机
    Public Property endImei As String = "" '到达扫描的手机
    Public Property arriveAckDate As Date = Now '到货确认时间
    Public Property arriveAckImei As String = ""
    Public Property ContractNo As String = ""
    Public Property ContractInfo As String = ""
    Public Property Payer As String = ""
    Public Property SendContactInfo As String = ""
    Public Property Rcv_ContactInfo As String = ""
    Public Property Rcv_Info As String = ""
    Public Property dispatch_site As String = ""
    Public Property dispatcher_longin_name As String = ""
    Public Property dispatcher_user_name As String = ""
    ''' <summary>
    ''' Each instance gets its own new list, never Nothing and never shared, so details can be added
    ''' straight away.
    ''' </summary>
    Public Property FiveDetailDataList As New List(Of ClassFiveDetailData)
End Class
End Namespace
