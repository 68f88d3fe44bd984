Imports WindowsControlLibrary

''' <summary>
''' The vehicle registration window (车辆注册管理) over the vehicles FrmMain holds: a listed
''' vehicle is shown in the fields, and 添加/修改/删除 go to the service center as "cmdvehicle",
''' whose answers FrmMain.CmdVehicle hands back here (a vehicle row added or changed, a row
''' removed, whether a change is being made, and a terminal id that is already taken).
''' </summary>
Partial Public Class FrmRegVehicle

    Private Sub FrmRegVehicle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            FormRegVehicleInfo.FillEnumNameLists(ComboBoxCarColor, ComboBoxCarModel, ComboBoxVehicleType, ComboBoxSex)
            GroupItemsRefresh(ComboBoxGroupName, True, False)
            InitBtnState()
            btnRegNew.Text = "添加"
            vehicleExist = False
            LabelVehicleName.Tag = PublicClass.ComboxDisplayTypeCn.车牌号
            VehicleList = FrmMain.vehiclelist
            ' The group filter starts with none chosen: every vehicle is listed.
            ComboBoxGroup.DataSource = GetGroupNameListFromVehiclelist(ConvertHashtableToList(FrmMain.vehiclelist), True)
            ComboBoxGroup.SelectedIndex = -1
        Catch ex As Exception
            MsgBox(ex.Message + "Load")
        End Try
    End Sub

    ''' <summary>
    ''' The buttons follow the current user's rights; the terminal id is typed only for a new
    ''' vehicle (the program keys its vehicles by it).
    ''' </summary>
    Public Sub InitBtnState()
        Dim info As ClassUserInfo = FrmMain.UserInfo
        DataGridViewList.Enabled = True
        txtTerminalID.Enabled = False
        btnDelete.Enabled = info.DelVehicle
        btnRegNew.Enabled = info.AddVehicle
        DateTimePickerEndServerTime.Enabled = info.ModifyEndVehicleServerDate
        btnModify.Enabled = info.ModifyVehicle
    End Sub

    ''' <summary>Shows the vehicle of a grid row (found by its number, ColumnVsn) in the fields.</summary>
    Public Sub DisplayFirstRow(ByVal rowindex As Integer)
        If rowindex < 0 OrElse rowindex >= DataGridViewList.RowCount Then Return
        Dim v As ClassVehicleInfo = GetVehicleInfoByVsn(CInt(DataGridViewList.Rows(rowindex).Cells("ColumnVsn").Value), FrmMain.vehiclelist)
        If v IsNot Nothing Then DisplayInTextBox(v)
    End Sub

    ''' <summary>
    ''' "添加" starts a new record (the grid, 修改 and 删除 locked, the terminal id open); "确定" sends
    ''' it to the center ("addexist" for a plate the center holds already).
    ''' </summary>
    Private Sub btnRegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegNew.Click
        Try
            If btnRegNew.Text = "添加" Then
                DisplayInTextBox(FormRegVehicleInfo.NewVehicleInfo())
                btnRegNew.Text = "确定"
                DataGridViewList.Enabled = False
                btnModify.Enabled = False
                btnDelete.Enabled = False
                txtTerminalID.Enabled = True
                Return
            End If
            Dim info As ClassVehicleInfo = GetVehicleInfoFromTextBox()
            If VerifyRecord() Then
                InitBtnState()
                FrmMain.SendMsgToComm(If(vehicleExist, "cmdvehicle,addexist", "cmdvehicle,add"), FormatVehicleInfoToStr(info))
                FrmGisClientNew.SystemLogWrite("添加车辆" + txtVehicleNO.Text)
                btnRegNew.Text = "添加"
                vehicleExist = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "BtnRegNew", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        Try
            Dim info As ClassVehicleInfo = GetVehicleInfoFromTextBox()
            If VerifyRecord() Then
                mdyClick = True
                FrmMain.SendMsgToComm("cmdvehicle,update", FormatVehicleInfoToStr(info))
                FrmGisClientNew.SystemLogWrite("修改车辆" + txtVehicleNO.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "Modi", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>A terminal id typed for a vehicle is checked with the center (verifyid).</summary>
    Private Sub txtTerminalID_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTerminalID.LostFocus
        Dim tid As String = Trim(txtTerminalID.Text)
        If tid.Length > 0 Then FrmMain.SendMsgToComm("cmdvehicle,verifyid", tid)
    End Sub

    ''' <summary>A group chosen leaves only its vehicles in the list.</summary>
    Private Sub ComboBoxGroup_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxGroup.SelectionChangeCommitted
        Dim groupName As String = CStr(ComboBoxGroup.SelectedItem)
        For Each r As DataGridViewRow In DataGridViewList.Rows
            If Not r.IsNewRow Then r.Visible = CStr(r.Cells("ColGroupName").Value) = groupName
        Next
    End Sub

#Region "窗口"
    Private Sub ButtonPositionCurrentCar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPositionCurrentCar.Click
        FrmGisClientNew.SetMapCenterByTid(txtTerminalID.Text, True)
    End Sub

    Private Sub ButtonDriverInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDriverInfo.Click
        FormDriverManager.Vsn = CInt(TextBoxVsn.Text)
        FormDriverManager.ShowDialog()
    End Sub

    Private Sub ButtonComOilSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonComOilSet.Click
        FormComOilSet.vsn = CInt(TextBoxVsn.Text)
        FormComOilSet.ShowDialog()
    End Sub

    Private Sub ButtonShowOilOmSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowOilOmSet.Click
        FormOilOm.ShowDialog()
    End Sub

    Private Sub ButtonDistanceTips_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDistanceTips.Click
        FormDistanceTipsN.ShowDialog()
    End Sub
#End Region

    ''' <summary>Removes the row of a terminal id.</summary>
    Public Sub RemoveRowFromDataGridView(ByVal tid As String)
        For Each r As DataGridViewRow In Me.DataGridViewList.Rows
            If CStr(r.Cells("ColumnTerminalID").Value) = tid Then
                Me.DataGridViewList.Rows.Remove(r)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Whether the user is changing a listed vehicle.</summary>
    Public Function IsMdyClick() As Boolean
        Return mdyClick
    End Function

    ''' <summary>
    ''' The center found the terminal id being registered on another vehicle: while a vehicle is
    ''' being added or changed, the user is told which, and the id field is emptied.
    ''' </summary>
    Public Sub VerifyTerminalId(ByVal v As ClassVehicleInfo)
        If Me.btnRegNew.Text = "确定" OrElse mdyClick Then
            MsgBox(String.Format("终端号{0}已被{1}使用", v.TId, v.VehicleNO), MsgBoxStyle.Critical, GetDisplayTitle())
            Me.txtTerminalID.Text = String.Empty
        End If
    End Sub

    ''' <summary>The vehicles FrmMain holds (SynVehicleList); setting it lists them all.</summary>
    Public Property VehicleList As Hashtable
        Get
            Return vehicleListValue
        End Get
        Set(ByVal value As Hashtable)
            vehicleListValue = value
            If value Is Nothing Then Exit Property
            FrmRegVehicleListDo(ConvertHashtableToList(value))
        End Set
    End Property
End Class
