' Turns program models into a timed play list for one hour or one whole day of a given date.
' GenerateProgram filters the models by their date range, copies them, and stamps every copy with
' the window's start and end. It then asks GetTimeZoneList for the sorted boundary times and walks
' each span between consecutive boundaries. For each span, IsContainsPriorityProgramModel decides
' whether a 紧急 model takes the whole span or the ordinary models rotate by their stayTime seconds.
' ClassProgramPlay is the output record, one start/end/sn/priority entry per play.
Imports CommonDll
Public Class ClassProgramGenerate

    ''' <summary>
    ''' Returns the plays for the window. On any exception, including a Nothing programList, it logs
    ''' at Critical level and returns an empty list, so callers see the same result for a failure as
    ''' for nothing to play.
    ''' </summary>
    Public Function GenerateProgram(programList As List(Of ClassProgramModel), playDate As Date, hour As Integer, isHour As Boolean) As List(Of ClassProgramPlay)
        Try
            ' The window starts one second past the hour and ends at :59:59, so hour 8 gives
            ' 08:00:01–08:59:59, which is 3598 seconds. With isHour False the hour argument is
            ' ignored and the window covers 00:00:01–23:59:59.
            Dim beginTime As Date = New Date(playDate.Year, playDate.Month, playDate.Day, hour, 0, 1)
            Dim endTime As Date = New Date(playDate.Year, playDate.Month, playDate.Day, hour, 59, 59)
            If isHour = False Then
                beginTime = New Date(playDate.Year, playDate.Month, playDate.Day, 0, 0, 1)
                endTime = New Date(playDate.Year, playDate.Month, playDate.Day, 23, 59, 59)
            End If
            ' A model is kept when its end date is on or after midnight of playDate and its begin
            ' date is at or before the window end, so one ending at any time that day still
            ' qualifies. The kept models pass through DeepCopyByReflect before the loop below
            ' rewrites their fields.
            Dim pmList As List(Of ClassProgramModel) = programList.Select(Function(pm) pm).Where(Function(pm) CDate(pm.endDate) >= beginTime.Date And CDate(pm.beginDate) <= endTime).Select(Function(pm) CType(DeepCopyByReflect(pm, ""), ClassProgramModel)).ToList()
            ' Every kept model gets the same begin and end, the window's own, so its original
            ' time-of-day range is discarded and GetTimeZoneList yields just the window start and
            ' end.
            For Each pm As ClassProgramModel In pmList
                pm.beginDate = beginTime
                pm.beginTime = beginTime.ToString("HH:mm:ss")
                pm.endDate = endTime
                pm.endTime = endTime.ToString("HH:mm:ss")
            Next
            Dim timeList As List(Of Date) = GetTimeZoneList(pmList)
            ' This value is used only when the list is empty, in which case the loop never runs
            ' and the result is empty.
            Dim startTime As Date = CDate("0:0:1")
            Dim i As Integer = 0
            Dim lastTime As Date = startTime
            If timeList.Count > 0 Then
                lastTime = timeList(0)
            End If
            Dim result As New List(Of ClassProgramPlay)
            ' Each pass handles the span from lastTime to nowTime. On the first pass both equal
            ' the earliest boundary, so that pass adds nothing.
            While i < timeList.Count
                ' These Dates are parsed from "HH:mm:ss" strings and do not carry playDate's
                ' calendar day, so the plays' times are meaningful only as times of day.
                Dim nowTime As Date = timeList(i)
                ' Keeps the models active across the whole span: those begun by its start and not
                ' ended before its end.
                Dim pmList2 As List(Of ClassProgramModel) = pmList.Select(Function(cm) cm).Where(Function(cm) CDate(cm.beginTime) <= lastTime And CDate(cm.endTime) >= nowTime).ToList()
                Dim pmp As ClassProgramModel = IsContainsPriorityProgramModel(pmList2)
                ' Without a 紧急 model, the ordinary models rotate in list order. For example,
                ' stayTimes 1, 2 and 3 over 3598 seconds give a sum of 6, so js = 599 full rounds
                ' (3594 s) with 4 seconds left over.
                If pmp Is Nothing Then
                    Dim pmSumStayTime As Integer = pmList2.Select(Function(pm) pm.stayTime).Sum()
                    Dim surplusSecond As Integer = DateDiff(DateInterval.Second, lastTime, nowTime)
                    Dim tempStartTime As Date = lastTime
                    ' A zero sum, from no active model or all stayTime values at 0, leaves the
                    ' span without plays.
                    If pmSumStayTime <> 0 Then
                        Dim js As Integer = surplusSecond \ pmSumStayTime
                        ' When the span is shorter than one round, one full round is still played,
                        ' so the last plays can run past nowTime.
                        If surplusSecond <> 0 AndAlso js = 0 Then
                            js = js + 1
                        End If
                        For j As Integer = 0 To js - 1
                            For Each programModel As ClassProgramModel In pmList2
                                result.Add(New ClassProgramPlay(tempStartTime, DateAdd(DateInterval.Second, programModel.stayTime, tempStartTime), programModel.sn, programModel.Priority))
                                tempStartTime = DateAdd(DateInterval.Second, programModel.stayTime, tempStartTime)
                            Next
                        Next
                        ' The leftover is filled greedily by repeatedly taking the longest
                        ' stayTime that still fits. With 4 seconds left and stayTimes 1, 2 and 3,
                        ' it adds the 3-second model, then the 1-second one, leaving 0.
                        Dim surplus As Integer = surplusSecond - (js * pmSumStayTime)

                        If surplus > 0 Then
                            While True
                                Dim pmList3 As List(Of ClassProgramModel) = pmList2.Select(Function(pm) pm).Where(Function(pm) pm.stayTime <= surplus).OrderByDescending(Function(pm) pm.stayTime).ToList()
                                If pmList3.Count > 0 Then
                                    Dim programModel As ClassProgramModel = pmList3(0)
                                    result.Add(New ClassProgramPlay(tempStartTime, DateAdd(DateInterval.Second, programModel.stayTime, tempStartTime), programModel.sn, programModel.Priority))
                                    tempStartTime = DateAdd(DateInterval.Second, programModel.stayTime, tempStartTime)
                                    surplus = surplus - programModel.stayTime
                                Else
                                    Exit While
                                End If
                            End While
                        End If
                    End If
                ElseIf nowTime > lastTime Then
                    ' A 紧急 model covers the whole span as a single play. Only the first one found
                    ' in list order is used, and other models in the span get no plays.
                    result.Add(New ClassProgramPlay(lastTime, nowTime, pmp.sn, pmp.Priority))
                End If
                ' The next span starts where this one ended.
                lastTime = timeList(i)
                i = i + 1
            End While
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GenerateProgram")
        End Try
        Return New List(Of ClassProgramPlay)
    End Function

    ''' <summary>
    ''' Returns the first model in list order whose Priority is 紧急, or Nothing when there is none,
    ''' including for an empty list.
    ''' </summary>
    Public Function IsContainsPriorityProgramModel(pmList As List(Of ClassProgramModel)) As ClassProgramModel
        For Each pm As ClassProgramModel In pmList
            If pm.Priority = EnumProgramPriority.紧急 Then
                Return pm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects every distinct begin and end time of day, parsed with CDate from the models' time
    ''' strings, and sorts them ascending so that consecutive entries bound the spans
    ''' GenerateProgram walks. Duplicates are skipped through Contains, a linear scan, so building
    ''' the list is quadratic in the model count.
    ''' </summary>
    Public Function GetTimeZoneList(pmList As List(Of ClassProgramModel)) As List(Of Date)
        Dim result As New List(Of Date)
        For Each pm As ClassProgramModel In pmList
            If Not result.Contains(CDate(pm.beginTime)) Then
                result.Add(CDate(pm.beginTime))
            End If
            If Not result.Contains(CDate(pm.endTime)) Then
                result.Add(CDate(pm.endTime))
            End If
        Next
        result.Sort(Function(d1, d2) d1.CompareTo(d2))
        Return result
    End Function

    ''' <summary>
    ''' Builds six sample models by reusing one instance: each block sets every field and then adds
    ''' the result of DeepCopyByReflect before the next block overwrites them. The stayTime values
    ''' run from 1 to 6, and the last two models are 紧急.
    ''' </summary>
    Private Function GetVirtualProgramModelList() As List(Of ClassProgramModel)
        Dim result As New List(Of ClassProgramModel)
        Dim pm As New ClassProgramModel
        pm.beginDate = "2018-11-1"
        pm.beginTime = "8:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "1"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "15:0:0"
        pm.memo = ""
        pm.msgName = "1"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.普通
        pm.sn = 111
        pm.stayTime = 1
        result.Add(DeepCopyByReflect(pm, ""))

        pm.beginDate = "2018-11-1"
        pm.beginTime = "5:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "2"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "19:0:0"
        pm.memo = ""
        pm.msgName = "2"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.普通
        pm.sn = 112
        pm.stayTime = 2
        result.Add(DeepCopyByReflect(pm, ""))

        pm.beginDate = "2018-11-1"
        pm.beginTime = "0:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "3"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "23:0:0"
        pm.memo = ""
        pm.msgName = "3"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.普通
        pm.sn = 113
        pm.stayTime = 3
        result.Add(DeepCopyByReflect(pm, ""))

        pm.beginDate = "2018-11-1"
        pm.beginTime = "4:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "4"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "19:0:0"
        pm.memo = ""
        pm.msgName = "4"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.普通
        pm.sn = 114
        pm.stayTime = 4
        result.Add(DeepCopyByReflect(pm, ""))

        pm.beginDate = "2018-11-1"
        pm.beginTime = "11:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "5"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "11:20:0"
        pm.memo = ""
        pm.msgName = "5"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.紧急
        pm.sn = 115
        pm.stayTime = 5
        result.Add(DeepCopyByReflect(pm, ""))

        pm.beginDate = "2018-11-1"
        pm.beginTime = "13:0:5"
        pm.centersn = -1
        pm.createDate = Now
        pm.displayContent = "6"
        pm.displayType = EnumProgramDisplayType.文本
        pm.endDate = "2018-11-25"
        pm.endTime = "13:10:0"
        pm.memo = ""
        pm.msgName = "6"
        pm.msgType = EnumProgramMsgType.公众信息
        pm.Priority = EnumProgramPriority.紧急
        pm.sn = 116
        pm.stayTime = 6
        result.Add(DeepCopyByReflect(pm, ""))

        Return result
    End Function

    Public Sub Test()
    End Sub
