' Shows alert reports in a grid: a download click checks that a selection string was set, clears
' the grid and passes the time range, selection and report kind to FrmPosition, which is then
' shown with FrmMain as owner. Result lists arrive through AddPtAlertLog or AddPtAlertLogZone.
' Each one hops to a thread-pool thread and then back to the UI thread with BeginInvoke before the
' grid is filled. BasicAlert lists use eight columns and ZoneAlert lists use twelve, so the grid's
' layout depends on which kind filled it. The menu's save command exports the grid as it stands.
Imports CommonDll
Imports WindowsControlLibrary

Public Class FormAlertReport
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' DownloadSelectedStr must be set from outside before clicking, and only Nothing is rejected
    ''' here; any exception is logged, not shown.
    ''' </summary>
    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Try

            If DownloadSelectedStr Is Nothing Then
                MsgBox("请先选择下载信息！", MsgBoxStyle.Critical, My.Settings.appTitle)
                Exit Sub
            End If

            '从DataGridView中删除所有行，显示新下载的报表内容
            DataGridViewReport.Rows.Clear()

            ' FrmPosition gets its values before Show is called. If no radio button is checked,
            ' CmdType keeps the value FrmPosition already had, and if several are checked the last
            ' matching one wins.
            With FrmPosition
                .StartTime = UserControlDateTimePickerAlertReport.StartTime
                .EndTime = UserControlDateTimePickerAlertReport.EndTime
                .AlertReportDownloadStr = DownloadSelectedStr
                If RadioButtonPtAlert.Checked Then
                    .CmdType = WindowsControlLibrary.EnumCommCmd.frmPtAlertReport
                End If
                If RadioButtonLnAlert.Checked Then
                    .CmdType = WindowsControlLibrary.EnumCommCmd.frmLnAlertReport
                End If
                If RadioButtonZone.Checked Then
                    .CmdType = WindowsControlLibrary.EnumCommCmd.frmZoneAlertReport
                End If

                ' Passing FrmMain makes it the owner, and Show returns at once without waiting for
                ' FrmPosition to close.
                .Show(FrmMain)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDownLoad_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Backing field for DownloadSelectedStr; it stays Nothing until something outside sets it,
    ''' which blocks downloads.
    ''' </summary>
    Dim downloadSelectedStrValue As String
    Public Property DownloadSelectedStr() As String
        Get
            Return downloadSelectedStrValue
        End Get
        Set(ByVal value As String)
            downloadSelectedStrValue = value
        End Set
    End Property

    Public Delegate Sub DelegateAddPtAlertLog(ByVal baList As List(Of BasicAlert))
    ''' <summary>
    ''' Returns at once, and the list is read later on other threads, so callers must not change it
    ''' after passing it in.
    ''' </summary>
    Sub AddPtAlertLog(ByVal baList As List(Of BasicAlert))
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf AddPtAlertLogThread, baList)
    End Sub

    ''' <summary>
    ''' On the pool thread InvokeRequired is true once the form's handle exists, so BeginInvoke
    ''' queues the grid work onto the UI thread; the direct call covers the case where no
    ''' marshalling is needed.
    ''' </summary>
    Sub AddPtAlertLogThread(ByVal baList As List(Of BasicAlert))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateAddPtAlertLog(AddressOf Me.AddPtAlertLogInvoke), baList)
            Exit Sub
        Else
            AddPtAlertLogInvoke(baList)
        End If
    End Sub

    Sub AddPtAlertLogInvoke(ByVal baList As List(Of BasicAlert))

        Try
            ' The columns are built only when the grid has none, so a twelve-column zone layout is
            ' kept. The values in each row must follow this column order.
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

            ' An exception on any alert ends the loop; rows already added stay and the error goes
            ' to the log.
            For Each tmpAlert In baList
                With tmpAlert
                    Dim fangxiangStr As String
                    fangxiangStr = NetLibrary.ModuleConvert.GetFangXiang(.Direction)
                    Dim poweronStr As String
                    poweronStr = GetPowerOnStr(.PowerOn)
                    Dim loadOnStr As String
                    ' The three appLoadOn strings supply the texts that GetLoadOnStr chooses from
                    ' for the load state.
                    loadOnStr = GetLoadOnStr(.LoadOn, appLoadOnFalseStr, appLoadOnTrueStr, appLoadOnStopStr)

                    DataGridViewReport.Rows.Add(.Vno, .SystemTime, .AlertMsg, .Location, .Speed, fangxiangStr, poweronStr, loadOnStr)
                End With
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddPtAlertLog")
        End Try
    End Sub

    Public Delegate Sub DelegateAddPtAlertLogZone(ByVal zoneList As List(Of ZoneAlert))
    ''' <summary>
    ''' Zone counterpart of AddPtAlertLog, following the same path through the pool thread,
    ''' BeginInvoke and the Invoke method.
    ''' </summary>
    Sub AddPtAlertLogZone(ByVal zoneList As List(Of ZoneAlert))
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf AddPtAlertLogZoneThread, zoneList)
    End Sub

    Sub AddPtAlertLogZoneThread(ByVal zoneList As List(Of ZoneAlert))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateAddPtAlertLogZone(AddressOf Me.AddPtAlertLogZoneInvoke), zoneList)
            Exit Sub
        Else
            AddPtAlertLogZoneInvoke(zoneList)
        End If
    End Sub

    Sub AddPtAlertLogZoneInvoke(ByVal zoneList As List(Of ZoneAlert))

        Try
            ' Columns are rebuilt whenever the grid lacks the zone columns, and their
            ' order must match the twelve values passed to Rows.Add below.
            If Not DataGridViewReport.Columns.Contains("ZoneIn") Then
                With DataGridViewReport.Columns
                    ' Clearing removes an eight-column point layout before the twelve zone columns
                    ' are added.
                    .Clear()
                    .Add("vehicleno", "车牌号")
                    .Add("systemtime", "报警时间")

                    .Add("alertmsg", "报警内容")
                    .Add("location", "位置")
                    .Add("speed", "速度")
                    .Add("direction", "方向")
                    .Add("poweron", "点火")
                    ' Here the header is the fixed text 加载, not My.Settings.appLoadOnHeader as in
                    ' the point layout.
                    .Add("loadon", "加载")
                    .Add("ZoneIn", "进区域")
                    .Add("ZoneOut", "出区域")
                    .Add("ZoneStayTime", "停留时长")
                    .Add("ZoneTimeOut", "超时")
                End With
            End If

            For Each tmpZone In zoneList
                With tmpZone
                    Dim fangxiangStr As String
                    fangxiangStr = NetLibrary.ModuleConvert.GetFangXiang(.Direction)
                    Dim poweronStr As String
                    poweronStr = GetPowerOnStr(.PowerOn)
                    Dim loadOnStr As String
                    loadOnStr = GetLoadOnStr(.LoadOn, appLoadOnFalseStr, appLoadOnTrueStr, appLoadOnStopStr)
                    Dim inastr As String
                    inastr = GetYesNoStr(.ZoneIn)
                    Dim outastr As String
                    outastr = GetYesNoStr(.ZoneOut)
                    Dim timeOutstr As String
                    timeOutstr = GetYesNoStr(.ZoneTimeOut)
                    ' Splits ZoneStayTime seconds with integer division. For example, 3725 gives 1
                    ' hour, (3725-3600)\60 = 2 minutes and 3725-120-3600 = 5 seconds, shown as
                    ' 1时2分5秒.
                    Dim iHour As Integer = .ZoneStayTime \ 3600
                    Dim iMinute As Integer = (.ZoneStayTime - iHour * 3600) \ 60
                    Dim iSecond As Integer = .ZoneStayTime - iMinute * 60 - iHour * 3600
                    Dim sZhichixuStr As String = String.Format("{0}时{1}分{2}秒", iHour, iMinute, iSecond)
                    DataGridViewReport.Rows.Add(.Vno, .SystemTime, .AlertMsg, .Location, .Speed, fangxiangStr, poweronStr, loadOnStr, inastr, outastr, sZhichixuStr, timeOutstr)
                End With
            Next


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddPtAlertLogZoneInvoke")
        End Try
    End Sub

    ''' <summary>
    ''' Fires once for each Rows.Add call in this form, with e.RowIndex as the new row; that index
    ''' and the handler's name go to DisplayDatagridViewRowHeader.
    ''' </summary>
    Private Sub DataGridViewReport_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewReport.RowsAdded
        Try
            DisplayDatagridViewRowHeader(Me.DataGridViewReport, e.RowIndex, "DataGridViewReport_RowsAdded")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DataGridViewReport_RowsAdded")
        End Try
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        ' Exports whatever rows and columns the grid currently holds, with the same text for both
        ' name arguments.
        ExportDataGridViewToExcel(Me.DataGridViewReport, "报警信息报表", "报警信息报表")
    End Sub

    Private Sub FormAlertReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub DataGridViewReport_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewReport.CellContentClick

    End Sub
End Class
