''' <summary>
''' Holds one vehicle trip record: timestamps for entering the port, weighing in and out, leaving
''' the port, and reaching and leaving the destination zone, plus route, distance, fuel, weights and
''' status. Read-only properties turn pairs of these timestamps into whole-minute durations, and
''' each one returns zero when the later timestamp comes before the earlier. Each stage timestamp
''' starts at the construction time, so the durations read zero until real times are assigned.
''' Setting departTime also overwrites lastOverDateTime, and the two text durations are rebuilt from
''' the second counts runTime and stopTime.
''' </summary>
Public Class ClassRunningRoadLog
    ''' <summary>
    ''' The starting date is the same placeholder that lastOverDateTime and arriveTime use.
    ''' </summary>
    Private _departTime As Date = New Date(2000, 1, 1)
    Private _runTimeStr As String
    Private _stopTimeStr As String
    Public Property portStatus As NetLibrary.GarroRel.EnumYktBalanceVehicleState = NetLibrary.GarroRel.EnumYktBalanceVehicleState.空闲
    Public Property isPort As Boolean
    Public Property inDepartTime As Date = Now
    Public Property wtConsignNo As String = ""
    Public ReadOnly Property portStayTime As Integer
        Get
            ' Time spent from entering to leaving the port, for example inPortTime 08:00 and
            ' outPortTime 09:10 give 70; if outPortTime is earlier than inPortTime the result is
            ' clamped to 0.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, inPortTime, outPortTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property portLoadTime As Integer
        Get
            ' Time between weighing in and weighing out.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, inWeighTime, outWeighTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property gateOutTime As Integer
        Get
            ' Time from the last weighing to leaving the port gate.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, outWeighTime, outPortTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property gateInTime As Integer
        Get
            ' Time from entering the port to weighing in; inPortTime 08:00 and inWeighTime 08:25
            ' give 25.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, inPortTime, inWeighTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property totalRunTime As Integer
        Get
            ' Covers the whole trip, from port entry to leaving the destination zone.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, inPortTime, outDstZoneTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property sRunTime As Integer
        Get
            ' Travel leg only, from leaving the port to entering the destination zone.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, outPortTime, inDstZoneTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public ReadOnly Property unloadTime As Integer
        Get
            ' Time spent inside the destination zone.
            Dim iMin As Integer = DateDiff(DateInterval.Minute, inDstZoneTime, outDstZoneTime)
            If iMin < 0 Then
                Return 0
            Else
                Return iMin
            End If
        End Get
    End Property
    Public Property outDstZoneTime As Date = Now
    Public Property inDstZoneTime As Date = Now
    Public Property outPortTime As Date = Now
    Public Property outWeighTime As Date = Now
    Public Property inWeighTime As Date = Now
    Public Property inPortTime As Date = Now
    Public Property createDate As Date = Now
    Public Property roadMap As String = ""
    Public Property roadSn As Integer = -1
    Public Property taskNo As String = ""
    Public Property sn As Integer
    Public Property roadName As String = ""
    Public Property vehicleNo As String = ""
    Public Property departTime As Date
        Get
            Return _departTime
        End Get
        Set(value As Date)
            _departTime = value
            ' Each set of departTime overwrites lastOverDateTime, so any separate lastOverDateTime
            ' value must be assigned after departTime or it is lost.
            lastOverDateTime = value
        End Set
    End Property
    Public Property lastOverDateTime As Date = New Date(2000, 1, 1)
    Public Property departZone As String = ""
    Public Property arriveTime As Date = New Date(2000, 1, 1)
    Public Property dstZone As String = ""
    Public Property distance As Long = 0
    Public Property driver As String = ""
    Public Property oilAdd As Decimal = 0
    Public Property oilSub As Decimal = 0
    Public Property runTime As Long = 0
    Public Property runTimeStr As String
        Get
            ' The text is rebuilt from the runTime seconds on every read, so change runTime to
            ' change what this returns.
            Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(runTime)
        End Get
        Set(value As String)
            _runTimeStr = value
        End Set
    End Property
    Public Property stopTimeStr As String
        Get
            ' Derived the same way from stopTime, so set stopTime rather than this text.
            Return NetLibrary.ModuleDate.ConvertSecondToHourStrChinese(stopTime)
        End Get
        Set(value As String)
            _stopTimeStr = value
        End Set
    End Property
    Public Property stopTime As Long = 0
    Public Property departWeight As Decimal = 0
    Public Property arriveWeight As Decimal = 0
    Public Property trackInfo As String = ""
    Public Property tag As String = ""
    Public Property isOver As Boolean
    Public Property runningStatus As EnumRunningRoadStatus = EnumRunningRoadStatus.未知
End Class
