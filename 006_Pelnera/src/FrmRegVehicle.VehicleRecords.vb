' Manages the vehicle-registration form's records. It checks the editor fields and reads them into
' a ClassVehicleInfo, fills the editor and the DataGridViewList grid from records, and turns a
' record into the comma-separated text sent through FrmMain.SendMsgToComm. Record lists arrive
' through FrmRegVehicleListDo, which upserts each record into the grid by Vsn on the grid's own
' thread and keeps ComboBoxVehicle's list of plates. Deleting and checking a plate both look the
' vehicle up in the shared FrmMain.vehiclelist by plate number. The vehicleExist flag is set when
' a typed plate is already known and stops further lookups when focus leaves the plate box.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModulePublicFunction

Partial Public Class FrmRegVehicle
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' Returns True only when three checks pass on trimmed text: the query password has at least 6
    ''' characters, the SIM number is not empty and the vehicle number has 6 to 20 characters.
    ''' Otherwise it warns, focuses the first failing box and returns False. The trimmed vehicle
    ''' number is written back to its box. With the 6-character cap in txtQueryPWD_TextChanged, the
    ''' password must be exactly 6 characters. For example, "粤B12345" has 7 characters and passes.
    ''' </summary>
    Public Function VerifyRecord() As Boolean
        Try
            Dim s As String = String.Empty
            s = Trim(txtQueryPWD.Text)
            If s.Length < 6 Then
                MsgBox("查询密码不能为小于六位！", MsgBoxStyle.Critical)
                txtQueryPWD.Focus()
                Return False
            End If
            s = Trim(txtSimNO.Text)
            If s.Length < 1 Then
                MsgBox("SIM卡号不能太短！", MsgBoxStyle.Critical)
                txtSimNO.Focus()
                Return False
            End If
            s = Trim(txtVehicleNO.Text)
            txtVehicleNO.Text = s
            If s.Length < 6 Or s.Length > 20 Then
                MsgBox("车牌号过短或过长", MsgBoxStyle.Critical)
                txtVehicleNO.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            ' The function ends after this message without a Return, so the caller gets False, the
            ' Boolean default.
            MsgBox(ex.Message & "VerifyRecord", MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Runs when focus leaves the plate box. An empty plate is ignored. A plate already found in
    ''' FrmMain.vehiclelist while btnRegNew reads 确定 is loaded into the editor instead, and the
    ''' button goes back to 添加. Any other plate goes out as a verifyno request through
    ''' FrmMain.SendMsgToComm.
    ''' </summary>
    Private Sub txtVehicleNO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVehicleNO.LostFocus
        Try
            Dim vstr As String = Trim(txtVehicleNO.Text)
            If vstr.Length = 0 Or vstr Is Nothing Then
                Exit Sub
            End If
            ' Once vehicleExist is True, later focus losses send no request and do no lookup.
            If vehicleExist = True Then
                Exit Sub
            End If
            Dim vInfo As ClassVehicleInfo = GetVehicleInfoByVno(vstr, FrmMain.vehiclelist)
            If Not vInfo Is Nothing And btnRegNew.Text = "确定" Then
                MsgBox("车辆已存在本中心", MsgBoxStyle.Critical, Functions.GetDisplayTitle())
                vehicleExist = True
                DisplayInTextBox(vInfo)
                btnRegNew.Text = "添加"
                Exit Sub
            End If
            FrmMain.SendMsgToComm("cmdvehicle,verifyno", vstr)
        Catch ex As Exception
            MsgBox(ex.Message & "txtVehicleNO", MsgBoxStyle.Critical)
        End Try
    End Sub

    'delete vehicle registrator information
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' 彻底删除 removes the vehicle from the center's database as well.
            Dim deleteCmd As String = If(CheckBoxDeleteFromDB.Checked, "deletedb", "delete")

            If MsgBox("确认要删除吗？", MsgBoxStyle.YesNo, My.Resources.strAppTitle) = MsgBoxResult.No Then
                Exit Sub
            End If

            Dim strInfo As String = String.Empty

            ' The record comes from FrmMain.vehiclelist by the plate in the box, not from the
            ' editor, so unsaved edits are not sent. A plate that is not in the list only shows
            ' 删除失败.
            Dim vinfo As ClassVehicleInfo = GetVehicleInfoByVno(txtVehicleNO.Text, FrmMain.vehiclelist)

            If Not vinfo Is Nothing Then
                ' The text is built from the list's own record object, which
                ' FormatVehicleInfoToStr fills in before formatting.
                strInfo = FormatVehicleInfoToStr(vinfo)
                FrmMain.SendMsgToComm("cmdvehicle," & deleteCmd, strInfo)
                FrmGisClientNew.SystemLogWrite("删除车辆" & txtVehicleNO.Text)
            Else
                MsgBox("删除失败")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "BtnDelete", MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        ' ExportDataGridViewToTxtFile writes the grid, and ShowReportTxt displays what it returns,
        ' both under the title 车辆信息.
        ShowReportTxt(ExportDataGridViewToTxtFile(DataGridViewList, "车辆信息"), "车辆信息")
    End Sub
    Private Sub DataGridViewList_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewList.RowsAdded
        ' The header display is refreshed after every row add and every sort, so it follows the
        ' current row count and order.
        DisplayDatagridViewHeader(DataGridViewList)
    End Sub
    Private Sub DataGridViewList_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewList.Sorted
        DisplayDatagridViewHeader(DataGridViewList)
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Off the grid's UI thread, the update is queued with
    ''' BeginInvoke and runs later, so the row may not exist yet when this returns. On the UI thread
    ''' it runs at once.
    ''' </summary>
    Sub DataGridViewListAdd(ByVal v As ClassVehicleInfo)
        Try

            If DataGridViewList.InvokeRequired Then
                DataGridViewList.BeginInvoke(New DelegateDataGridViewListAdd(AddressOf DataGridViewListAddInvoke), New Object() {v})
            Else
                DataGridViewListAddInvoke(v)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "DGVL_Add", MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Upserts by Vsn. It scans the rows in order and overwrites the first row whose ColumnVsn
    ''' equals vi.Vsn, or else appends a row. For example, a record with Vsn 17 already shown in row
    ''' 3 rewrites row 3, and a new Vsn 18 becomes the last row. Errors go to the system log, not a
    ''' message box.
    ''' </summary>
    Public Sub DataGridViewListAddInvoke(ByVal vi As ClassVehicleInfo)
        Try
            For Each r As DataGridViewRow In DataGridViewList.Rows
                If r.Cells.Item("ColumnVsn").Value = vi.Vsn Then
                    SetRowValue(r, vi)
                    Exit Sub
                End If
            Next
            ' Rows.Add() returns the index of the new empty row, which SetRowValue then fills.
            Dim id As Integer = DataGridViewList.Rows.Add()
            SetRowValue(DataGridViewList.Rows(id), vi)
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "DGVLAI")
        End Try
    End Sub

    ''' <summary>
    ''' Copies each record field into its named column, showing the vehicle type as text from
    ''' GetVtypeStr. A column name missing from the grid throws and stops the copy at that point;
    ''' cells already set keep their values, and the exception goes to the application log.
    ''' </summary>
    Public Sub SetRowValue(ByRef r As DataGridViewRow, ByVal vi As ClassVehicleInfo)
        Dim vtypeCar As String = String.Empty
        Try
            With r
                ' GetVtypeStr runs before any cell is set, so a failure there leaves the row
                ' untouched.
                vtypeCar = GetVtypeStr(vi.VehicleType)
                .Cells.Item("colCheJiaHao").Value = vi.CheJiaoHao
                .Cells.Item("colEmptyCostOil").Value = vi.emptyCostOil
                .Cells.Item("colEndServerTime").Value = vi.endSerVerTime
                .Cells.Item("ColFaDongJiHao").Value = vi.FaDongJiHao
                .Cells.Item("colFullCostOil").Value = vi.fullCostOil
                .Cells.Item("colHalfCostOil").Value = vi.halfCostOil
                .Cells.Item("colOwner").Value = vi.Owner
                .Cells.Item("colOwnerAddress").Value = vi.OwnerAddress
                .Cells.Item("ColOwnerId").Value = vi.OwnerId
                .Cells.Item("colOwnerMobileTelephone").Value = vi.OwnerMobileTelephone
                .Cells.Item("ColumnEmail").Value = vi.Email
                .Cells.Item("ColumnFirstUsername").Value = vi.FirstUserName
                .Cells.Item("ColumnFirstUserPhone").Value = vi.FirstUserPhone
                .Cells.Item("ColumnSecondUsername").Value = vi.SecondUserName
                .Cells.Item("ColumnSecondUserPhone").Value = vi.SecondUserPhone
                .Cells.Item("ColumnSex").Value = vi.Sex
                .Cells.Item("ColumnYZBM").Value = vi.Yzbm
                .Cells.Item("colGongSi").Value = vi.GongSi
                .Cells.Item("colQueryPWD").Value = vi.QueryPwd
                .Cells.Item("COLRegisterTime").Value = vi.RegisterTime
                .Cells.Item("colServerCharge").Value = vi.SerVerCharge
                .Cells.Item("colSimNO").Value = vi.SimNo
                .Cells.Item("colVehicleEnableState").Value = vi.VehicleEnableState
                .Cells.Item("colVehicleName").Value = vi.VehicleNO
                .Cells.Item("colVehicleType").Value = vtypeCar
                .Cells.Item("ColumnVsn").Value = vi.Vsn
                .Cells.Item("ColumnBaoXian").Value = vi.BaoXian
                .Cells.Item("ColumnCarColor").Value = vi.CarColor
                .Cells.Item("ColumnCarModel").Value = vi.CarModel
                .Cells.Item("ColumnMemoInfo").Value = vi.MemoInfo
                .Cells.Item("ColGroupName").Value = vi.groupName
                .Cells.Item("ColumnTerminalID").Value = vi.TId
                ' Shows the whole days from now to the service end, followed by 天. An end time ten
                ' days ahead gives "10天"; one already past gives a negative count.
                .Cells.Item("ColumnValideDate").Value = DateDiff(DateInterval.Day, Now, vi.endSerVerTime) & "天"
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetRowValue")
        End Try
    End Sub

    ''' <summary>
    ''' For each incoming record, upserts its grid row and adds its plate to ComboBoxVehicle if the
    ''' plate is not there yet. Afterwards the editor shows the row at clickedRow if the grid still
    ''' has that many rows, or row 0 if not; an empty grid shows nothing. For example, clickedRow 5
    ''' with 3 rows shows row 0.
    ''' </summary>
    Public Sub FrmRegVehicleListDo(ByVal vi As List(Of ClassVehicleInfo))
        Try
            For Each vehicle As ClassVehicleInfo In vi
                With vehicle
                    DataGridViewListAdd(vehicle)
                    ' Contains keeps a plate from appearing twice in the combo when the same
                    ' vehicle arrives again in a later list.
                    If Not Me.ComboBoxVehicle.Items.Contains(.VehicleNO) Then
                        ComboBoxVehicle.Items.Add(.VehicleNO)
                    End If
                End With
            Next
            Dim displayedrowCount As Integer = Me.DataGridViewList.RowCount
            If displayedrowCount > 0 Then
                If displayedrowCount > clickedRow Then
                    DisplayFirstRow(clickedRow)
                Else
                    DisplayFirstRow(0)
                End If
            End If
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "FrmregvehicleList")
        End Try
    End Sub
    ''' <summary>
    ''' Caps the password at 6 characters by warning and cutting the text. The assignment raises
    ''' TextChanged again, but the length is then 6, so it does not repeat. For example, pasting
    ''' "1234567" leaves "123456".
    ''' </summary>
    Private Sub txtQueryPWD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQueryPWD.TextChanged
        Try
            With txtQueryPWD
                If .Text.Length > 6 Then
                    MsgBox("最长六位！", MsgBoxStyle.Information, Functions.GetDisplayTitle)
                    .Text = Strings.Left(.Text, 6)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "QueryPWD_Change", MsgBoxStyle.Critical)
        End Try
    End Sub
