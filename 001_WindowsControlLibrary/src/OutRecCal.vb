Public Class OutRecCal
    Private distanceValue As System.Single
    Property Distance() As Single
        Get
            Return distanceValue
        End Get
        Set(ByVal value As Single)
            distanceValue = value
        End Set
    End Property

    Private ptsnValue As Integer
    Property Ptsn() As Integer
        Get
            Return ptsnValue
        End Get
        Set(ByVal value As Integer)
            ptsnValue = value
        End Set
    End Property

    Private ptnameValue As String
    Property PtName() As String
        Get
            Return ptnameValue
        End Get
        Set(ByVal value As String)
            ptnameValue = value
        End Set
    End Property

    Private vsnValue As Integer
    Property Vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    ''' <summary>
    ''' pasValue is created with each OutRecCal, so reading pas gives an empty ClassZoneAlertSet
    ''' rather than Nothing until a caller replaces it.
    ''' </summary>
    Private pasValue As New ClassZoneAlertSet
    Public Property pas() As ClassZoneAlertSet
        Get
            Return pasValue
        End Get
        Set(ByVal value As ClassZoneAlertSet)
            pasValue = value
        End Set
    End Property

    Private isInLineValue As Boolean
    Public Property IsInLine() As Boolean
        Get
            Return isInLineValue
        End Get
        Set(ByVal value As Boolean)
            isInLineValue = value
        End Set
    End Property

    Private isBusStationValue As Boolean
    Public Property IsBusStation() As Boolean
        Get
            Return isBusStationValue
        End Get
        Set(ByVal value As Boolean)
            isBusStationValue = value
        End Set
    End Property

End Class

Partial Public Class ClassZoneAlertStateManager
    Private lastZoneStateHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' 添加记录 
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="zoneName"></param>
    ''' <param name="zoneState"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal tid As String, ByVal zoneName As String, ByVal zoneState As EnumZoneState)
        Try
            ' SyncLock makes the lookup and the insert one step for callers of Add, so two threads
            ' adding the same new tid cannot both see Nothing. Without it, the second
            ' Hashtable.Add would throw a duplicate-key ArgumentException.
            SyncLock (lastZoneStateHash)
                ' The table holds one ClassZoneAlertZoneStateName per tid, and that object holds
                ' one state per zone name. The Hashtable indexer returns Nothing for a missing
                ' key. A Nothing tid throws ArgumentNullException, which the Catch below logs.
                Dim item As ClassZoneAlertZoneStateName = lastZoneStateHash(tid)
                If item Is Nothing Then
                    item = New ClassZoneAlertZoneStateName
                    item.Add(tid, zoneName, zoneState)
                    lastZoneStateHash.Add(tid, item)
                Else
                    ' A known tid keeps its existing container, and the inner Add creates or
                    ' overwrites that zone's entry.
                    item.Add(tid, zoneName, zoneState)
                End If
            End SyncLock
        Catch ex As Exception
            ' Any exception is logged and swallowed, so the caller gets no sign that the record
            ' was not stored.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertStateManager_ Add")
        End Try
    End Sub

    ''' <summary>
    ''' 获取指定车辆,指定区域的状态 
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="zoneName"></param>
    ''' <param name="src"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetZoneAlertState(ByVal tid As String, ByVal zoneName As String, ByVal src As String) As ClassZoneAlertState
        Try
            ' This read takes no SyncLock and relies on the synchronized wrapper for a single
            ' indexer read.
            Dim findItem As ClassZoneAlertZoneStateName = lastZoneStateHash(tid)
            If findItem Is Nothing Then
                ' An unknown tid gives Nothing, as does an unknown zone name from the inner lookup
                ' or any exception caught below.
                Return Nothing
            Else
                Return findItem.GetZoneAlertState(zoneName)
            End If
        Catch ex As Exception
            ' src is used only here, in the log text, to show which caller made the failed lookup.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertStateManager_ GetZoneAlertState" & ex.StackTrace & " src:" & src)
        End Try
        Return Nothing
    End Function
End Class

