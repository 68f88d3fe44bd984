' Carries the totals for one work state of one vehicle: oil, distance, work time and power flag,
' together with the interval rows behind them. Nothing here computes the totals; callers fill the
' fields in and read them back.
Imports CommonDll
Public Class ClassWorkStateReport
    Private IsPowerOnValue As EnumIsPowerOn
    Private totalOilValue As Decimal
    Private totalDistanceValue As Decimal
    Private CurrentWorkStateValue As EnumCarRunState
    Private totalWorkTimeValue As Long
    ''' <summary>
    ''' Each new instance starts as 怠速 with power 关闭, zero totals and an empty vehicle number,
    ''' whatever state the caller means it for.
    ''' </summary>
    Public Sub New()
        CurrentWorkState = EnumCarRunState.怠速
        IsPowerOn = EnumIsPowerOn.关闭
        totalDistance = 0
        totalOil = 0
        totalWorkTime = 0
        vehicleNo = ""
    End Sub

    Public Property IsPowerOn() As EnumIsPowerOn
        Get
            Return IsPowerOnValue
        End Get
        Set(ByVal value As EnumIsPowerOn)
            IsPowerOnValue = value
        End Set
    End Property

    Public Property totalOil() As Decimal
        Get
            Return totalOilValue
        End Get
        Set(ByVal value As Decimal)
            totalOilValue = value
        End Set
    End Property

    Public Property totalDistance() As Decimal
        Get
            Return totalDistanceValue
        End Get
        Set(ByVal value As Decimal)
            totalDistanceValue = value
        End Set
    End Property

    Public Property CurrentWorkState() As EnumCarRunState
        Get
            Return CurrentWorkStateValue
        End Get
        Set(ByVal value As EnumCarRunState)
            CurrentWorkStateValue = value
        End Set
    End Property

    Public Property totalWorkTime() As Long
        Get
            Return totalWorkTimeValue
        End Get
        Set(ByVal value As Long)
            totalWorkTimeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so callers can Add to it at once. The setter
    ''' can still replace it with Nothing.
    ''' </summary>
    Private workStateListValue As New List(Of ClassWorkState)
    Public Property workStateList() As List(Of ClassWorkState)
        Get
            Return workStateListValue
        End Get
        Set(ByVal value As List(Of ClassWorkState))
            workStateListValue = value
        End Set
    End Property

    Private vehicleNoValue As String
    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property
End Class