End Class

''' <summary>
''' One scheduled play, holding the program's sn as programID, its priority, and start and end
''' times.
''' </summary>
Public Class ClassProgramPlay
    Private startTimeValue As Date
    Private endTimeValue As Date
    Private programIDValue As Integer
    Private priorityValue As EnumProgramPriority

    ''' <summary>
    ''' The arguments are stored as given, with no check that the end comes after the begin.
    ''' </summary>
    Public Sub New(beginTIme As Date, endTime As Date, programID As Integer, priority As EnumProgramPriority)
        Me.endTime = endTime
        Me.startTime = beginTIme
        Me.programID = programID
        Me.priority = priority
    End Sub
    ''' <summary>
    ''' Creates a placeholder play with both times at Now, programID -1 and 普通 priority.
    ''' </summary>
    Public Sub New()
        endTime = Now
        startTime = Now
        programID = -1
        priority = EnumProgramPriority.普通
    End Sub

    ''' <summary>
    ''' Shows the time of day only, in 24-hour HH:mm:ss, with the date part dropped. Values assigned
    ''' to this property are not stored, so the text always follows startTime.
    ''' </summary>
    Public Property startTimeTxt As String
        Get
            Return startTime.ToString("HH:mm:ss")
        End Get
        Set(value As String)

        End Set
    End Property
    Public Property endTimeTxt As String
        Get
            Return endTime.ToString("HH:mm:ss")
        End Get
        Set(value As String)

        End Set
    End Property
    Public Property startTime As Date
        Get
            Return startTimeValue
        End Get
        Set(value As Date)
            startTimeValue = value
        End Set
    End Property

    Public Property endTime As Date
        Get
            Return endTimeValue
        End Get
        Set(value As Date)
            endTimeValue = value
        End Set
    End Property

    Public Property programID As Integer
        Get
            Return programIDValue
        End Get
        Set(value As Integer)
            programIDValue = value
        End Set
    End Property

    Public Property priority As EnumProgramPriority
        Get
            Return priorityValue
        End Get
        Set(value As EnumProgramPriority)
            priorityValue = value
        End Set
    End Property
End Class
