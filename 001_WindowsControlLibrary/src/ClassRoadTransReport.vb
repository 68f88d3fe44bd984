''' <summary>
''' Splits an ordered list of road-transport points into segments and totals their distance and
''' time. FromPts finds the zone name that occurs most often among the points. It cuts the list at
''' each occurrence of that zone, adding the first and last points as cut points. Each slice goes to
''' ClassRoadTransSingleLineDaily.FromPoints, which turns every adjacent pair of points into a
''' ClassRoadTransSingleLine. Line objects hold references to the same point objects, so the point
''' at a cut ends one slice and starts the next. Distances and durations are computed on each read
''' from the points' mile readings and arrive/leave times rather than stored.
''' </summary>
Public Class ClassRoadTransReport
    Private singleLineTotalListValue As New List(Of ClassRoadTransSingleLineDaily)
    Private VehicleNoValue As String
    Private groupNameValue As String

    ''' <summary>
    ''' Pairs a zone name with the positions in the point list where that zone appears; used only to
    ''' rank zones inside FromPts.
    ''' </summary>
    Private Class ClassZoneCount
        Private zIndexListValue As New List(Of Integer)
        Private zoneNameValue As String

        Public Sub New(ByVal zn As String, ByVal idexList As List(Of Integer))
            ZoneNAme = zn
            ZIndexList = idexList
        End Sub

        Public Property ZIndexList As List(Of Integer)
            Get
                Return Me.zIndexListValue
            End Get
            Set(value As List(Of Integer))
                Me.zIndexListValue = value
            End Set
        End Property

        Public Property ZoneNAme As String
            Get
                Return Me.zoneNameValue
            End Get
            Set(value As String)
                Me.zoneNameValue = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Builds one ClassZoneCount per name, in the order of zonesNameList, scanning the whole point
    ''' list once per name, so cost grows with names times points.
    ''' </summary>
    Private Function GetZonesNameCount(ByVal zonesNameList As List(Of String), ByVal rtps As List(Of ClassRoadTransPoint)) As List(Of ClassZoneCount)
        Dim r As New List(Of ClassZoneCount)

        For Each zn In zonesNameList
            Dim idxList As List(Of Integer) = GetZoneNameCount(rtps, zn)
            Dim zc As New ClassZoneCount(zn, idxList)
            r.Add(zc)
        Next

        Return r
    End Function

    ''' <summary>
    ''' Indexes come out in ascending order because the loop runs forward; FromPts relies on that
    ''' order to cut contiguous slices.
    ''' </summary>
    Function GetZoneNameCount(ByVal rtps As List(Of ClassRoadTransPoint), ByVal zn As String) As List(Of Integer)
        Dim result As New List(Of Integer)

        For index = 0 To rtps.Count - 1
            If rtps(index).zoneName = zn Then
                result.Add(index)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Distinct zone names in first-seen order, e.g. zones A,B,A,C yield A,B,C.
    ''' </summary>
    Function GetZonesNameList(ByVal rtps As List(Of ClassRoadTransPoint)) As List(Of String)
        Dim r As New List(Of String)

        For Each rt In rtps
            If Not r.Contains(rt.zoneName) Then
                r.Add(rt.zoneName)
            End If
        Next

        Return r
    End Function

    Sub FromPts(ByVal rtps As List(Of ClassRoadTransPoint))
        ' Clearing first means a Nothing or unsplittable input leaves the report empty rather than
        ' holding the previous result.
        SingleLineTotalList.Clear()
        If rtps Is Nothing Then
            Return
        End If

        Dim zoneNameList As List(Of String) = GetZonesNameList(rtps)
        Dim zoneCounts As List(Of ClassZoneCount) = GetZonesNameCount(zoneNameList, rtps)
        ' Sorts by occurrence count, largest first, so index 0 is the most frequent zone;
        ' List.Sort is not stable, so which of two equally frequent zones wins is not fixed by
        ' first-seen order.
        zoneCounts.Sort(Function(k1 As ClassZoneCount, k2 As ClassZoneCount) k2.ZIndexList.Count.CompareTo(k1.ZIndexList.Count))
        If zoneCounts.Count = 0 Then
            Return
        End If
        Dim zoneName As String = zoneCounts(0).ZoneNAme
        Dim idxList As List(Of Integer) = zoneCounts(0).ZIndexList
        ' A zone seen only once gives no pair of cut points of its own, so the report stays empty.
        Select Case idxList.Count
            Case 0, 1
                Return
        End Select

        ' Padding with the first and last indexes makes the slices cover the whole list. Example:
        ' six points with zones A,B,A,C,A,B give A at 0,2,4; index 5 is appended, giving 0,2,4,5.
        If idxList(0) > 0 Then
            idxList.Insert(0, 0)
        End If
        If idxList(idxList.Count - 1) <> (rtps.Count - 1) Then
            idxList.Add(rtps.Count - 1)
        End If

        For i As Integer = 1 To idxList.Count - 1
            ' VB array bounds are upper indexes, so the array holds idxList(i)-idxList(i-1)+1
            ' points, both cut points included; with cuts 0,2,4,5 the slices are points 0-2, 2-4
            ' and 4-5.
            Dim ar(idxList(i) - idxList(i - 1)) As ClassRoadTransPoint
            rtps.CopyTo(idxList(i - 1), ar, 0, ar.Length)
            Dim rtsl As New ClassRoadTransSingleLineDaily
            rtsl.FromPoints(ar)
            SingleLineTotalList.Add(rtsl)
        Next i
    End Sub

    ''' <summary>
    ''' Sum over all daily segments; zero when FromPts produced none.
    ''' </summary>
    Public ReadOnly Property TotalDistance() As Double
        Get
            Dim r As Double = 0
            For Each rtsl In SingleLineTotalList
                r += rtsl.TotalDistance
            Next

            Return r
        End Get
    End Property

    Public Property SingleLineTotalList As List(Of ClassRoadTransSingleLineDaily)
        Get
            Return Me.singleLineTotalListValue
        End Get
        Set(value As List(Of ClassRoadTransSingleLineDaily))
            Me.singleLineTotalListValue = value
        End Set
    End Property

    Public Property VehicleNo As String
        Get
            Return Me.VehicleNoValue
        End Get
        Set(value As String)
            Me.VehicleNoValue = value
        End Set
    End Property

    Public Property GroupName As String
        Get
            Return Me.groupNameValue
        End Get
        Set(value As String)
            Me.groupNameValue = value
        End Set
    End Property
End Class

Public Class ClassRoadTransSingleLineDaily
    Private singleLineListValue As New List(Of ClassRoadTransSingleLine)

    ''' <summary>
    ''' N points give N-1 lines linking each point to the next; fewer than two points leave the list
    ''' empty. Neighbouring lines share the middle point object.
    ''' </summary>
    Sub FromPoints(ByVal rtps As ClassRoadTransPoint())
        SingleLineList.Clear()
        For i As Integer = 1 To rtps.Length - 1
            Dim sl As New ClassRoadTransSingleLine
            sl.BeginRegion = rtps(i - 1)
            sl.DstRegion = rtps(i)
            SingleLineList.Add(sl)
        Next i
    End Sub

    ''' <summary>
    ''' Start time of the first line, falling back to the current time when there are no lines or
    ''' the first begin point is Nothing.
    ''' </summary>
    Public ReadOnly Property CurrentDate As Date
        Get
            If SingleLineList.Count > 0 Then
                If SingleLineList(0).BeginRegion IsNot Nothing Then
                    Return SingleLineList(0).BeginRegion.ArriveTime
                Else
                    Return Now
                End If
            Else
                Return Now
            End If
        End Get
    End Property

    Public Property SingleLineList As List(Of ClassRoadTransSingleLine)
        Get
            Return Me.singleLineListValue
        End Get
        Set(value As List(Of ClassRoadTransSingleLine))
            Me.singleLineListValue = value
        End Set
    End Property

    Public ReadOnly Property TotalDistance() As Double
        Get
            Dim r As Double = 0
            For Each rtps In SingleLineList
                r += rtps.Distance
            Next

            Return r
        End Get
    End Property

    ''' <summary>
    ''' Adds up the OnlineStayTime value set on each line; nothing in this class computes it.
    ''' </summary>
    Public ReadOnly Property TotalOnlineStayTime() As Integer
        Get
            Dim r As Integer = 0
            For Each rtps In SingleLineList
                r += rtps.OnlineStayTime
            Next

            Return r
        End Get
    End Property

    ''' <summary>
    ''' Total of each line's seconds between leaving its begin point and reaching its end point.
    ''' </summary>
    Public ReadOnly Property TotalOnlineTime() As Integer
        Get
            Dim r As Integer = 0
            For Each rtps In SingleLineList
                r += rtps.OnlineTime
            Next

            Return r
        End Get
    End Property
End Class

Public Class ClassRoadTransSingleLine
    Private oilValue As Double
    Private onlineStayTimeValue As Integer
    ''' <summary>
    ''' Both endpoints start as fresh points so Distance and OnlineTime can be read before real
    ''' points are assigned.
    ''' </summary>
    Private dstRegionValue As New ClassRoadTransPoint
    Private beginRegionValue As New ClassRoadTransPoint


    Public ReadOnly Property OilPerHundred As Double
        Get
            If Distance = 0 Then
                Return 0
            End If

            ' CLng rounds to the nearest whole number, half to even, and the integer division by 1
            ' leaves it unchanged; e.g. Oil 7.5 over Distance 60 gives 12.5, returned as 12.
            Return CLng(Oil / Distance * 100) \ 1
        End Get
    End Property

    Public Property Oil As Double
        Get
            Return Me.oilValue
        End Get
        Set(value As Double)
            Me.oilValue = value
        End Set
    End Property

    Public ReadOnly Property Distance() As Double
        Get
            ' Difference of the two mile readings divided by 1000, e.g. 12000 to 15500 gives 3.5;
            ' it is negative if the end reading is lower.
            Return (DstRegion.mile - BeginRegion.mile) / 1000
        End Get
    End Property

    Public Property OnlineStayTime As Integer
        Get
            Return Me.onlineStayTimeValue
        End Get
        Set(value As Integer)
            Me.onlineStayTimeValue = value
        End Set
    End Property

    Public ReadOnly Property OnlineTime As Integer
        Get
            ' Seconds from leaving the begin point to arriving at the end point; a negative gap,
            ' such as from times out of order, is reported as 0.
            Dim r As Integer = DateDiff(DateInterval.Second, BeginRegion.LeaveTime, DstRegion.ArriveTime)
            If r < 0 Then
                Return 0
            Else
                Return r
            End If
        End Get
    End Property

    Public Property DstRegion As ClassRoadTransPoint
        Get
            Return Me.dstRegionValue
        End Get
        Set(value As ClassRoadTransPoint)
            Me.dstRegionValue = value
        End Set
    End Property

    Public Property BeginRegion As ClassRoadTransPoint
        Get
            Return Me.beginRegionValue
        End Get
        Set(value As ClassRoadTransPoint)
            Me.beginRegionValue = value
        End Set
    End Property
End Class

Public Class ClassRoadTransPoint
    Inherits ClassZoneAlertLog
    ''' <summary>
    ''' Both times default to the moment of construction, so an unset point has a StayTime near
    ''' zero.
    ''' </summary>
    Private leaveTimeValue As Date = Now
    Private arriveTimeValue As Date = Now
    Private lastIsInZoneValue As Boolean

    Public ReadOnly Property StayTime() As Double
        Get
            ' Seconds from arrival to departure; unlike OnlineTime this is not clamped and can be
            ' negative.
            Return DateDiff(DateInterval.Second, ArriveTime, LeaveTime)
        End Get
    End Property

    Public Property LeaveTime As Date
        Get
            Return Me.leaveTimeValue
        End Get
        Set(value As Date)
            Me.leaveTimeValue = value
        End Set
    End Property

    Public Property ArriveTime As Date
        Get
            Return Me.arriveTimeValue
        End Get
        Set(value As Date)
            Me.arriveTimeValue = value
        End Set
    End Property

    Public Property LastIsInZone As Boolean
        Get
            Return Me.lastIsInZoneValue
        End Get
        Set(value As Boolean)
            Me.lastIsInZoneValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the inherited log fields from an existing ClassZoneAlertLog so a log entry can serve
    ''' as a route point; the arrive, leave and LastIsInZone values are not set here.
    ''' </summary>
    Sub FromLog(ByVal al As ClassZoneAlertLog)
        With al
            AlertMsg = .AlertMsg
            Direction = .Direction
            ExtendInfo = .ExtendInfo
            gpsDate = .gpsDate
            lat = .lat
            lng = .lng
            LoadOn = .LoadOn
            Location = .Location
            lockState = .lockState
            LogSn = .LogSn
            mile = .mile
            oil = .oil
            OverSpeed = .OverSpeed
            PowerON = .PowerON
            Speed = .Speed
            SystemTime = .SystemTime
            temp = .temp
            terminalid = .terminalid
            vehicleNo = .vehicleNo
            voltage = .voltage
            VSN = .VSN
            weight = .weight
            zoneName = .zoneName
            ZoneSN = .ZoneSN
            ZoneState = .ZoneState
            ZoneStayTime = .ZoneStayTime
            ZoneTimeOutAlert = .ZoneTimeOutAlert
        End With
    End Sub
End Class
