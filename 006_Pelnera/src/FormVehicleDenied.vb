' Maintains a list of denied vehicles stored on a remote service, using a grid and a small editor
' of plate, date range and reason. Every server call posts the center number and a JSON payload to
' a serverUrl endpoint through one shared mvcCall, and checks the returned WeixinOpenResult.
' QueryDeniedVehicleList fills the deniedVehicleList cache, and GetDeniedVehicle reads that cache
' to decide whether Add, Modify or Delete may proceed. Add and Modify are two-click buttons: the
' first click unlocks the editor and locks the other buttons, and the second click validates,
' sends the request and refreshes the grid.
Imports WindowsControlLibrary
Imports CommonDll

Public Class FormVehicleDenied
    Dim comboVehicleList As List(Of ClassVehicleInfo)
    ''' <summary>
    ''' One call object serves the query, add, modify and delete requests. Each response is read as
    ''' a WeixinOpenResult, whose ErrorCode is zero on success and whose GResult carries the payload
    ''' or the error text.
    ''' </summary>
    Dim mvcCall As New NetLibrary.ClassMVCCall(Of WeixinOpenResult)(isWriteLog, "", Nothing, "")
    Dim jsHelper As New ClassJSONHelper

    ''' <summary>
    ''' Backs YDataGridViewList. Its column names also serve as keys for the grid columns and for
    ''' the DataRow fields in QueryDeniedVehicle and the cell-click handler, so a rename must be
    ''' made in all of these places.
    ''' </summary>
    Dim dgvDeniedDatatable As New DataTable
    ''' <summary>
    ''' Holds the records from the last successful query and is the only source GetDeniedVehicle
    ''' searches. Load does not fill it, so before the first query every lookup returns Nothing:
    ''' Delete reports no such vehicle, Modify refuses, and Add goes ahead.
    ''' </summary>
    Dim deniedVehicleList As New List(Of ClassVehicleDenied)

    Private Sub FormVehicleDenied_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        InitLogDataTable()
        ' Turns the global vehicle hashtable into a list and sorts it by VehicleNO with
        ' String.CompareTo. This gives the combo box a stable, alphabetical order for its
        ' suggestions.
        comboVehicleList = ModuleGroupTree.ConvertHashtableToList(vehiclelist)
        comboVehicleList.Sort(Function(infoA As ClassVehicleInfo, infoB As ClassVehicleInfo) infoA.VehicleNO.CompareTo(infoB.VehicleNO))

        With ComboBoxVehicleNo
            .Items.Clear()
            .DataSource = comboVehicleList
            .DisplayMember = "VehicleNO"
            .Refresh()
            ' With ListItems as the source, SuggestAppend completes typed text from the bound
            ' VehicleNO items. Typed text that matches no item is still kept in Text, which is the
            ' value the buttons read.
            .AutoCompleteSource = AutoCompleteSource.ListItems
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
        End With

        ' The editor stays read-only until Add or Modify is clicked. EnableControl changes only
        ' the three input controls, and each caller sets the button states itself.
        EnableControl(False)
    End Sub

    Public Sub EnableControl(ByVal b As Boolean)
        TextBoxDenyReason.Enabled = b
        ComboBoxVehicleNo.Enabled = b
        UserControlDateTimePicker1.Enabled = b
    End Sub

    Public Sub InitLogDataTable()
        With dgvDeniedDatatable
            ' Clear removes rows only, so the Columns.Add calls that follow would throw on
            ' duplicate names if this method ran twice on the same table. Here it runs only from
            ' Load.
            .Clear()
            .Columns.Add(NewDataTableCol("序号", "序号", 20, False))
            .Columns.Add(NewDataTableCol("禁用车辆", "禁用车辆", 20, False))
            .Columns.Add(NewDataTableCol("开始日期", "开始日期", 40, False))
            .Columns.Add(NewDataTableCol("结束日期", "结束日期", 40, False))
            .Columns.Add(NewDataTableCol("创建日期", "创建日期", 40, False))
            .Columns.Add(NewDataTableCol("操作人", "操作人", 40, False))
            .Columns.Add(NewDataTableCol("禁用原因", "禁用原因", 40, False))
        End With
        With YDataGridViewList
            ' Clearing DataSource before assigning it again makes the grid rebind and generate its
            ' columns. The width settings below depend on that, because the columns exist only
            ' after binding.
            .DataSource = Nothing
            .DataSource = dgvDeniedDatatable
            .Columns("序号").Width = 80
            .Columns("创建日期").Width = 120
            .Columns("禁用车辆").Width = 100
            .Columns("开始日期").Width = 120
            .Columns("结束日期").Width = 120
            .Columns("操作人").Width = 120
            .Columns("禁用原因").Width = 300
        End With

    End Sub

    Private Sub YDataGridViewList_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles YDataGridViewList.CellContentClick
        Try
            ' A RowIndex or ColumnIndex of -1 means a header cell was clicked, and there is no
            ' record to load.
            If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Return
            Dim dgr As DataGridViewRow
            dgr = YDataGridViewList.Rows.Item(e.RowIndex)
            If dgr Is Nothing Then Return
            ' Copies the clicked record into the editor so that Modify or Delete can then act on
            ' it. The cell values are Objects converted implicitly, and any conversion error is
            ' shown in the message box below.
            ComboBoxVehicleNo.Text = dgr.Cells("禁用车辆").Value
            With UserControlDateTimePicker1
                .StartTime = dgr.Cells("开始日期").Value
                .EndTime = dgr.Cells("结束日期").Value
            End With
            TextBoxDenyReason.Text = dgr.Cells("禁用原因").Value
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub YnButtonDelete_Click(sender As System.Object, e As System.EventArgs) Handles YnButtonDelete.Click
        Try
            ' Delete finds its record only by the trimmed plate text, so a plate typed by hand
            ' works as well as one picked from the grid.
            Dim vno As String = Trim(ComboBoxVehicleNo.Text)
            Dim vDenied As ClassVehicleDenied = GetDeniedVehicle(vno)
            If vDenied Is Nothing Then
                MsgBox("无此禁用车辆")
                Return
            End If

            Dim sUrl As String = String.Format("{0}/ws/wxopen/VehicleDeniedDelete", serverUrl)
            Dim pstrs As New List(Of KeyValuePair(Of String, String))
            Dim p1 As KeyValuePair(Of String, String)
            p1 = New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
            pstrs.Add(p1)

            Dim p2 As KeyValuePair(Of String, String)
            ' The whole cached record, including its sn, is serialized and sent rather than the
            ' plate alone.
            p2 = New KeyValuePair(Of String, String)("vehicleDeniedJson", jsHelper.JsSerialize(Of ClassVehicleDenied)(vDenied))
            pstrs.Add(p2)

            Dim iscontinue As Boolean = False
            Dim bz As String = ""
            Dim o As WeixinOpenResult = mvcCall.GetMvcCallData(sUrl, pstrs, iscontinue, bz)
            ' When there is no response, the method returns before QueryDeniedVehicle, so the grid
            ' is not refreshed. Both a success and a nonzero ErrorCode fall through to the refresh
            ' at the end.
            If o Is Nothing Then
                MsgBox("服务失败", MsgBoxStyle.Critical)
                Return
            End If
            If o.ErrorCode <> 0 Then
                MsgBox("删除失败" & o.GResult, MsgBoxStyle.Critical)
            Else
                MsgBox("删除成功")
            End If

            QueryDeniedVehicle()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Searches the cache in order and returns the first record whose vehicleNo equals vno under
    ''' the = operator, or Nothing for an empty cache or no match. If two cached records share a
    ''' plate, only the first can ever be returned.
    ''' </summary>
    Public Function GetDeniedVehicle(ByVal vno As String) As ClassVehicleDenied
        For Each v As ClassVehicleDenied In deniedVehicleList
            If v.vehicleNo = vno Then Return v
        Next
        Return Nothing
    End Function

    Private Sub YnButtonQuery_Click(sender As System.Object, e As System.EventArgs) Handles YnButtonQuery.Click
        Try
            ' Locks the editor again, since a query replaces the data it might have been showing.
            EnableControl(False)
            QueryDeniedVehicle()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub QueryDeniedVehicle()
        Try
            ' Calling this first matters, because a successful fetch replaces deniedVehicleList,
            ' which the loop below reads. When the fetch fails, the grid is rebuilt from the
            ' previous cache, so its content does not change.
            Dim vds As List(Of ClassVehicleDenied) = QueryDeniedVehicleList()
            With dgvDeniedDatatable
                ' Rows.Clear keeps the columns built by InitLogDataTable, so only the data is
                ' replaced.
                .Rows.Clear()
                For Each vd As ClassVehicleDenied In deniedVehicleList
                    Dim dr As DataRow
                    dr = .NewRow
                    dr("序号") = vd.sn
                    dr("禁用车辆") = vd.vehicleNo
                    dr("创建日期") = vd.createDate
                    dr("开始日期") = vd.beginDate
                    dr("结束日期") = vd.endDate
                    dr("操作人") = vd.oprUser
                    dr("禁用原因") = vd.denyReason
                    .Rows.Add(dr)
                Next
            End With
            ' This assignment is skipped when vds is Nothing, so the previous list stays.
            If vds IsNot Nothing Then FormTaxiCall.vehicleDeniedList = vds
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Function QueryDeniedVehicleList() As List(Of ClassVehicleDenied)
        Try
            Dim sUrl As String = String.Format("{0}/ws/wxopen/VehicleDeniedQuery", serverUrl)
            Dim pstrs As New List(Of KeyValuePair(Of String, String))
            Dim p1 As KeyValuePair(Of String, String)
            p1 = New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
            pstrs.Add(p1)
            Dim p2 As KeyValuePair(Of String, String)
            ' The query always sends an empty vehicleNo, and the result replaces the whole cache.
            p2 = New KeyValuePair(Of String, String)("vehicleNo", "")
            pstrs.Add(p2)

            Dim iscontinue As Boolean = False
            Dim bz As String = ""
            Dim o As WeixinOpenResult = mvcCall.GetMvcCallData(sUrl, pstrs, iscontinue, bz)
            If o Is Nothing Then
                MsgBox("服务失败", MsgBoxStyle.Critical)
                Return Nothing
            End If
            ' Every failure path shows a message and returns Nothing. Callers read Nothing as
            ' "keep the previous data", as QueryDeniedVehicle does before it publishes to
            ' FormTaxiCall.
            If o.ErrorCode <> 0 Then
                MsgBox("查询失败" & o.GResult, MsgBoxStyle.Critical)
                Return Nothing
            End If

            Dim vehiclelist As New List(Of ClassVehicleDenied)
            ' The JSON in GResult is decoded by JsonDeserializerUzip, and the list it returns
            ' replaces the empty list created on the line above.
            vehiclelist = jsHelper.JsonDeserializerUzip(Of List(Of ClassVehicleDenied))(o.GResult)
            deniedVehicleList = vehiclelist
            Return vehiclelist

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Return Nothing
    End Function

    Private Sub YnButtonAdd_Click(sender As System.Object, e As System.EventArgs) Handles YnButtonAdd.Click
        Try
            ' On the first click the button only switches to "确定" and locks Delete, Query and
            ' Modify. The code below runs on the second click.
            If YnButtonAdd.Text = "添加" Then
                YnButtonAdd.Text = "确定"
                EnableControl(True)
                YnButtonDelete.Enabled = False
                YnButtonQuery.Enabled = False
                YnButtonModify.Enabled = False
                Return
            End If

            Dim vno As String = Trim(ComboBoxVehicleNo.Text)
            Dim denyreason As String = Trim(TextBoxDenyReason.Text)
            ' The plate is checked after trimming, and the form stays in confirm mode when it
            ' fails. For example, " AB12 " trims to 4 characters, so it is rejected while the
            ' button still reads "确定".
            If vno.Length < 5 Then
                MsgBox("车牌号长度过短", MsgBoxStyle.Critical)
                Return
            End If
            Dim VDenied As ClassVehicleDenied = GetDeniedVehicle(vno)
            ' A plate already in the cache cancels the add, and the buttons return to their idle
            ' state.
            If VDenied IsNot Nothing Then
                MsgBox(String.Concat(vno, "已禁用"))
                YnButtonAdd.Text = "添加"
                EnableControl(False)
                YnButtonDelete.Enabled = True
                YnButtonQuery.Enabled = True
                YnButtonModify.Enabled = True
                Return
            End If
            VDenied = New ClassVehicleDenied
            With VDenied
                .beginDate = UserControlDateTimePicker1.StartTime
                .endDate = UserControlDateTimePicker1.EndTime
                .createDate = Now
                .denyReason = Trim(TextBoxDenyReason.Text)
                .oprUser = UserInfo.CenterSN
                ' A new record is sent with sn -1, while Modify sends the sn held in the cache.
                ' createDate is set from the local clock, and oprUser is set to the center number.
                .sn = -1
                .vehicleNo = vno
            End With

            ' The buttons are restored before the network call, so the form leaves confirm mode
            ' even if the request fails.
            YnButtonAdd.Text = "添加"
            EnableControl(False)
            YnButtonDelete.Enabled = True
            YnButtonQuery.Enabled = True
            YnButtonModify.Enabled = True

            Try
                Dim sUrl As String = String.Format("{0}/ws/wxopen/VehicleDeniedAdd", serverUrl)
                Dim pstrs As New List(Of KeyValuePair(Of String, String))
                Dim p1 As KeyValuePair(Of String, String)
                p1 = New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
                pstrs.Add(p1)
                Dim p2 As KeyValuePair(Of String, String)
                p2 = New KeyValuePair(Of String, String)("vehicleDeniedJson", jsHelper.JsSerialize(Of ClassVehicleDenied)(VDenied))
                pstrs.Add(p2)

                Dim iscontinue As Boolean = False
                Dim bz As String = ""
                Dim o As WeixinOpenResult = mvcCall.GetMvcCallData(sUrl, pstrs, iscontinue, bz)
                If o Is Nothing Then
                    MsgBox("服务失败", MsgBoxStyle.Critical)
                    Return
                End If
                ' A nonzero ErrorCode only shows GResult as the error text. The refresh still runs
                ' afterwards. A missing response, however, returns before the refresh.
                If o.ErrorCode <> 0 Then
                    MsgBox("创建失败" & o.GResult, MsgBoxStyle.Critical)
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

            QueryDeniedVehicle()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub YnButtonModify_Click(sender As System.Object, e As System.EventArgs) Handles YnButtonModify.Click
        Try
            ' This uses the same two-click pattern as Add. On the first click, Add, Delete and
            ' Query are locked instead.
            If YnButtonModify.Text = "修改" Then
                YnButtonModify.Text = "确定"
                EnableControl(True)
                YnButtonDelete.Enabled = False
                YnButtonAdd.Enabled = False
                YnButtonQuery.Enabled = False
                Return
            End If

            Dim vno As String = Trim(ComboBoxVehicleNo.Text)
            Dim denyreason As String = Trim(TextBoxDenyReason.Text)
            If vno.Length < 5 Then
                MsgBox("车牌号长度过短", MsgBoxStyle.Critical)
                Return
            End If
            Dim VDenied As ClassVehicleDenied = GetDeniedVehicle(vno)
            ' Modify needs an existing cached record, so it cannot create a record. Without one it
            ' resets the buttons and stops.
            If VDenied Is Nothing Then
                MsgBox(String.Concat(vno, "未禁用，不可以修改"))
                YnButtonModify.Text = "修改"
                EnableControl(False)
                YnButtonDelete.Enabled = True
                YnButtonQuery.Enabled = True
                YnButtonAdd.Enabled = True
                Return
            End If
            ' VDenied is the object stored in deniedVehicleList, so these assignments change the
            ' cache at once, even if the server later rejects the change. The sn is kept, and
            ' createDate is reset to Now.
            With VDenied
                .beginDate = UserControlDateTimePicker1.StartTime
                .endDate = UserControlDateTimePicker1.EndTime
                .createDate = Now
                .denyReason = Trim(TextBoxDenyReason.Text)
                .oprUser = UserInfo.CenterSN
                .vehicleNo = vno
            End With

            YnButtonModify.Text = "修改"
            EnableControl(False)
            YnButtonDelete.Enabled = True
            YnButtonQuery.Enabled = True
            YnButtonAdd.Enabled = True

            Try
                Dim sUrl As String = String.Format("{0}/ws/wxopen/VehicleDeniedModify", serverUrl)
                Dim pstrs As New List(Of KeyValuePair(Of String, String))
                Dim p1 As KeyValuePair(Of String, String)
                p1 = New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN)
                pstrs.Add(p1)

                Dim p2 As KeyValuePair(Of String, String)
                p2 = New KeyValuePair(Of String, String)("vehicleDeniedJson", jsHelper.JsSerialize(Of ClassVehicleDenied)(VDenied))
                pstrs.Add(p2)

                Dim iscontinue As Boolean = False
                Dim bz As String = ""
                Dim o As WeixinOpenResult = mvcCall.GetMvcCallData(sUrl, pstrs, iscontinue, bz)
                If o Is Nothing Then
                    MsgBox("服务失败", MsgBoxStyle.Critical)
                    Return
                End If
                If o.ErrorCode <> 0 Then
                    MsgBox("修改失败" & o.GResult, MsgBoxStyle.Critical)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

            ' Reloading from the server brings the cache and the grid back in line with the stored
            ' data after a successful query.
            QueryDeniedVehicle()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ' Exports whatever the grid shows, which is the result of the last successful query.
        ExportDataGridViewToExcel(YDataGridViewList, "车辆黑名单", "车辆黑名单")
    End Sub

    Private Sub ComboBoxVehicleNo_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ComboBoxVehicleNo.PreviewKeyDown
    End Sub

    Private Sub ComboBoxVehicleNo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxVehicleNo.SelectedIndexChanged
    End Sub
End Class
