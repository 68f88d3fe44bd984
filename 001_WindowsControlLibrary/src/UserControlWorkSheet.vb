' Edits worksheets for eight work days, each a series of points shown one day at a time in a
' read-only grid. The constructor builds the day objects, fills the editor combo boxes and grid
' columns, and shows day 0. Picking a day refills the grid and records SelectedWorkDay.
' ButtonUpdateData builds one point from the editors, stores it in the chosen day and rewrites its
' grid row. The SetWorkDayData overloads load days from outside, the radio buttons choose SetMode,
' and SyncWithServer hands the sync button click to the host.
Imports CommonDll
Imports NetLibrary.NetLibrary
Public Class UserControlWorkSheet
    ''' <summary>
    ''' Dim workDay(7) gives eight slots, 0 through 7, and slot i must hold the day whose
    ''' WorkDayIndex is i + 1, because SetWorkDayData(single day) finds its slot by WorkDayIndex -
    ''' 1.
    ''' </summary>
    Dim workDay(7) As TerminalWorkSheet.ClassTerminalWorkSheet
    Sub New()
        InitializeComponent()
        For i = 0 To workDay.Length - 1
            workDay(i) = New TerminalWorkSheet.ClassTerminalWorkSheet
            workDay(i).WorkDayIndex = i + 1
        Next
        ' Offers point indices 0 to 71; ButtonUpdateData uses the chosen index directly as a grid
        ' row number, so that row must already exist for the shown day.
        For i = 0 To 71
            ComboBoxWorkDayPoint.Items.Add(i)
        Next
        ComboBoxWorkDayPoint.SelectedIndex = 0
        With ComboBoxIsWorkSheetEnabled
            .DataSource = System.Enum.GetNames(GetType(TerminalWorkSheet.EnumIsWorkSheetEnabled))
            .SelectedIndex = 0
        End With
        With ComboBoxGpsWorkState
            .DataSource = System.Enum.GetNames(GetType(TerminalWorkSheet.EnumGpsWorkStateForWorkSheet))
            .SelectedIndex = 0
        End With
        With ComboBoxPowerOffMod
            .DataSource = System.Enum.GetNames(GetType(TerminalWorkSheet.EnumPowerOffForWorkSheet))
            .SelectedIndex = 0
        End With

        ' Builds 72 start times 20 minutes apart, covering 1440 minutes: 00:00, 00:20, 00:40,
        ' 01:00 and so on up to 23:40. The one second in date1 is dropped by the HH:mm format.
        Dim allStr(71) As String
        Dim date1 As Date = New Date(Now().Year, Now.Month, Now.Day, 0, 0, 1)
        For i = 0 To 71
            allStr(i) = date1.ToString("HH:mm")
            date1 = DateAdd(DateInterval.Minute, 20, date1)
        Next
        With ComboBoxStartTime
            .DataSource = allStr
            .SelectedIndex = 0
        End With

        ' The column order here must match the order of values passed to Rows.Add and SetValues
        ' elsewhere in this class, since those calls fill cells by position.
        With DataGridViewWorkSheetList
            .Columns.Clear()
            .Columns.Add(GetDataCol("sn", "序号", 70))
            .Columns.Add(GetDataCol("IsWorkSheetValid", "有效性", 80))
            .Columns.Add(GetDataCol("StartTime", "开机时间", 100))
            .Columns.Add(GetDataCol("GpsWorkState", "GPS工作状态", 120))
            .Columns.Add(GetDataCol("PowerOffMod", "关机触发条件", 130))
            .Columns.Add(GetDataCol("WorkTime", "运行时间", 100))

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ReadOnly = True
        End With

        ' Shows day 0 at start; later days are shown through ComboBoxWorkDay's
        ' SelectedIndexChanged handler.
        BatchFillDataGridView(0)
    End Sub

    ''' <summary>
    ''' Columns are not sortable, so row i stays the point with index i, which ButtonUpdateData and
    ''' SetWorkDayData rely on when they write rows by number.
    ''' </summary>
    Function GetDataCol(name As String, header As String, width As Integer) As DataGridViewColumn
        Dim r As New DataGridViewTextBoxColumn
        With r
            .Name = name
            .Width = width
            .HeaderText = header
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        Return r
    End Function

    ''' <summary>
    ''' SelectedWorkDay is 1-based: combo index 2 gives day 3.
    ''' </summary>
    Private Sub ComboBoxWorkDay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxWorkDay.SelectedIndexChanged
        BatchFillDataGridView(ComboBoxWorkDay.SelectedIndex)
        SelectedWorkDay = ComboBoxWorkDay.SelectedIndex + 1
    End Sub

    ''' <summary>
    ''' Clears the grid and adds one row per point of the given day, with the loop counter as the
    ''' serial number. An exception is logged, not rethrown, so the grid can be left partly filled.
    ''' </summary>
    Sub BatchFillDataGridView(index As Integer)
        Try
            DataGridViewWorkSheetList.Rows.Clear()
            Dim i = 0
            If workDay(index) IsNot Nothing Then
                While i < workDay(index).workSheetPoint.Length
                    With workDay(index).workSheetPoint(i)
                        DataGridViewWorkSheetList.Rows.Add(i, .workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(.StartTime), .workProperty.GpsWorkState, .workProperty.PowerOffMod, .WorkTime)
                    End With
                    i += 1
                End While
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchFillDataGridView")
        End Try

    End Sub

    ''' <summary>
    ''' 将0800转换为08:00
    ''' </summary>
    Function ConvertStartTimeToDG(s As String) As String
        ' Mid is 1-based: "1740" gives "17" and "40", so the result is "17:40".
        Return Mid(s, 1, 2) & ":" & Mid(s, 3, 2)
    End Function

    ''' <summary>
    ''' Reverses ConvertStartTimeToDG: "08:00" becomes "0800".
    ''' </summary>
    Function ConvertStartTimeToClass(s As String) As String
        Return s.Replace(":", "")
    End Function

    ''' <summary>
    ''' Enum.Parse reads back the names that Enum.GetNames put in the combo boxes, so each selected
    ''' item names a member. The edited point then goes into the day's data and into the existing
    ''' grid row for that index.
    ''' </summary>
    Private Sub ButtonUpdateData_Click(sender As Object, e As EventArgs) Handles ButtonUpdateData.Click
        Try
            Dim workDayIndex As Integer = ComboBoxWorkDay.SelectedIndex
            Dim workDayPointIndex As Integer = ComboBoxWorkDayPoint.SelectedIndex
            Dim workDayPoint As New TerminalWorkSheet.ClassTerminalWorkSheetPoint
            Dim pro As New TerminalWorkSheet.ClassTerminalWorkSheetProperty
            pro.GpsWorkState = CType([Enum].Parse(GetType(TerminalWorkSheet.EnumGpsWorkStateForWorkSheet), CStr(ComboBoxGpsWorkState.SelectedItem)), TerminalWorkSheet.EnumGpsWorkStateForWorkSheet)
            pro.IsWorkSheetEnabled = CType([Enum].Parse(GetType(TerminalWorkSheet.EnumIsWorkSheetEnabled), CStr(ComboBoxIsWorkSheetEnabled.SelectedItem)), TerminalWorkSheet.EnumIsWorkSheetEnabled)
            pro.PowerOffMod = CType([Enum].Parse(GetType(TerminalWorkSheet.EnumPowerOffForWorkSheet), CStr(ComboBoxPowerOffMod.SelectedItem)), TerminalWorkSheet.EnumPowerOffForWorkSheet)

            Dim workTime As UShort
            ' A blank entry or one above 65535 fails TryParse, so the method exits before anything
            ' is stored or shown.
            If Not UShort.TryParse(MaskedTextBoxWorkTime.Text, workTime) Then
                MessageBox.Show("运行时间必须为0到65535之间的整数")
                Exit Sub
            End If
            With workDayPoint
                .StartTime = ComboBoxStartTime.SelectedItem.ToString.Replace(":", "")
                .workProperty = pro
                ' The mask allows up to 99999, but WorkTime holds only 0 to 65535. A larger or
                ' blank value is refused above with a message, so the point is neither stored nor shown.
                .WorkTime = workTime
                .PointIndex = workDayPointIndex
            End With
            ' The grid row below is written from the local point, not read back from the stored
            ' day.
            workDay(workDayIndex).UpdateData(workDayPoint, workDayPointIndex)
            With workDayPoint
                DataGridViewWorkSheetList.Rows(workDayPointIndex).SetValues({workDayPointIndex, .workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(.StartTime), .workProperty.GpsWorkState, .workProperty.PowerOffMod, .WorkTime})
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonUpdateData_Click")
        End Try
    End Sub

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Returns the control's own array, not a copy, so the caller's changes to its elements reach
    ''' this control's data.
    ''' </summary>
    Function GetWorkDayData() As TerminalWorkSheet.ClassTerminalWorkSheet()
        Return workDay
    End Function

    ''' <summary>
    ''' Only swaps the array; the grid keeps the old rows until a day is chosen again.
    ''' </summary>
    Sub SetWorkDayData(value As TerminalWorkSheet.ClassTerminalWorkSheet())
        workDay = value
    End Sub

    ''' <summary>
    ''' Stores the day in slot WorkDayIndex - 1, selects that day in the combo, loads the editors
    ''' from point 0, and then rewrites grid rows 0 up to the point count. Those rows must already
    ''' exist. A WorkDayIndex outside 1 to 8 throws here and is only logged.
    ''' </summary>
    Sub SetWorkDayData(value As TerminalWorkSheet.ClassTerminalWorkSheet)
        Try
            workDay(value.WorkDayIndex - 1) = value
            ComboBoxWorkDay.SelectedIndex = value.WorkDayIndex - 1
            ComboBoxWorkDayPoint.SelectedIndex = 0
            ComboBoxGpsWorkState.SelectedItem = [Enum].GetName(GetType(TerminalWorkSheet.EnumGpsWorkStateForWorkSheet), value.workSheetPoint(0).workProperty.GpsWorkState)
            ComboBoxIsWorkSheetEnabled.SelectedItem = [Enum].GetName(GetType(TerminalWorkSheet.EnumIsWorkSheetEnabled), value.workSheetPoint(0).workProperty.IsWorkSheetEnabled)
            ComboBoxPowerOffMod.SelectedItem = [Enum].GetName(GetType(TerminalWorkSheet.EnumPowerOffForWorkSheet), value.workSheetPoint(0).workProperty.PowerOffMod)
            ComboBoxStartTime.SelectedItem = ConvertStartTimeToDG(value.workSheetPoint(0).StartTime)
            ' WorkTime is a UShort and is turned into text by implicit conversion.
            MaskedTextBoxWorkTime.Text = value.workSheetPoint(0).WorkTime
            Dim i = 0
            While i < value.workSheetPoint.Length
                With value.workSheetPoint(i)
                    DataGridViewWorkSheetList.Rows(i).SetValues({i, .workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(.StartTime), .workProperty.GpsWorkState, .workProperty.PowerOffMod, .WorkTime})
                End With
                i += 1
            End While
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetWorkDayData")
        End Try


    End Sub

    ''' <summary>
    ''' The sender passed on is the clicked button, not this control.
    ''' </summary>
    Public Event SyncWithServer(ByVal sender As Object)
    Private Sub ButtonSyncWithServer_Click(sender As Object, e As EventArgs) Handles ButtonSyncWithServer.Click
        RaiseEvent SyncWithServer(sender)
    End Sub

    ''' <summary>
    ''' Changed only by the three radio button handlers below; nothing else in this class reads it.
    ''' </summary>
    Dim setModeValue As EnumCmdCorrectTimeMode2
    Public Property SetMode As EnumCmdCorrectTimeMode2
        Get
            Return setModeValue
        End Get
        Set(value As EnumCmdCorrectTimeMode2)
            setModeValue = value
        End Set
    End Property
    Dim selectedWorkDayValue As Integer
    Public Property SelectedWorkDay As Integer
        Get
            Return selectedWorkDayValue
        End Get
        Set(value As Integer)
            selectedWorkDayValue = value
        End Set
    End Property
    ''' <summary>
    ''' CheckedChanged fires on both the button that is checked and the one that is unchecked; only
    ''' the checked one sets SetMode, so the newly chosen mode wins.
    ''' </summary>
    Private Sub RadioButtonQuery_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonQuery.CheckedChanged
        If RadioButtonQuery.Checked = True Then
            SetMode = EnumCmdCorrectTimeMode2.查询设置
        End If
    End Sub

    Private Sub RadioButtonSet_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSet.CheckedChanged
        If RadioButtonSet.Checked = True Then
            SetMode = EnumCmdCorrectTimeMode2.设置8种类型工作日的工作时间点
        End If
    End Sub

    Private Sub RadioButtonClear_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonClear.CheckedChanged
        If RadioButtonClear.Checked = True Then
            SetMode = EnumCmdCorrectTimeMode2.清除某类型工作日工作时间点
        End If
    End Sub


End Class
