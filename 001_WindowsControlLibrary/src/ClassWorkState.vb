''' <summary>一段工作状态（开始、结束的时间、位置、里程和油量），ClassWorkStateManager 读写</summary>
Public Class ClassWorkState
    Public Property Tid As String = ""
    Public Property VehicleNO As String = ""
    ''' <summary>
    ''' Each of the three dates reads Now on its own at construction, so they hold creation time,
    ''' not a real begin or end, until filled.
    ''' </summary>
    Public Property BeginDate As Date = Now
    Public Property EndDate As Date = Now
    Public Property createDate As Date = Now
    Public Property CurrentWorkState As EnumWorkState = EnumWorkState.未工作
    Public Property speed As Single
    Public Property IsPowerOn As EnumIsPowerOn = EnumIsPowerOn.熄火
    Public Property BeginLng As Double
    Public Property BeginLat As Double
    Public Property EndLng As Double
    Public Property EndLat As Double
    Public Property BeginDistance As Single
    Public Property EndDistance As Single
    Public Property BeginOil As Single
    Public Property EndOil As Single
End Class
