' Tracks vehicle zone entry and exit alerts, reports changes between them, and turns them to and
' from text. ClassZoneReportFilter walks a list of alerts in order and raises events only when the
' in/out state starts or flips. ClassZoneAlertReport holds three ClassZoneAlert instances (last
' exit, entry, exit). It derives durations from their times and nests their "*"-separated text
' inside its own "|"-separated text. Both FromStr and FromString fill the existing instance and
' return it, or Nothing on bad input, so callers must check the result.
Imports CommonDll
Imports NetLibrary

Public Class ClassZoneReportFilter

    Public Event FilterBegin(sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState)
    Public Event FilterChange(sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState)

    ''' <summary>
    ''' The list itself is passed as the sender of every event. Example: in, in, out, unknown, out
    ''' raises FilterBegin(in), nothing, FilterChange(out), nothing, then FilterBegin(out). An
    ''' exception stops the walk after logging, so later alerts get no events.
    ''' </summary>
    Public Sub BatchReport(ByVal cza As List(Of ClassZoneAlert))
        Try
            Dim i = 0
            Dim eState = EnumZoneState.未知
            While i < cza.Count
                Dim za = cza(i)
                Select Case za.ZoneAlertType
                    Case EnumZoneState.出区域
                        Select Case eState
                            Case EnumZoneState.未知
                                '第一次过滤，开始过滤
                                RaiseEvent FilterBegin(cza, cza(i), EnumZoneState.出区域)
                            Case EnumZoneState.入区域
                                '接着入区域
                                RaiseEvent FilterChange(cza, cza(i), EnumZoneState.出区域)
                            ' A repeated alert of the same type raises no event.
                            Case EnumZoneState.出区域
                        End Select
                    Case EnumZoneState.入区域
                        Select Case eState
                            Case EnumZoneState.未知
                                '第一次过滤，开始过滤
                                RaiseEvent FilterBegin(cza, cza(i), EnumZoneState.入区域)
                            Case EnumZoneState.入区域
                            Case EnumZoneState.出区域
                                '接着出区域
                                RaiseEvent FilterChange(cza, cza(i), EnumZoneState.入区域)
                        End Select
                    ' Unknown and dwell-time alerts never raise an event themselves.
                    Case EnumZoneState.未知

                End Select
                ' Unknown alerts are also stored here. The next known alert then raises
                ' FilterBegin again instead of FilterChange. A dwell-time alert leaves the state
                ' as it was, so the exit after it is still reported.
                If za.ZoneAlertType <> EnumZoneState.停留时间到 Then eState = za.ZoneAlertType
                za = Nothing
                i += 1
            End While
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchReport")
        End Try
    End Sub
End Class

Public Class ClassZoneAlertReport
    Public Property LastOutZoneAlert As New ClassZoneAlert
    Public Property OutZoneAlert As New ClassZoneAlert
    Public Property InZoneAlert As New ClassZoneAlert
    Public Property Vsn As Integer

    ''' <summary>
    ''' Seconds spent outside, from the last exit to the entry. It is 0 while either alert still has
    ''' the constructor's unknown type. Example: exit at 10:00:00 and entry at 10:05:30 gives 330.
    ''' </summary>
    Public ReadOnly Property ZoneOutTime As Long
        Get
            If InZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            If LastOutZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            Return DateDiff(DateInterval.Second, LastOutZoneAlert.SystemTime, InZoneAlert.SystemTime)
        End Get
    End Property

    Public ReadOnly Property ZoneOutTimeString As String
        Get
            Return ConvertSecondToHourStr(ZoneOutTime)
        End Get
    End Property

    Public ReadOnly Property ZoneInTimeString As String
        Get
            Return ConvertSecondToHourStr(ZoneInTime)
        End Get
    End Property


    ''' <summary>
    ''' Seconds spent inside, from entry to exit, guarded the same way as ZoneOutTime.
    ''' </summary>
    Public ReadOnly Property ZoneInTime As Long
        Get
            If OutZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            If InZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            Return DateDiff(DateInterval.Second, InZoneAlert.SystemTime, OutZoneAlert.SystemTime)
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' The order is version, last exit, entry, exit. FromStr reads the pieces back in this same
        ' order.
        Return Vsn & "|" & LastOutZoneAlert.ToString & "|" & InZoneAlert.ToString & "|" & OutZoneAlert.ToString
    End Function

    ''' <summary>
    ''' Returns Me on success. If a later part fails, the earlier fields stay overwritten even
    ''' though Nothing is returned. Pieces after the fourth are ignored.
    ''' </summary>
    Public Function FromStr(ByVal recStr As String) As ClassZoneAlertReport
        Try
            Dim strArray() = recStr.Split("|")
            If strArray.Length < 4 Then
                Return Nothing
            End If

            Dim index = 0
            ' The implicit string-to-Integer conversion throws on non-numeric text, which ends in
            ' the Catch and Nothing.
            Vsn = strArray(index)
            index += 1
            If LastOutZoneAlert.FromString(strArray(index)) Is Nothing Then Return Nothing
            index += 1
            If InZoneAlert.FromString(strArray(index)) Is Nothing Then Return Nothing
            index += 1
            If OutZoneAlert.FromString(strArray(index)) Is Nothing Then Return Nothing
            FromStr = Me
        Catch ex As Exception
            FromStr = Nothing
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertReport_FromStr")
        End Try
    End Function
End Class


Public Class ClassZoneAlert

    Public Property Vsn As Integer
    Public Property Speed As UShort
    Public Property ZoneSn As Integer
    Public Property ZoneName As String
    Public Property ZoneAlertType As EnumZoneState
    Public Property SystemTime As DateTime = Nothing

    ''' <summary>
    ''' -1 and the unknown type mark an alert that was never set. ZoneOutTime and ZoneInTime test
    ''' the type to return 0.
    ''' </summary>
    Public Sub New()
        Me.Vsn = -1
        Me.Speed = 0
        Me.SystemTime = Nothing
        Me.ZoneAlertType = EnumZoneState.未知
        Me.ZoneName = String.Empty
        Me.ZoneSn = -1
    End Sub

    Public Overrides Function ToString() As String
        ' The alert type is written as its numeric byte value so that FromString can convert it
        ' back from the digits.
        Dim te = CByte(Me.ZoneAlertType)
        Return Me.Vsn & "*" & Me.ZoneSn & "*" & Me.ZoneName & "*" & te & "*" & Me.Speed & "*" & Me.SystemTime
    End Function

    ''' <summary>
    ''' Six "*"-separated fields are read in the order ToString writes them. Each is converted
    ''' implicitly, so a bad number or date throws and returns Nothing after logging. The time is
    ''' written and parsed with the current culture's default format, so both ends must share it.
    ''' </summary>
    Public Function FromString(ByVal s As String) As ClassZoneAlert
        Try
            Dim recList = s.Split("*")
            If recList.Length < 6 Then
                Return Nothing
            End If

            Dim index = 0
            Me.Vsn = recList(index)
            index += 1
            Me.ZoneSn = recList(index)
            index += 1
            Me.ZoneName = recList(index)
            index += 1
            Me.ZoneAlertType = recList(index)
            index += 1
            Me.Speed = recList(index)
            index += 1
            Me.SystemTime = recList(index)
            FromString = Me
        Catch ex As Exception
            FromString = Nothing
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZoneAlert_FromString")
        End Try
    End Function

End Class
