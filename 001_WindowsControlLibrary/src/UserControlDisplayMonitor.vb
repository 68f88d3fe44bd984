''' <summary>
''' Exposes a set of on/off flags, one per checkbox on this user control, so that the host form can
''' preset which boxes are ticked and read back the user's choices. No property has a field of its
''' own: each getter and setter reads or writes its checkbox's Checked state, so the checkbox is the
''' only place the value lives. Each CheckedChanged handler pushes the box's current state back
''' through the matching property. Because that value equals what the box already holds, Checked
''' does not change and the event does not fire again. The same handler-and-property pair repeats
''' for every checkbox down to the end of the region.
''' </summary>
Public Class UserControlDisplayMonitor
#Region "显示列"

    ''' <summary>
    ''' Assigns the box's own current state back through appcolLongtitudeShow. CheckBox raises
    ''' CheckedChanged only when Checked actually changes, so this write leaves the box as it is and
    ''' the handler does not re-enter itself.
    ''' </summary>
    Private Sub CheckBoxcolLongtitude_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolLongtitude.CheckedChanged
        appcolLongtitudeShow = CheckBoxcolLongtitude.Checked

    End Sub
    ''' <summary>
    ''' The property's starting value is whatever CheckBoxcolLongtitude.Checked starts as, for
    ''' example a default set in the designer. Nothing else in this class keeps a copy of it.
    ''' </summary>
    Public Property appcolLongtitudeShow() As Boolean
        Get
            ' Reads the checkbox directly, so the control's child controls must already exist.
            ' Before they are created the box is Nothing and this read throws a
            ' NullReferenceException. The same precondition holds for every getter and setter
            ' here.
            Return CheckBoxcolLongtitude.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Setting a different value from code raises CheckBoxcolLongtitude.CheckedChanged.
            ' That runs the handler above exactly once, and its write-back matches, so the chain
            ' stops there. Setting the same value raises no event.
            CheckBoxcolLongtitude.Checked = value
        End Set
    End Property
    Private Sub CheckBoxcolLatitude_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolLatitude.CheckedChanged
        appcolLatitudeShow = CheckBoxcolLatitude.Checked

    End Sub
    Public Property appcolLatitudeShow() As Boolean
        Get
            Return CheckBoxcolLatitude.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolLatitude.Checked = value
            CheckBoxcolLatitude.Checked = value
        End Set
    End Property
    Private Sub CheckBoxcolAngle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolAngle.CheckedChanged
        appcolAngleShow = CheckBoxcolAngle.Checked

    End Sub
    Public Property appcolAngleShow() As Boolean
        Get
            Return CheckBoxcolAngle.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolAngle.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' The checkbox names in the Handles clauses mix prefixes: colX, ColX, ColumnX and none at all.
    ''' Each Handles clause must name its box exactly as the control declares it, or the code will
    ''' not compile.
    ''' </summary>
    Private Sub CheckBoxColAreaName_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColAreaName.CheckedChanged
        appColAreaNameShow = CheckBoxColAreaName.Checked

    End Sub
    Public Property appColAreaNameShow() As Boolean
        Get
            Return CheckBoxColAreaName.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColAreaName.Checked = value
        End Set
    End Property
    Private Sub CheckBoxcolInterval_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolInterval.CheckedChanged
        appcolIntervalShow = CheckBoxcolInterval.Checked

    End Sub
    Public Property appcolIntervalShow() As Boolean
        Get
            Return CheckBoxcolInterval.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolInterval.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Follows the same write-back pattern as the flags above. For example, ticking the box by hand
    ''' gives Checked = True, the handler writes True, and the property then reads True.
    ''' </summary>
    Private Sub CheckBoxcolIsValide_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolIsValide.CheckedChanged
        appcolIsValideShow = CheckBoxcolIsValide.Checked

    End Sub
    Public Property appcolIsValideShow() As Boolean
        Get
            Return CheckBoxcolIsValide.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolIsValide.Checked = value
        End Set
    End Property
    Private Sub CheckBoxcolIsOnline_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxcolIsOnline.CheckedChanged
        appcolIsOnlineShow = CheckBoxcolIsOnline.Checked

    End Sub
    Public Property appcolIsOnlineShow() As Boolean
        Get
            Return CheckBoxcolIsOnline.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxcolIsOnline.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Here both the property name and the box name use the Column prefix. Callers outside the
    ''' control bind to the property name, so that name is what must stay stable when the box is
    ''' renamed.
    ''' </summary>
    Private Sub CheckBoxColumnIsLoadOn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColumnIsLoadOn.CheckedChanged
        appColumnIsLoadOnShow = CheckBoxColumnIsLoadOn.Checked

    End Sub
    Public Property appColumnIsLoadOnShow() As Boolean
        Get
            Return CheckBoxColumnIsLoadOn.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnIsLoadOn.Checked = value
        End Set
    End Property
    Private Sub CheckBoxColumnTerminalID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColumnTerminalID.CheckedChanged
        appColumnTerminalIDShow = CheckBoxColumnTerminalID.Checked

    End Sub
    Public Property appColumnTerminalIDShow() As Boolean
        Get
            Return CheckBoxColumnTerminalID.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnTerminalID.Checked = value
        End Set
    End Property
    Private Sub CheckBoxColumnMemo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColumnMemo.CheckedChanged
        appColumnMemoShow = CheckBoxColumnMemo.Checked

    End Sub
    Public Property appColumnMemoShow() As Boolean
        Get
            Return CheckBoxColumnMemo.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColumnMemo.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named appColumnOilShow, but its box is CheckBoxColOil, so the two names do
    ''' not follow one scheme. Search by the checkbox when tracing which property a box feeds.
    ''' </summary>
    Private Sub CheckBoxColOil_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColOil.CheckedChanged
        appColumnOilShow = CheckBoxColOil.Checked

    End Sub
    Public Property appColumnOilShow() As Boolean
        Get
            Return CheckBoxColOil.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColOil.Checked = value
        End Set
    End Property

    Private Sub CheckBoxColDistance_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColDistance.CheckedChanged
        appColumnDistanceShow = CheckBoxColDistance.Checked

    End Sub
    Public Property appColumnDistanceShow() As Boolean
        Get
            Return CheckBoxColDistance.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColDistance.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as above: the box is the only store, and the handler's write-back leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub CheckBoxColTemp_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColTemp.CheckedChanged
        appColumnTempShow = CheckBoxColTemp.Checked

    End Sub
    Public Property appColumnTempShow() As Boolean
        Get
            Return CheckBoxColTemp.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColTemp.Checked = value
        End Set
    End Property
    Private Sub CheckBoxColAltitude_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColAltitude.CheckedChanged
        appColumnAltitudeShow = CheckBoxColAltitude.Checked

    End Sub
    Public Property appColumnAltitudeShow() As Boolean
        Get
            Return CheckBoxColAltitude.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColAltitude.Checked = value
        End Set
    End Property
    Private Sub CheckBoxColVol_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxColVol.CheckedChanged
        appColumnVolShow = CheckBoxColVol.Checked

    End Sub
    Public Property appColumnVolShow() As Boolean
        Get
            Return CheckBoxColVol.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxColVol.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The box name carries no Col or Column prefix, but the property still follows the
    ''' appColumn…Show form used by the flags above it.
    ''' </summary>
    Private Sub CheckBoxPresure_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxPresure.CheckedChanged
        appColumnPresureShow = CheckBoxPresure.Checked

    End Sub
    Public Property appColumnPresureShow() As Boolean
        Get
            Return CheckBoxPresure.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxPresure.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' This is the last pair in the region. A new flag is added by copying a handler and property
    ''' pair and pointing the Handles clause, getter and setter at the new checkbox.
    ''' </summary>
    Private Sub CheckBoxWeight_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxWeight.CheckedChanged
        appColumnWeightShow = CheckBoxWeight.Checked

    End Sub
    Public Property appColumnWeightShow() As Boolean
        Get
            Return CheckBoxWeight.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBoxWeight.Checked = value
        End Set
    End Property
#End Region
End Class
