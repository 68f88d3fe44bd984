''' <summary>
''' Holds eight integer counters, one per label alert kind, with no logic beyond get and set.
''' AlertMsgList owns one instance and raises seven of these counters with +=. It passes that same
''' object in its TerminalAlert event, so every handler reads, and can alter, the live totals.
''' </summary>
Public Class ClassAlertCounter
    ''' <summary>
    ''' Every counter starts at 0 and moves only when a caller changes it. Under VB's default
    ''' overflow checking, adding past 2,147,483,647 throws OverflowException.
    ''' </summary>
    Private LabelCutOffCountValue As Integer
    Public Property LabelCutOffCount() As Integer
        Get
            Return Me.LabelCutOffCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelCutOffCountValue = value
        End Set
    End Property
    Private LabelLongTimeStopCountValue As Integer
    Public Property LabelLongTimeStopCount() As Integer
        Get
            Return Me.LabelLongTimeStopCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelLongTimeStopCountValue = value
        End Set
    End Property
    ''' <summary>
    ''' AlertMsgList.Add has no alarm case that increments this counter, so it changes only when
    ''' some other caller sets it.
    ''' </summary>
    Private LabelLowSpeedCountValue As Integer
    Public Property LabelLowSpeedCount() As Integer
        Get
            Return Me.LabelLowSpeedCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelLowSpeedCountValue = value
        End Set
    End Property
    Private LabelOverSpeedCountValue As Integer
    Public Property LabelOverSpeedCount() As Integer
        Get
            Return Me.LabelOverSpeedCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelOverSpeedCountValue = value
        End Set
    End Property
    Private LabelPathAwayCountValue As Integer
    Public Property LabelPathAwayCount() As Integer
        Get
            Return Me.LabelPathAwayCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelPathAwayCountValue = value
        End Set
    End Property
    Private LabelPilaojiashiCountValue As Integer
    ''' <summary>
    ''' AlertMsgList increments this one for the 疲劳驾驶报警 alarm type.
    ''' </summary>
    Public Property LabelPilaojiashiCount() As Integer
        Get
            Return Me.LabelPilaojiashiCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelPilaojiashiCountValue = value
        End Set
    End Property
    Private LabelZoneInCountValue As Integer
    Public Property LabelZoneInCount() As Integer
        Get
            Return Me.LabelZoneInCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelZoneInCountValue = value
        End Set
    End Property
    Private LabelZoneOutCountValue As Integer
    Public Property LabelZoneOutCount() As Integer
        Get
            Return Me.LabelZoneOutCountValue
        End Get
        Set(ByVal value As Integer)
            Me.LabelZoneOutCountValue = value
        End Set
    End Property
End Class
