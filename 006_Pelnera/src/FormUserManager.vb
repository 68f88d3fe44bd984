Imports WindowsControlLibrary

''' <summary>
''' The users of the center with their vehicles. Opening it asks the service center for the list
''' ("cmduvlist"); FrmMain fills FrmMain.UvManager from the reply, calling DisplayProcess,
''' StartTimer, UpdateUserManager and StopTimer, and clears it on a new login (ClearList).
''' </summary>
Public Class FormUserManager
    Private Delegate Sub DelegateUpdate()
    Private Delegate Sub DelegateDisplay(ByVal s As String)
    ''' <summary>
    ''' Counts TimerProcess ticks since the last StartTimer; the status line shows it as seconds.
    ''' </summary>
    Private waitSeconds As Integer = 0

    Private Sub FormUserManager_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        With Me.DataGridViewUser.Columns
            ' Guards against adding the six columns a second time.
            If .Count = 0 Then
                .Add("ColumnUserName", "用户名")
                .Add("ColumnCenterSN", "中心号")
                .Add("ColumnContactUser", "联系人")
                .Add("ColumnPhone", "电话")
                .Add("ColumnEndDate", "到期日期")
                .Add("ColumnVehicleCount", "车辆数")
            End If
        End With
        ' Shows what UvManager already holds before asking for the list; FrmMain calls
        ' UpdateUserManager again when the reply is in.
        UpdateUserManager()
        FrmMain.SendMsgToComm("cmduvlist", "")
    End Sub

    Public Sub ClearList()
        If Me.InvokeRequired Then
            ' ClearList, StartTimer, StopTimer and UpdateUserManager share DelegateUpdate because
            ' none takes an argument; each re-queues itself on the UI thread and returns.
            Me.BeginInvoke(New DelegateUpdate(AddressOf ClearList))
            Exit Sub
        End If
        Me.DataGridViewUser.Rows.Clear()
    End Sub

    Public Sub DisplayProcess(ByVal s As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateDisplay(AddressOf DisplayProcess), New Object() {s})
            Exit Sub
        End If
        Me.ToolStripStatusLabel1.Text = s
    End Sub

    Public Sub StartTimer()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateUpdate(AddressOf StartTimer))
            Exit Sub
        End If
        ' Reset here so each download counts from 1, e.g. three ticks later the label reads
        ' 正在下载数据...3秒.
        waitSeconds = 0
        Me.TimerProcess.Start()
    End Sub

    Public Sub StopTimer()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateUpdate(AddressOf StopTimer))
            Exit Sub
        End If
        ' Stopping leaves the last count in the label until DisplayProcess writes over it.
        Me.TimerProcess.Stop()
    End Sub

    ''' <summary>Shows the users FrmMain.UvManager holds, one row each.</summary>
    Public Sub UpdateUserManager()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateUpdate(AddressOf UpdateUserManager))
            Exit Sub
        End If
        Try
            ' Rows are cleared before the column check, so without columns the grid is only
            ' emptied.
            Me.DataGridViewUser.Rows.Clear()
            If Me.DataGridViewUser.Columns.Count = 0 Then Exit Sub
            For Each uv As ClassUserVehicle In FrmMain.UvManager.UvList
                ' A user without UserInfo gets no row; a missing vehicle list counts as 0
                ' vehicles.
                If uv.UserInfo Is Nothing Then Continue For
                With uv.UserInfo
                    Me.DataGridViewUser.Rows.Add(.UserName, .CenterSN, .ContactUser, .Phone, .EndDate, If(uv.VehicleInfoList Is Nothing, 0, uv.VehicleInfoList.Count))
                End With
            Next
        Catch ex As Exception
            ' Errors are only logged, so rows added before the failure stay shown.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateUserManager")
        End Try
    End Sub

    Private Sub TimerProcess_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerProcess.Tick
        waitSeconds += 1
        Me.ToolStripStatusLabel1.Text = String.Format("正在下载数据...{0}秒", waitSeconds)
    End Sub
End Class
