' Runs an alert report in a grid. Each of the three radio buttons opens a shared selection window
' for one kind of map object, and the download button passes the chosen selection, time range and
' matching command type to a position window. Alert lists enter through AddPtAlertLog or
' AddPtAlertLogZone from any thread. Each is queued to the thread pool and then posted to the UI
' thread with BeginInvoke, where columns are built and one row is appended per alert. The grid can
' then be exported to Excel.
Imports WindowsControlLibrary

Partial Public Class FormAlertReport
    '自定义委托
    Public Delegate Sub DelegateAddPtAlertLog(ByVal baList As List(Of BasicAlert))
    ''' <summary>
    ''' Nothing means no selection yet, and in that case ButtonDownLoad_Click stops before touching
    ''' the grid.
    ''' </summary>
    Private downloadSelectedStrValue As String '下载前选中的策略
    ''' <summary>
    ''' Rows are cleared before the request is handed off, so new results start in an empty grid.
    ''' Columns are kept, so the layout from an earlier report remains. If no radio button is
    ''' checked, CmdType keeps whatever value FrmPosition already held.
    ''' </summary>
    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Try
            '下载前检查是否选择了选项
            If DownloadSelectedStr Is Nothing Then
                MsgBox("请先选择下载信息！", vbCritical + vbOKOnly, My.Settings.appTitle)
                Exit Sub
            End If

            DataGridViewReport.Rows.Clear()
            With FrmPosition
                .StartTime = UserControlDateTimePickerAlertReport.StartTime
                .EndTime = UserControlDateTimePickerAlertReport.EndTime
                .AlertReportDownloadStr = DownloadSelectedStr
                ' These three tests pair with the radio handlers below: the point, line and zone
                ' buttons select the POINT, LINE and ZONE report commands.
                If RadioButtonPtAlert.Checked = True Then .CmdType = EnumCommCmd.POINT_ALERT_REPORTH
                If RadioButtonLnAlert.Checked = True Then .CmdType = EnumCommCmd.LINE_ALERT_REPORTH
                If RadioButtonZone.Checked = True Then .CmdType = EnumCommCmd.ZONE_ALERT_REPORTH
                .Show(FrmMain)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub
    Public Property DownloadSelectedStr As String
        Get
            Return downloadSelectedStrValue
        End Get
        Set(value As String)
            downloadSelectedStrValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns at once; the rows appear later. Separate calls are queued as separate pool work
    ''' items, so their batches are not guaranteed to reach the grid in call order.
    ''' </summary>
    Public Sub AddPtAlertLog(baList As List(Of BasicAlert))
        Threading.ThreadPool.QueueUserWorkItem(AddressOf AddPtAlertLogThread, baList)
    End Sub
    ''' <summary>
    ''' On a pool thread InvokeRequired is true, so the list is wrapped as the single delegate
    ''' argument and posted to the form's thread. Called directly on the UI thread, it adds the rows
    ''' synchronously.
    ''' </summary>
    Public Sub AddPtAlertLogThread(baList As List(Of BasicAlert))
        If Me.InvokeRequired Then
            Dim d As New DelegateAddPtAlertLog(AddressOf AddPtAlertLogInvoke)
            Me.BeginInvoke(d, New Object() {baList})
        Else
            AddPtAlertLogInvoke(baList)
        End If
    End Sub
    Public Sub AddPtAlertLogInvoke(baList As List(Of BasicAlert))
        Dim fangXiang As String
        Dim powerOn As String
        Dim loadOn As String
        Try
            ' The eight columns are created only for an empty grid. If a zone report already built
            ' twelve columns, point rows fill the first eight and leave the area cells blank.
            If DataGridViewReport.Columns.Count = 0 Then
                With DataGridViewReport.Columns
                    .Add("vehicleno", "车牌号")
                    .Add("systemtime", "报警时间")
                    .Add("alertmsg", "报警内容")
                    .Add("location", "位置")
                    .Add("speed", "速度")
                    .Add("direction", "方向")
                    .Add("poweron", "点火")
                    .Add("loadon", My.Settings.appLoadOnHeader)
                End With
            End If
            ' Values are passed in column order. An exception ends the loop, but rows added before
            ' it stay in the grid.
            For Each ba As BasicAlert In baList
                With ba
                    fangXiang = GetFangXiang(.Direction)
                    powerOn = GetPowerOnStr(.PowerOn)
                    loadOn = GetLoadOnStr(.LoadOn, My.Settings.appLoadOnFalse, My.Settings.appLoadOnTrue, My.Settings.appLoadOnStop)
                    DataGridViewReport.Rows.Add(.Vno, .SystemTime, .AlertMsg, .Location, .Speed, fangXiang, powerOn, loadOn)
                End With
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddPtAlertLog")
        End Try
    End Sub
    Public Sub AddPtAlertLogZone(zoneList As List(Of ZoneAlert))
        Threading.ThreadPool.QueueUserWorkItem(AddressOf AddPtAlertLogZoneThread, zoneList)
    End Sub
    Public Delegate Sub DelegateAddPtAlertLogZone(ByVal zoneList As List(Of ZoneAlert))
    Public Sub AddPtAlertLogZoneThread(zoneList As List(Of ZoneAlert))
        If Me.InvokeRequired Then
            Dim d As New DelegateAddPtAlertLogZone(AddressOf AddPtAlertLogZoneInvoke)
            Me.BeginInvoke(d, New Object() {zoneList})
        Else
            AddPtAlertLogZoneInvoke(zoneList)
        End If
    End Sub
    Public Sub AddPtAlertLogZoneInvoke(zoneList As List(Of ZoneAlert))
        Dim fangXiang As String
        Dim powerOn As String
        Dim loadOn As String
        Dim zoneIn As String
        Dim zoneOut As String
        Dim zoneTimeOut As String
        Dim hour, minute, second As Integer
        Dim zoneStayTime As String
        Try
            ' This builds the twelve area columns whenever the grid does not already have them. The
            ' four extra area columns must stay in the same order as the values passed to Rows.Add
            ' below.
            If Not DataGridViewReport.Columns.Contains("ZoneIn") Then
                ' Clearing first removes any eight-column layout, so the four area columns always
                ' follow the eight shared ones in the order that Rows.Add expects.
                DataGridViewReport.Columns.Clear()
                With DataGridViewReport.Columns
                    .Add("vehicleno", "车牌号")
                    .Add("systemtime", "报警时间")
                    .Add("alertmsg", "报警内容")
                    .Add("location", "位置")
                    .Add("speed", "速度")
                    .Add("direction", "方向")
                    .Add("poweron", "点火")
                    ' Unlike the point report, this header is a fixed label rather than the
                    ' setting used by AddPtAlertLogInvoke.
                    .Add("loadon", "加载")
                    .Add("ZoneIn", "进区域")
                    .Add("ZoneOut", "出区域")
                    .Add("ZoneStayTime", "停留时长")
                    .Add("ZoneTimeOut", "超时")
                End With
            End If
            For Each za As ZoneAlert In zoneList
                With za
                    fangXiang = GetFangXiang(.Direction)
                    powerOn = GetPowerOnStr(.PowerOn)
                    loadOn = GetLoadOnStr(.LoadOn, My.Settings.appLoadOnFalse, My.Settings.appLoadOnTrue, My.Settings.appLoadOnStop)
                    zoneIn = GetYesNoStr(.ZoneIn)
                    zoneOut = GetYesNoStr(.ZoneOut)
                    zoneTimeOut = GetYesNoStr(.ZoneTimeOut)
                    ' Stay time is treated as whole seconds and split with integer division. For
                    ' example, 3725 gives hour 1, minute (3725-3600)\60 = 2 and second
                    ' 3725-120-3600 = 5, shown as "1时2分5秒".
                    hour = .ZoneStayTime \ 3600
                    minute = (.ZoneStayTime - hour * 3600) \ 60
                    second = .ZoneStayTime - (minute * 60) - (hour * 3600)
                    zoneStayTime = String.Format("{0}时{1}分{2}秒", hour, minute, second)
                    DataGridViewReport.Rows.Add(.Vno, .SystemTime, .AlertMsg, .Location, .Speed, fangXiang, powerOn, loadOn, zoneIn, zoneOut, zoneStayTime, zoneTimeOut)
                End With
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddPtAlertLogZoneInvoke")
        End Try
    End Sub
    Private Sub DataGridViewReport_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewReport.RowsAdded
        Try
            ' RowsAdded fires for every Rows.Add in both report methods, and e.RowIndex is the
            ' index of the first row in that insertion.
            ModulePublicFunction.DisplayDatagridViewRowHeader(DataGridViewReport, e.RowIndex)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DataGridViewReport_RowsAdded")
        End Try
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        ' This is the only handler here without a Try block, so an export failure is not logged by
        ' this form.
        WindowsControlLibrary.ModuleExcel.ExportDataGridViewToExcel(DataGridViewReport, "报警信息报表", "报警信息报表")
    End Sub

    Private Sub FormAlertReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub RadioButtonPtAlert_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPtAlert.CheckedChanged
        Try
            ' CheckedChanged also fires on the button that loses its check. The test ensures that
            ' only the newly chosen button opens the selector.
            If RadioButtonPtAlert.Checked = True Then
                With FormZoneAlertSelect
                    ' The same FormZoneAlertSelect instance is reused. Setting MyShowType before
                    ' Show tells it which object type to list for this report.
                    .MyShowType = Mapx.EnumMapxObjectType.miMark

                    .BringToFront()
                    .Show(FrmMain)
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RadioButtonPtAlert_CheckedChanged")
        End Try
    End Sub

    Private Sub RadioButtonLnAlert_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonLnAlert.CheckedChanged
        Try
            ' As with the point button, only the button that becomes checked opens the selector,
            ' here for the line object type.
            If RadioButtonLnAlert.Checked = True Then
                With FormZoneAlertSelect
                    .MyShowType = Mapx.EnumMapxObjectType.miPline
                    .BringToFront()
                    .Show(FrmMain)
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RadioButtonLnAlert_CheckedChanged")
        End Try
    End Sub

    Private Sub RadioButtonZone_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonZone.CheckedChanged
        Try
            ' Opens the selector for the region object type, which matches the ZONE_ALERT_REPORTH
            ' command chosen at download.
            If RadioButtonZone.Checked = True Then
                With FormZoneAlertSelect
                    .MyShowType = Mapx.EnumMapxObjectType.miPregion
                    .BringToFront()
                    .Show(FrmMain)
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RadioButtonZone_CheckedChanged")
        End Try
    End Sub

    Private Sub DataGridViewReport_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewReport.CellContentClick

    End Sub
End Class
