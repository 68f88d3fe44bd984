Namespace ZJXL
''' <summary>
''' Holds a login reply. The manager sends result as the token value in every later request, and
''' checks status for the expired-token case.
''' </summary>
Public Class ClassLoginResult
    ''' <summary>
    ''' json原始值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property resultStr As String = ""
    Public Property status As EnumLoginResult
    Public Property result As String
    Public Overrides Function ToString() As String
        Return String.Format("登录:{0},结果:{1}", status, result)
    End Function
End Class
''' <summary>
''' 批量车辆轨迹点结果信息
''' </summary>
''' <remarks></remarks>
Public Class ClassHisTrackPositionResult
    ''' <summary>
    ''' json原始值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property resultStr As String = ""
    Public Property status As EnumLoginResult
    ''' <summary>
    ''' Starts as an empty list so that ToString can loop even when the reply JSON has no result
    ''' field.
    ''' </summary>
    Public Property result As List(Of ClassBasicPosition) = New List(Of ClassBasicPosition)
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(String.Format("定位:{0}", status))
        For Each item As ClassBasicPosition In Me.result
            sb.AppendLine(String.Format("结果:{0}", item.ToString))
        Next
        Return sb.ToString
    End Function
End Class

Public Class ClassBasicPositionResult
    ''' <summary>
    ''' json原始值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property resultStr As String = ""

    Public Property status As EnumLoginResult
    Public Property result As ClassBasicPosition
    Public Overrides Function ToString() As String
        Return String.Format("定位:{0},结果:{1}", status, result)
    End Function
End Class
''' <summary>
''' One vehicle position as sent by the service. The setters convert raw values, so each property
''' must be given the service's raw number, never an already converted one.
''' </summary>
Public Class ClassBasicPosition
    ''' <summary>
    ''' 基础构造
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Captured when the object is built, and read only by the utc setter.
    ''' </summary>
    Dim localTimeZone As TimeZoneInfo = TimeZoneInfo.Local
    ''' <summary>
    ''' HGT 海拔
    ''' </summary>
    ''' <remarks></remarks>
    Public Property hgt As Integer

    Public Property Vno As String = ""
    ''' <summary>
    ''' 方向
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property agl As UInt16
        Get
            ' agl has no field of its own: _drc is the backing field of the drc auto-property, so
            ' agl and drc read and write the same value. For example, JSON agl 236 also makes drc
            ' 236. Reading .Value throws if drc was set to Nothing.
            Return _drc.Value
        End Get
        Set(ByVal value As UInt16)
            _drc = value
        End Set
    End Property

    Public Property lat As Decimal
        Get
            Return _lat
        End Get
        Set(ByVal value As Decimal)
            ' Raw units are 1/600000 of a degree, so 18000000 becomes 30. Assigning the getter's
            ' value back would divide a second time.
            _lat = value / 600000
        End Set
    End Property
    Private _lat As Decimal
    Public Property lon As Decimal
        Get
            Return _lon
        End Get
        Set(ByVal value As Decimal)
            _lon = value / 600000
        End Set
    End Property
    Private _lon As Decimal
    ''' <summary>
    ''' 地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property adr As String = ""
    ''' <summary>
    ''' 时间 UTC(协调世界时）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property utc As String
        Set(ByVal value As String)
            If IsNumeric(value) Then
                ' The numeric value is taken as a millisecond count and shifted by the standard
                ' local offset before conversion. At UTC+8, for example, 28800000 ms are added.
                ' BaseUtcOffset ignores daylight saving. Any non-numeric input, including empty
                ' text, stores an empty string.
                _utc = CStr(CommonDll.ModulePublic.GetDateFromUtcMs(CLng(CDbl(value) + localTimeZone.BaseUtcOffset.TotalSeconds * 1000)))
            Else
                _utc = ""
            End If
        End Set
        Get
            Return _utc
        End Get
    End Property
    Private _utc As String = ""
    ''' <summary>
    ''' 速度 千米 /小时
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property spd As Decimal? = 0
    ''' <summary>
    ''' 方向
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property drc As UInt16? = 0
    ''' <summary>
    ''' 静止时间自定义，设备上报时，如果静止或继续行驶，则报值，为秒
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property bst As Int32? = 0
    ''' <summary>
    ''' 报警码自定义
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property alc As Int32? = 0
    ''' <summary>
    ''' 事件码自定义，每秒上传是，发生计入某个区域，则对涉及的区域报涉入事件，到达区域内，报到达事件
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property est As Int32? = 0

    Public Overrides Function ToString() As String
        Return String.Format("adr:{0}, alc:{1}, bst:{2}, drc:{3}, est:{4}, lat:{5}, lon:{6}, spd:{7}, utc:{8},hgt:{9},Vno:{10},agl:{11}", _
              adr, alc, bst, drc, est, lat, lon, spd, utc, hgt, Vno, agl)
    End Function

End Class
End Namespace