#Region "view"
    ''' <summary>
    ''' Calls GetComboxDisplayName on the label first. It then reads the label's Tag as a
    ''' ComboxDisplayTypeCn to refill ComboBoxVehicle from every vehicle in FrmMain.vehiclelist.
    ''' </summary>
    Private Sub Labelvehiclename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelVehicleName.Click
        With LabelVehicleName
            GetComboxDisplayName(LabelVehicleName)
            ComboxVehicleRefresh(ConvertHashtableToList(FrmMain.vehiclelist), ComboBoxVehicle, CType(.Tag, PublicClass.ComboxDisplayTypeCn))
        End With
    End Sub

    Private Sub ButtonExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExportExcel.Click
        ' Exports the same grid to Excel, under the name 信息管理.
        ExportDataGridViewToExcel(DataGridViewList, "信息管理", "信息管理")
    End Sub
    ''' <summary>
    ''' Fills every editor control from one record. Vehicle type and sex are selected by their
    ''' EnumCarTypeCn and EnumSex names, so those combos must list the names. On a failure, such as
    ''' a date outside a DateTimePicker's allowed range, the error is logged and the controls after
    ''' it keep their old values.
    ''' </summary>
    Public Sub DisplayInTextBox(ByVal v As ClassVehicleInfo)
        Try
            With Me
                .ComboBoxGroupName.Text = v.groupName
                .txtTerminalID.Text = v.TId
                .txtGongSi.Text = v.GongSi
                .txtSimNO.Text = v.SimNo
                .txtVehicleNO.Text = v.VehicleNO
                .ComboBoxVehicleType.SelectedItem = System.Enum.GetName(GetType(EnumCarTypeCn), v.VehicleType)
                .txtCheJiaHao.Text = v.CheJiaoHao
                .CheckBoxHasBaoXian.Checked = v.BaoXian
                .ComboBoxCarModel.Text = v.CarModel
                .ComboBoxCarColor.Text = v.CarColor
                .txtOwnerAddress.Text = v.OwnerAddress
                .txtOwnerMobileTelephone.Text = v.OwnerMobileTelephone
                .TextBoxEmail.Text = v.Email
                .TextBoxFirstUserName.Text = v.FirstUserName
                .TextBoxSecondUserName.Text = v.SecondUserName
                .MaskedTextBoxFirstUserPhone.Text = v.FirstUserPhone
                .MaskedTextBoxSecondUserPhone.Text = v.SecondUserPhone
                .ComboBoxSex.SelectedItem = System.Enum.GetName(GetType(EnumSex), v.Sex)
                .MaskedTextBoxYZBM.Text = v.Yzbm
                .txtOwnerID.Text = v.OwnerId
                .txtOwner.Text = v.Owner
                .txtFaDongJiHao.Text = v.FaDongJiHao
                .DateTimePickerRegisterTime.Value = v.RegisterTime
                .DateTimePickerEndServerTime.Value = v.endSerVerTime
                .txtServerCharge.Text = v.SerVerCharge
                .txtQueryPWD.Text = v.QueryPwd
                .txtEmptyCostOil.Text = v.emptyCostOil
                .txtHalfCostOil.Text = v.halfCostOil
                .txtFullCostOil.Text = v.fullCostOil
                .CheckBoxVehicleEnableState.Checked = v.VehicleEnableState
                .TextBoxVsn.Text = v.Vsn
                .TextBoxMemo.Text = v.MemoInfo
                ' Uses the same days-left text as the grid's ColumnValideDate.
                .LabelLblValideDate.Text = DateDiff(DateInterval.Day, Now, v.endSerVerTime) & "天"
            End With
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "DPITB")
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new record from the editor, the reverse of DisplayInTextBox. Several conversions
    ''' throw on bad input: CInt on the charge, oil and Vsn boxes throws on empty or non-numeric
    ''' text, and Enum.Parse on ComboBoxSex throws when nothing is selected. In that case the error
    ''' message shows and Nothing is returned, so callers must check for Nothing.
    ''' </summary>
    Public Function GetVehicleInfoFromTextBox() As ClassVehicleInfo
        Try
            Dim s As New ClassVehicleInfo
            With s
                .groupName = ComboBoxGroupName.Text
                .TId = Trim(txtTerminalID.Text)
                .GongSi = Trim(txtGongSi.Text)
                .SimNo = Trim(txtSimNO.Text)
                .VehicleNO = Trim(txtVehicleNO.Text)
                .VehicleType = CType(GetVtypeInt(ComboBoxVehicleType.Text), EnumCarTypeCn)
                .CheJiaoHao = Trim(txtCheJiaHao.Text)
                Dim carModelVal As String = ""
                ' A numeric car model is kept as typed. Other text must be a
                ' GBPlatform.EnumGBVehicleType name; any failure, such as an unknown or empty
                ' name, gives 20.
                Try
                    If IsNumeric(ComboBoxCarModel.Text) Then
                        carModelVal = ComboBoxCarModel.Text
                    Else
                        carModelVal = System.Enum.Parse(GetType(GBPlatform.EnumGBVehicleType), ComboBoxCarModel.Text)
                    End If
                Catch ex As Exception
                    carModelVal = 20
                End Try
                Dim carColorVal As String
                carColorVal = Trim(ComboBoxCarColor.Text)
                ' An empty car colour becomes 1.
                If carColorVal.Length = 0 Then
                    carColorVal = 1
                End If
                .BaoXian = CheckBoxHasBaoXian.Checked
                .CarColor = carColorVal
                .CarModel = carModelVal
                .Owner = Trim(txtOwner.Text)
                .OwnerAddress = Trim(txtOwnerAddress.Text)
                .OwnerMobileTelephone = Trim(txtOwnerMobileTelephone.Text)
                .Sex = System.Enum.Parse(GetType(EnumSex), ComboBoxSex.SelectedItem)
                .Email = Trim(TextBoxEmail.Text)
                .FirstUserName = Trim(TextBoxFirstUserName.Text)
                .SecondUserName = Trim(TextBoxSecondUserName.Text)
                .FirstUserPhone = MaskedTextBoxFirstUserPhone.Text
                .SecondUserPhone = MaskedTextBoxSecondUserPhone.Text
                .Yzbm = MaskedTextBoxYZBM.Text
                .OwnerId = Trim(txtOwnerID.Text)
                .FaDongJiHao = Trim(txtFaDongJiHao.Text)
                .RegisterTime = DateTimePickerRegisterTime.Value
                .endSerVerTime = DateTimePickerEndServerTime.Value
                .SerVerCharge = CInt(txtServerCharge.Text)
                .QueryPwd = Trim(txtQueryPWD.Text)
                .emptyCostOil = CInt(txtEmptyCostOil.Text)
                .halfCostOil = CInt(txtHalfCostOil.Text)
                .fullCostOil = CInt(txtFullCostOil.Text)
                .VehicleEnableState = CheckBoxVehicleEnableState.Checked
                .MemoInfo = Trim(TextBoxMemo.Text)
                ' Joins Sex (as a byte), Email, Yzbm and both users' names and phones with *
                ' separators. For example, a Sex value of 1 with every other part empty gives
                ' "1******".
                .OwnerPhone1 = CByte(.Sex) & "*" & .Email & "*" & .Yzbm & "*" & .FirstUserName & "*" & .FirstUserPhone & "*" & .SecondUserName & "*" & .SecondUserPhone
                .Vsn = CInt(TextBoxVsn.Text)
            End With
            ' ReplaceStrInVehicleInfo is applied to the finished record before it is returned.
            FormRegVehicleInfo.ReplaceStrInVehicleInfo(s)
            Return s
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Changes the record it is given, setting OwnerPhone1 and a missing groupName. The result is a
    ''' String, returned as Object.
    ''' </summary>
    Public Function FormatVehicleInfoToStr(ByVal v As ClassVehicleInfo)
        ' Builds 22 comma-separated fields in a fixed order. Two of them are themselves joined
        ' with *: tmpMoreInfo and OwnerPhone1. Field positions hold only while no field text
        ' contains a comma.
        Dim pars As String = String.Empty
        With v
            ' A record without a group (none chosen in ComboBoxGroupName) takes the group of the
            ' vehicle's row (the first grid column), or the fixed name PelneRa when it has no row.
            If String.IsNullOrEmpty(.groupName) Then
                Dim r As DataGridViewRow = GetDataGridViewRowByVehicleNo(.VehicleNO)
                If r Is Nothing Then
                    .groupName = "PelneRa"
                Else
                    .groupName = CStr(r.Cells.Item(0).Value)
                End If
            End If

            Dim tmpMoreInfo As String
            tmpMoreInfo = .Owner & "*" & .BaoXian & "*" & .CarModel & "*" & .CarColor & "*" & .MemoInfo

            ' This is rebuilt here because records that did not come from
            ' GetVehicleInfoFromTextBox, such as those from FrmMain.vehiclelist, also need the
            ' packed form.
            .OwnerPhone1 = CByte(.Sex) & "*" & .Email & "*" & .Yzbm & "*" & .FirstUserName & "*" & .FirstUserPhone & "*" & .SecondUserName & "*" & .SecondUserPhone
            pars = .groupName & "," & .TId & "," & .VehicleNO & "," & .Vsn & "," & .VehicleType & "," & .GongSi & "," & .SimNo & "," &
            .CheJiaoHao & "," & tmpMoreInfo & "," &
            .OwnerAddress & "," & .OwnerMobileTelephone & "," & .OwnerPhone1 & "," & .OwnerId & "," & .FaDongJiHao & "," & .RegisterTime & "," &
            .endSerVerTime & "," & .SerVerCharge & "," & .QueryPwd & "," & .emptyCostOil & "," & .halfCostOil & "," & .fullCostOil & "," & .VehicleEnableState
        End With
        Return pars
    End Function

    ''' <summary>
    ''' On Enter, refills the search combo with the ComboBoxVehicle entries that
    ''' GetListStrFromComboBox matches to the typed text, then selects the first match. With no
    ''' match the search combo stays empty.
    ''' </summary>
    Private Sub ComboBoxVehicle_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxVehicle.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ComboBoxSearchVehicle.Items.Clear()
                Dim vstr As String = Trim(ComboBoxVehicle.Text)
                Dim lstr As List(Of String) = GetListStrFromComboBox(ComboBoxVehicle, vstr)
                If lstr.Count > 0 Then
                    With ComboBoxSearchVehicle
                        .Items.AddRange(lstr.ToArray)
                        .SelectedItem = .Items(0)
                    End With
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxVehicleList_KeyDown")
        End Try
    End Sub

    Private Sub ComboBoxVehicle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVehicle.SelectedIndexChanged
        ' Passes the selection to SelectChange along with the label, grid, map, full vehicle list
        ' and search combo, with the final argument set to False.
        SelectChange(LabelVehicleName, ComboBoxVehicle, DataGridViewList, FrmGisClientNew.GMapMain, ConvertHashtableToList(FrmMain.vehiclelist), ComboBoxSearchVehicle, False)
    End Sub
#End Region

End Class
