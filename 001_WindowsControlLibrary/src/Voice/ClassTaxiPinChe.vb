' Holds one terminal's record for the PinChe tables kept by ClassTaxiPinCheManager: its zone,
' person count, latest coordinates, and the times its mode began and was last updated.
Namespace Voice
Public Class ClassTaxiPinChe
    Private latValue As Decimal
    Private lngValue As Decimal
    Private personCountValue As Integer
    Private endTimeValue As Date
    Private beginTimeValue As Date
    Private zoneIndexValue As Integer
    Private terminalIDValue As String

    ''' <summary>
    ''' Both times start at construction time, so a new record spans zero duration. zoneIndex -1 is
    ''' the same value the zone manager returns for a terminal outside every zone.
    ''' </summary>
    Public Sub New()
        Me.beginTime = Now
        Me.endTime = Now
        Me.personCount = 0
        Me.terminalID = ""
        Me.zoneIndex = -1
    End Sub

    ''' <summary>
    ''' Produces a log line listing terminal, zone, time span, person count and coordinates, in that
    ''' order.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return String.Format("终端:{0}在区域{1}从{2}到{3}拼车，人数为{4},lng:{5},lat:{6}", Me.terminalID, Me.zoneIndex, Me.beginTime, Me.endTime, Me.personCount, Me.lng, Me.lat)
    End Function

    '最新的坐标点
    Public Property lat() As Decimal
        Get
            Return Me.latValue
        End Get
        Set(ByVal Value As Decimal)
            Me.latValue = Value
        End Set
    End Property


    '最新的坐标点
    Public Property lng() As Decimal
        Get
            Return Me.lngValue
        End Get
        Set(ByVal Value As Decimal)
            Me.lngValue = Value
        End Set
    End Property

    '当前人数
    Public Property personCount() As Integer
        Get
            Return Me.personCountValue
        End Get
        Set(ByVal Value As Integer)
            Me.personCountValue = Value
        End Set
    End Property

    '更新时间
    Public Property endTime() As Date
        Get
            Return Me.endTimeValue
        End Get
        Set(ByVal Value As Date)
            Me.endTimeValue = Value
        End Set
    End Property

    '拼车的开始时间,判定拼车的期限
    Public Property beginTime() As Date
        Get
            Return Me.beginTimeValue
        End Get
        Set(ByVal Value As Date)
            Me.beginTimeValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Key into the manager's zone table; UpdatePersonCount refuses to create a record when this
    ''' would be -1.
    ''' </summary>
    Public Property zoneIndex() As Integer
        Get
            Return Me.zoneIndexValue
        End Get
        Set(ByVal Value As Integer)
            Me.zoneIndexValue = Value
        End Set
    End Property

    Public Property terminalID() As String
        Get
            Return Me.terminalIDValue
        End Get
        Set(ByVal Value As String)
            Me.terminalIDValue = Value
        End Set
    End Property
End Class
End Namespace
