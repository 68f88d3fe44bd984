''' <summary>历史线路（表 historyRoadInfo 的一行），ClassHistoryRoadInfoManager 读写</summary>
Public Class ClassHistoryRoadInfo
    Public Property sn As Integer
    ''' <summary>
    ''' Text properties default to an empty string, so a new row has no Nothing text fields before
    ''' it is filled.
    ''' </summary>
    Public Property terminalid As String = ""
    Public Property vehicleno As String = ""
    Public Property roadName As String = ""
    Public Property departure As String = ""
    Public Property destination As String = ""
    ''' <summary>里程</summary>
    Public Property distance As Double
    ''' <summary>时长（秒）</summary>
    Public Property duration As Integer
    ''' <summary>
    ''' startDate, endDate and createDate each default to Now, taken when the instance is
    ''' constructed, so an unfilled row carries its creation time rather than Date's minimum value.
    ''' </summary>
    Public Property startDate As Date = Now
    Public Property endDate As Date = Now
    Public Property createDate As Date = Now
    ''' <summary>线路点</summary>
    Public Property roadPoints As Byte() = {}
    Public Property goods_name As String = ""
    Public Property goods_description As String = ""
    Public Property details As String = ""
    Public Property category_type As Integer
    Public Property isBest As Boolean
    Public Property send_Company As String = ""
    ''' <summary>计价里程</summary>
    Public Property distanceInPrice As Double
    ''' <summary>计价金额</summary>
    Public Property set_Price As Decimal
End Class
