''' <summary>
''' Wraps two date pickers and a preset list so that a host can choose a report time range. Picking
''' a preset turns it into a start of 00:00:01 and an end of 23:59:59 and writes them through
''' StartTime and EndTime. Each picker write lands in CheckDate. Once Load has finished, CheckDate
''' keeps the end from falling before the start, rebuilds the report strings and raises
''' MyValueChange. The isFirstLoad flag stays False until Load ends and is briefly cleared during a
''' correction, which keeps those writes from raising events.
''' </summary>
Public Class UserControlDateTimePicker
    ''' <summary>
    ''' Member order matches the combo list order, because the list is filled from GetNames and each
    ''' name is parsed back into the enum.
    ''' </summary>
    Private Enum EnumDateSelect
        今天 = 0
        昨天 = 1
        前天 = 2
        最近三天 = 3
        最近一周 = 4
        本月 = 5
        上月 = 6
    End Enum
    ''' <summary>
    ''' Raised once for each picker value change after Load, so one preset pick can raise it twice.
    ''' </summary>
    Public Event MyValueChange(ByVal sender As System.Object, ByVal e As WindowsControlLibrary.MyEventArgs)

    Private Sub UserControlDateTimePicker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call InitLoadOnDate(Me.DateTimePickerStartTime, Me.DateTimePickerEndTime)
        Me.ComboBoxList.DataSource = System.Enum.GetNames(GetType(EnumDateSelect))
        ' Set only after the pickers and combo are filled, so value changes made during setup do
        ' not reach the CheckDate body or raise events.
        isFirstLoad = True
        StartTimeString = GetReportStrings(Me.DateTimePickerStartTime, PickerState.pickStart)
        EndTimeString = GetReportStrings(Me.DateTimePickerEndTime, PickerState.pickEnd)
        ReportTotalString = "报表时间为：" + System.DateTime.Now.ToString("yyyy年MM月dd日") + "，报表数据" + StartTimeString + EndTimeString
    End Sub

    Private Sub DateTimePickerStartTime_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePickerStartTime.ValueChanged
        CheckDate(sender, e)
    End Sub

    Private Sub DateTimePickerEndTime_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePickerEndTime.ValueChanged
        CheckDate(sender, e)
    End Sub


    Private Sub CheckDate(ByVal sender As Object, ByVal e As System.EventArgs)
        If isFirstLoad = True Then
            ' A negative minute difference means the end is before the start. For example, a start
            ' of 10:00 and an end of 09:00 on the same day gives -60.
            If DateAndTime.DateDiff(DateInterval.Minute, Me.DateTimePickerStartTime.Value, Me.DateTimePickerEndTime.Value) < 0 Then
                ' Clearing the flag makes the ValueChanged fired by the next assignment skip its
                ' own correction and event.
                isFirstLoad = False
                ' In the example above, the end moves to 10:00 three days after the start.
                Me.DateTimePickerEndTime.Value = DateAndTime.DateAdd(DateInterval.Day, 3, Me.DateTimePickerStartTime.Value)
                isFirstLoad = True
            End If
            StartTimeString = GetReportStrings(Me.DateTimePickerStartTime, PickerState.pickStart)
            EndTimeString = GetReportStrings(Me.DateTimePickerEndTime, PickerState.pickEnd)
            ReportTotalString = "报表时间为：" + System.DateTime.Now.ToString("yyyy年MM月dd日") + "，报表数据" + StartTimeString + EndTimeString
            ' Carries the pickers' current values, so the event reports the range after any
            ' correction.
            Dim h As New MyEventArgs
            h.StartTime = StartTime
            h.EndTime = EndTime
            RaiseEvent MyValueChange(sender, h)
        End If
    End Sub
    Property ReportTotalString As String
    Property StartTimeString As String
    Property EndTimeString As String

    ''' <summary>
    ''' Setting this writes the picker, which fires ValueChanged and so can raise MyValueChange.
    ''' </summary>
    Property StartTime As DateTime
        Get
            Return Me.DateTimePickerStartTime.Value
        End Get
        Set(ByVal Value As DateTime)
            Me.DateTimePickerStartTime.Value = Value
        End Set
    End Property

    Property EndTime As DateTime
        Get
            Return Me.DateTimePickerEndTime.Value
        End Get
        Set(ByVal Value As DateTime)
            Me.DateTimePickerEndTime.Value = Value
        End Set
    End Property
    Dim isFirstLoad As Boolean
    Private Sub GroupBoxMain_Enter(sender As Object, e As EventArgs) Handles GroupBoxMain.Enter

    End Sub

    ''' <summary>
    ''' Start is written before end. Switching from 上月 to 今天 first puts the start after the old end,
    ''' so CheckDate pushes the end three days ahead before EndTime overwrites it.
    ''' </summary>
    Private Sub ComboBoxList_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBoxList.SelectedValueChanged
        Try
            Select Case CType([Enum].Parse(GetType(EnumDateSelect), Me.ComboBoxList.SelectedItem), EnumDateSelect)
                Case EnumDateSelect.今天
                    Me.StartTime = GetStartTime(System.DateTime.Now)
                    Me.EndTime = GetEndTime(System.DateTime.Now)
                Case EnumDateSelect.昨天
                    Dim l_datetime As DateTime = DateAndTime.DateAdd(DateInterval.Day, -1, DateTime.Now)
                    Me.StartTime = GetStartTime(l_datetime)
                    Me.EndTime = GetEndTime(l_datetime)
                Case EnumDateSelect.前天
                    Dim l_datetime As DateTime = DateAndTime.DateAdd(DateInterval.Day, -2, DateTime.Now)
                    Me.StartTime = GetStartTime(l_datetime)
                    Me.EndTime = GetEndTime(l_datetime)
                Case EnumDateSelect.最近三天
                    ' Two days back plus today makes three calendar days.
                    Dim l_datetime As DateTime = DateAndTime.DateAdd(DateInterval.Day, -2, DateTime.Now)
                    Me.StartTime = GetStartTime(l_datetime)
                    Me.EndTime = GetEndTime(System.DateTime.Now)
                Case EnumDateSelect.最近一周
                    ' Six days back plus today makes seven calendar days.
                    Dim l_datetime As DateTime = DateAndTime.DateAdd(DateInterval.Day, -6, DateTime.Now)
                    Me.StartTime = GetStartTime(l_datetime)
                    Me.EndTime = GetEndTime(System.DateTime.Now)
                Case EnumDateSelect.本月
                    Dim l_datetime_start = New System.DateTime(DateTime.Now.Year, DateTime.Now.Month, 1)
                    l_datetime_start = GetStartTime(l_datetime_start)
                    Me.StartTime = l_datetime_start
                    Me.EndTime = GetEndTime(System.DateTime.Now)
                Case EnumDateSelect.上月
                    ' DateAdd keeps the day within the previous month, so only its year and month
                    ' are used.
                    Dim l_datetime As DateTime = DateAndTime.DateAdd(DateInterval.Month, -1, DateTime.Now)
                    Dim l_datetime_start = New System.DateTime(l_datetime.Year, l_datetime.Month, 1)
                    l_datetime_start = GetStartTime(l_datetime_start)
                    Me.StartTime = l_datetime_start
                    ' DaysInMonth gives that month's last day, so the end is 23:59:59 on its final
                    ' date.
                    Me.EndTime = GetEndTime(New System.DateTime(l_datetime.Year, l_datetime.Month, System.DateTime.DaysInMonth(l_datetime.Year, l_datetime.Month)))
            End Select
        Catch ex As Exception
            ' A failed parse, such as one with no selected item, is logged and leaves the pickers
            ' unchanged.
            Console.WriteLine(ex.Message & "ComboBoxList_SelectedValueChanged")
        End Try
    End Sub

    Public Function GetStartTime(ByVal d As DateTime) As DateTime
        ' The range starts one second after midnight, not at 00:00:00.
        Return New System.DateTime(d.Year, d.Month, d.Day, 0, 0, 1)
    End Function
    Public Function GetEndTime(ByVal d As DateTime) As DateTime
        Return New System.DateTime(d.Year, d.Month, d.Day, 23, 59, 59)
    End Function
End Class