<Serializable()> _
Public Class ClassZoneAlertZoneStateName
    ''' <summary>
    ''' This table is keyed by zone name only, so a later Add for the same zone replaces that zone's
    ''' tid, state and time.
    ''' </summary>
    Private lastZoneStateHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Sub New()
    End Sub
    Public Sub Add(ByVal tid As String, ByVal zoneName As String, ByVal zoneState As EnumZoneState)
        Try
            Dim item As ClassZoneAlertState = lastZoneStateHash(zoneName)
            If item Is Nothing Then
                item = New ClassZoneAlertState
                item.Tid = tid
                item.ZoneName = zoneName
                item.ZoneState = zoneState
                item.lastTime = Now
                lastZoneStateHash.Add(zoneName, item)
            Else
                ' The existing object is updated in place rather than replaced. Any reference
                ' already returned by GetZoneAlertState therefore sees the new state and time.
                item.lastTime = Now
                item.Tid = tid
                item.ZoneName = zoneName
                item.ZoneState = zoneState
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertZoneName_ Add")
        End Try
    End Sub
    Function GetZoneAlertState(ByVal zoneName As String) As ClassZoneAlertState
        ' A missing zone name returns Nothing. A Nothing zoneName throws here, and the manager's
        ' GetZoneAlertState catches and logs it.
        Return lastZoneStateHash(zoneName)
    End Function
End Class

<Serializable()> _
Public Class ClassZoneAlertState
    ''' <summary>
    ''' Defaults are empty strings, EnumZoneState.未知 and the construction time, so an entry made
    ''' with New alone is never Nothing in any field.
    ''' </summary>
    Public Sub New()
        Me.lastTime = Now
        Me.Tid = ""
        Me.ZoneName = ""
        Me.ZoneState = EnumZoneState.未知
    End Sub
    Public Overrides Function ToString() As String
        ' Formats as tid, zone name, enum member name and time, joined by commas. For example,
        ' "A1,Z1,未知," is followed by lastTime in the current culture's date format.
        Return String.Format("{0},{1},{2},{3}", Me.Tid, Me.ZoneName, Me.ZoneState, lastTime)
    End Function


    Private tidValue As String
    Public Property Tid() As String       'TID
        Get
            Return Me.tidValue
        End Get
        Set(ByVal value As String)
            Me.tidValue = value
        End Set
    End Property

    Private zoneNameValue As String
    Public Property ZoneName() As String '区域名称
        Get
            Return Me.zoneNameValue
        End Get
        Set(ByVal value As String)
            Me.zoneNameValue = value
        End Set
    End Property

    Private zoneStateValue As EnumZoneState
    Public Property ZoneState() As EnumZoneState  '区域状态
        Get
            Return Me.zoneStateValue
        End Get
        Set(ByVal value As EnumZoneState)
            Me.zoneStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' The initial Nothing is Date.MinValue, but the constructor overwrites it with Now.
    ''' </summary>
    Private lastTimeValue As Date = Nothing
    Public Property lastTime() As Date    '最后处理时间
        Get
            Return Me.lastTimeValue
        End Get
        Set(ByVal value As Date)
            Me.lastTimeValue = value
        End Set
    End Property
End Class

Public Class ClassTrackPlanetDataWithReport
    ''' <summary>
    ''' The report and both lists are created with the object, so the getters return non-Nothing
    ''' values unless a caller assigns Nothing.
    ''' </summary>
    Private DriveReportValue As New ClassDriveReport
    Public Property driveReport() As ClassDriveReport
        Get
            Return DriveReportValue
        End Get
        Set(ByVal value As ClassDriveReport)
            DriveReportValue = value
        End Set
    End Property

    Private accListValue As New List(Of ClassSendMsg)
    Public Property accList() As List(Of ClassSendMsg)
        Get
            Return accListValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            ' The setter swaps the whole list reference. Code still holding the old list will not
            ' see items added to the new one.
            accListValue = value
        End Set
    End Property

    Private planetDataListValue As New List(Of ClassSendMsg)
    Public Property planetDataList() As List(Of ClassSendMsg)
        Get
            Return planetDataListValue
        End Get
        Set(ByVal value As List(Of ClassSendMsg))
            planetDataListValue = value
        End Set
    End Property
End Class
