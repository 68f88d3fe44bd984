Imports WindowsControlLibrary

''' <summary>
''' The vehicle chooser of the report downloads (and of 点名): a report form sets CmdType, the
''' period and its extra parameters, then shows it; 下载 sends the command for each checked vehicle
''' to the service center. The report forms compare the rows they got with GetCheckedCount.
''' </summary>
Public Class FrmPosition

    Public Property CmdType As EnumCommCmd
    Public Property StartTime As DateTime = Today
    Public Property EndTime As DateTime = Now
    Public Property para3 As String = String.Empty
    Public Property para4 As String = String.Empty
    ''' <summary>The alert kinds chosen in FormAlertReport, sent with an alert report request.</summary>
    Public Property AlertReportDownloadStr As String = String.Empty
    ''' <summary>The alert types chosen in FormAlertTypeSelect.</summary>
    Public Property AlertSelected As String = String.Empty

    Private Sub FrmPosition_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            GroupTreeNewHash(Me.TreeViewVehicleList, Me, FrmMain.GroupManager.GroupList, FrmMain.vehiclelist)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmPosition_Load")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chooser for a report of the period the report form's picker holds: 下载 then sends
    ''' cmd for each checked vehicle.
    ''' </summary>
    Public Sub ShowReportDownload(ByVal cmd As EnumCommCmd, ByVal period As UserControlDateTimePicker)
        Me.Text = "报表数据下载"
        Me.CmdType = cmd
        Me.StartTime = period.StartTime
        Me.EndTime = period.EndTime
        Me.Show(FrmMain)
    End Sub

    Private Sub TreeViewVehicleList_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewVehicleList.AfterCheck
        ' A user's check of a group (or of 所有分组) goes down to its vehicles; the checks set here raise no more.
        If e.Action <> TreeViewAction.Unknown Then ModuleGroupTree.TreeViewAfterCheck(e.Node)
    End Sub

    ''' <summary>The vehicles checked in the tree.</summary>
    Public Function GetCheckedVehicles() As List(Of ClassVehicleInfo)
        Dim vl As New List(Of ClassVehicleInfo)
        For Each n As ClassCheckedNode In ModuleGroupTree.GetCheckedTreeNode(Me.TreeViewVehicleList, EnumCheckedNodeType.vehicle)
            Dim v As ClassVehicleInfo = GetVehicleInfoByTId(n.NodeName, FrmMain.vehiclelist)
            If v IsNot Nothing Then vl.Add(v)
        Next
        Return vl
    End Function

    ''' <summary>How many vehicles are checked: a report expects one answer for each.</summary>
    Public ReadOnly Property GetCheckedCount As Integer
        Get
            If Not Me.IsHandleCreated Then Return 0
            Return GetCheckedVehicles().Count
        End Get
    End Property

    ''' <summary>
    ''' The request text of one vehicle: its serial, the period, then the parameters that are set.
    ''' </summary>
    Public Function GetRequestStr(ByVal v As ClassVehicleInfo) As String
        Dim parts As New List(Of String) From {CStr(v.Vsn), StartTime.ToString("yyyy-MM-dd HH:mm:ss"), EndTime.ToString("yyyy-MM-dd HH:mm:ss")}
        For Each p As String In {para3, para4, AlertReportDownloadStr, AlertSelected}
            If Not String.IsNullOrEmpty(p) Then parts.Add(p)
        Next
        Return String.Join(",", parts)
    End Function

    Private Sub ButtonDownLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDownLoad.Click
        Try
            Dim vl As List(Of ClassVehicleInfo) = GetCheckedVehicles()
            If vl.Count = 0 Then
                MsgBox("请选择车辆", MsgBoxStyle.Information, GetDisplayTitle())
                Exit Sub
            End If
            For Each v As ClassVehicleInfo In vl
                FrmMain.SendMsgToComm(CmdType, EnumSubCmdType.Empty, GetRequestStr(v))
            Next
            FrmGisClientNew.CmdLogWrite(Me.Text & ":" & vl.Count)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmPosition.ButtonDownLoad_Click")
        End Try
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Me.Hide()
    End Sub

    Private Sub FrmPosition_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The report forms read the checked count after a download, so a user close only hides it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
