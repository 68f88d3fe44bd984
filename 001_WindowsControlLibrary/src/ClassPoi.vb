''' <summary>
''' POI信息
''' </summary>
Public Class ClassPOI
    Public Property memo As String = ""
    ''' <summary>
    ''' Now is read when each instance is constructed, so createDate holds the construction time
    ''' unless a caller overwrites it.
    ''' </summary>
    Public Property createDate As Date = Now

    Public Property id As Integer = 0
    Public Property poiName As String = ""
    ''' <summary>
    ''' A new POI defaults to the 地铁 member of EnumPoiType rather than to an unset value.
    ''' </summary>
    Public Property poiType As EnumPoiType = EnumPoiType.地铁
    Public Property address As String = ""

    Public Property lng As Decimal = 0
    Public Property lat As Decimal = 0
    Public Property tel As String = ""


    Public Property privince As String = ""
    Public Property cityCode As String = ""
    Public Property cityName As String = ""
    Public Property adCode As String = ""
    Public Property adName As String = ""
    Public Property naviPoiId As String = ""
    Public Property businessArea As String = ""

    Public Property picUrl1 As String = ""
    Public Property picUrl2 As String = ""
    Public Property picUrl3 As String = ""
    Public Property picUrl4 As String = ""

    Public Property isIT As Boolean = False

    Public Property terminalID As String = ""

    ''' <summary>
    ''' Has no initializer, so it starts at the Decimal default of 0.
    ''' </summary>
    Public Property distance As Decimal
End Class
