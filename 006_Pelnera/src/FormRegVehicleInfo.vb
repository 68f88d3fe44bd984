' Manages vehicle registration records on a form. It checks the edit fields, copies a
' ClassVehicleInfo into the controls and back, and keeps a grid with one row per Vsn. It sends
' vehicle-number checks and deletes through FrmMain.SendMsgToComm as text commands. Records arrive
' as lists through FrmRegVehicleListDo. That method fills the grid and the vehicle combo box, then
' shows the remembered row. The form shares FrmMain.vehicleRegInfolist with the rest of the
' program and uses the vehicleExist flag to stop repeated duplicate warnings. Outgoing data is
' built by GetVehicleInfoFromTextBox and flattened by FormatVehicleInfoToStr into comma- and
' asterisk-separated fields.
Option Explicit On
Imports Pelnera.ModulePublicParamaters
Imports WindowsControlLibrary
Imports WindowsControlLibrary.PublicClass
Imports WindowsControlLibrary.MyControls
Imports Pelnera.Functions

Partial Public Class FormRegVehicleInfo
    Inherits YWinForm
#Region "检查合法"
    ''' <summary>
    ''' Checks run in the order query password, SIM number, vehicle number, and stop at the first
    ''' failure, which gets a message and the focus. If an exception occurs, the function falls out
    ''' of the Catch without a Return, so it yields the Boolean default False.
    ''' </summary>
    Public Function VerifyRecord() As Boolean
        Try
            Dim strvalue As String = String.Empty
            strvalue = Trim(txtQueryPWD.Text)
            ' Together with txtQueryPWD_TextChanged, which cuts input to six characters, this
            ' minimum means an accepted password is exactly six characters after trimming.
            If 6 > strvalue.Length Then
                MsgBox("查询密码不能为小于六位！", MsgBoxStyle.Critical)
                txtQueryPWD.Focus()
                Return False
            End If
            strvalue = Trim(txtSimNO.Text)
            If 1 > strvalue.Length Then
                MsgBox("SIM卡号不能太短！", MsgBoxStyle.Critical)
                txtSimNO.Focus()
                Return False
            End If
            strvalue = Trim(txtVehicleNO.Text)
            ' The trimmed vehicle number is written back into the box, so the grid lookups later
            ' see the same text that was checked.
            txtVehicleNO.Text = strvalue
            ' Allowed lengths are 6 to 20 inclusive. For example, a 5-character plate is rejected
            ' and a 7-character plate passes.
            If (strvalue.Length < 6) Or (strvalue.Length > 20) Then
                MsgBox("车牌号过短或过长", MsgBoxStyle.Critical)
                txtVehicleNO.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & "VerifyRecord", MsgBoxStyle.Critical)
        End Try
    End Function

#End Region
#Region "添加"
    '失去焦点时检查
    Private Sub txtVehicleNO_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVehicleNO.LostFocus
        Try
            Dim StrValue As String = Trim(txtVehicleNO.Text)
            ' Leaving the box empty does nothing, so no check is sent for a blank entry.
            If (StrValue.Length = 0) = True Or StrValue Is Nothing Then
                Return
            End If
            ' Once a duplicate has been reported, later focus losses skip both the lookup and the
            ' server check while the flag stays True.
            If vehicleExist Then
                Return
            End If

            ' Looks up the trimmed number in the registration list held by the main form.
            Dim vi1 = GetVehicleInfoByVno(StrValue, FrmMain.vehicleRegInfolist)
            ' A warning is shown only when the number is found and the button reads "确定". If the
            ' number is found while the button shows any other text, control falls to the Else
            ' branch and a verify command is still sent.
            If (vi1 Is Nothing) = False And btnRegNew.Text = "确定" Then

                MsgBox("车辆已存在本中心", MsgBoxStyle.Critical, GetDisplayTitle)
                ' The flag is set before the existing record is loaded into the controls. The
                ' reloaded number does not raise a second warning later, because any LostFocus
                ' returns early while the flag is True.
                vehicleExist = True
                DisplayInTextBox(vi1)
                ' Switches the button back to "添加" because the existing record is now displayed.
                btnRegNew.Text = "添加"
                Return

            Else
                '发送数据到客户端
                FrmMain.SendMsgToComm(
                    "cmdvreginfo,verifyno", StrValue)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "txtVehicleNO", MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region
#Region "删除"


    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try

            Dim iType = "delete"
            ' Answering No cancels before any lookup or message is sent.
            If MsgBox("确认要删除吗？", MsgBoxStyle.YesNo, My.Resources.strAppTitle) = MsgBoxResult.No Then Exit Sub
            Dim strTemp As String = String.Empty
            ' Uses the untrimmed box text as the key. A number with stray spaces may therefore not
            ' be found, and the delete falls to the "删除失败" message.
            Dim vi As ClassVehicleInfo = GetVehicleInfoByVno(txtVehicleNO.Text, FrmMain.vehicleRegInfolist)
            If (vi Is Nothing) = False Then
                ' The delete carries the full record in the same comma-separated layout that
                ' FormatVehicleInfoToStr produces, not just the vehicle number.
                strTemp = FormatVehicleInfoToStr(vi)

                FrmMain.SendMsgToComm(
                    "cmdvreginfo," & iType, strTemp)
                ' A log entry is written only after the command has been handed to SendMsgToComm.
                ' The local grid and list are not changed here.
                FrmGisClientNew.SystemLogWrite("删除车辆" & txtVehicleNO.Text)
            Else
                MsgBox("删除失败")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "BtnDelete", MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region
#Region "导出"
    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        ' Exports the grid to a text file under the title "车辆信息", and the result is passed
        ' straight to the report viewer.
        ShowReportTxt(ExportDataGridViewToTxtFile(DataGridViewList, "车辆信息"), "车辆信息")
    End Sub
#End Region
    Private Sub DataGridViewList_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridViewList.RowsAdded
        ' Redraws the grid headers after every row insertion, so headers stay current when rows
        ' arrive one at a time through BeginInvoke.
        DisplayDatagridViewHeader(DataGridViewList)
    End Sub

    Private Sub DataGridViewList_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewList.Sorted
        ' Sorting reorders the rows, so the headers are redrawn again.
        DisplayDatagridViewHeader(DataGridViewList)
    End Sub
#Region "SetVehicleInfoToDatagridView"
    Public Sub DataGridViewListAdd(ByVal v As ClassVehicleInfo)
        Try
            ' Callers may be on a worker thread. In that case the row update is queued
            ' asynchronously to the grid's UI thread and this method returns before the row
            ' exists.
            If (DataGridViewList.InvokeRequired) Then
                DataGridViewList.BeginInvoke(New DelegateDataGridViewListAdd(AddressOf DataGridViewListAddInvoke), New Object() {(v)})
            Else
                DataGridViewListAddInvoke(v)

            End If
        Catch ex As Exception
            MsgBox(ex.Message & "DGVL_Add", MsgBoxStyle.Critical)
        End Try
    End Sub
    '添加至列表
    Public Sub DataGridViewListAddInvoke(ByVal vi As ClassVehicleInfo)
        Try
            For Each r As DataGridViewRow In DataGridViewList.Rows
                ' Rows are matched on the ColumnVsn cell. A record whose Vsn is already shown
                ' overwrites that row in place, so repeated updates never duplicate a vehicle.
                If r.Cells("ColumnVsn").Value = vi.Vsn Then
                    SetRowValue(r, vi)
                    Return
                End If
            Next
            ' Rows.Add returns the index of the new row, and that row is then filled by
            ' SetRowValue.
            Dim placeadd As Integer = DataGridViewList.Rows.Add
            SetRowValue(DataGridViewList.Rows(placeadd), vi)
        Catch ex As Exception
            Pelnera.FrmGisClientNew.SystemLogWrite(ex.Message & "DGVLAI")
        End Try
    End Sub
    Public Sub SetRowValue(ByRef r As DataGridViewRow, ByVal vi As ClassVehicleInfo)
        Dim typestr As String = String.Empty
        Try
            With r
                ' Converts the numeric vehicle type to display text before the cells are written.
                typestr = GetVtypeStr(vi.VehicleType)
                .Cells("colCheJiaHao").Value = vi.CheJiaoHao
                .Cells("colEmptyCostOil").Value = vi.emptyCostOil
                .Cells("colEndServerTime").Value = vi.endSerVerTime
                .Cells("ColFaDongJiHao").Value = vi.FaDongJiHao
                .Cells("colFullCostOil").Value = vi.fullCostOil
                .Cells("colHalfCostOil").Value = vi.halfCostOil
                .Cells("colOwner").Value = vi.Owner
                .Cells("colOwnerAddress").Value = vi.OwnerAddress
                .Cells("ColOwnerId").Value = vi.OwnerId
                .Cells("colOwnerMobileTelephone").Value = vi.OwnerMobileTelephone
                .Cells("ColumnEmail").Value = vi.Email
                .Cells("ColumnFirstUsername").Value = vi.FirstUserName
                .Cells("ColumnFirstUserPhone").Value = vi.FirstUserPhone
                .Cells("ColumnSecondUsername").Value = vi.SecondUserName
                .Cells("ColumnSecondUserPhone").Value = vi.SecondUserPhone
                .Cells("ColumnSex").Value = vi.Sex
                .Cells("ColumnYZBM").Value = vi.YZBM
                .Cells("colGongSi").Value = vi.GongSi
                .Cells("colQueryPWD").Value = vi.QueryPWD
                .Cells("COLRegisterTime").Value = vi.RegisterTime
                .Cells("colServerCharge").Value = vi.SerVerCharge
                .Cells("colSimNO").Value = vi.SimNo
                .Cells("colVehicleEnableState").Value = vi.VehicleEnableState
                .Cells("colVehicleName").Value = vi.VehicleNO
                .Cells("colVehicleType").Value = typestr
                .Cells("ColumnVsn").Value = vi.Vsn
                .Cells("ColumnBaoXian").Value = vi.BaoXian
                .Cells("ColumnCarColor").Value = vi.CarColor
                .Cells("ColumnCarModel").Value = vi.CarModel
                .Cells("ColumnMemoInfo").Value = vi.MemoInfo
                ' Remaining service days are whole days from now to endSerVerTime. For example, an
                ' end date 10 days ahead shows "10天", and a date 3 days past shows "-3天".
                .Cells("ColumnValideDate").Value = CStr(DateAndTime.DateDiff(DateInterval.Day, Date.Now, vi.endSerVerTime)) & "天"
            End With
        Catch ex As Exception
            ' On failure the exception goes to the application log and no message box appears. Any
            ' cells already written in this call keep their new values.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetRowValue")

        End Try
    End Sub
#End Region
    Public Sub FrmRegVehicleListDo(ByVal vi As List(Of ClassVehicleInfo))
        Try


            ' Each record goes through DataGridViewListAdd, so records already shown are updated
            ' by Vsn and new ones are appended.
            For Each v As ClassVehicleInfo In vi
                With v
                    DataGridViewListAdd(v)
                    '将车辆加入到下拉列表中
                    If Not ComboBoxVehicle.Items.Contains(.VehicleNO) Then ComboBoxVehicle.Items.Add(.VehicleNO)

                End With
            Next
            Dim RowCount As Integer = DataGridViewList.RowCount
            If RowCount > 0 Then
                ' Keeps the previously clicked row if it still exists. For example, with 5 rows
                ' and clickedRow = 7 the first row (index 0) is shown instead.
                If RowCount > clickedRow Then
                    DisplayFirstRow(clickedRow)
                Else
                    DisplayFirstRow(0)
                End If
            End If
        Catch ex As Exception
            Pelnera.FrmGisClientNew.SystemLogWrite(ex.Message & "FrmregvehicleList")
        End Try
    End Sub
    Private Sub txtQueryPWD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQueryPWD.TextChanged
        Try
            With txtQueryPWD
                ' Any paste or typing beyond six characters is cut back to the first six after a
                ' notice. Setting .Text raises this event again, but by then the length is 6, so
                ' the check does not loop.
                If .Text.Length > 6 Then
                    MsgBox("最长六位！", MsgBoxStyle.Information, GetDisplayTitle)
                    .Text = Microsoft.VisualBasic.Left(.Text, 6)
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message & "QueryPWD_Change", MsgBoxStyle.Critical)
        End Try
    End Sub
#Region "labelvehiclename显示"
    Private Sub Labelvehiclename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelVehicleName.Click
        With LabelVehicleName
            GetComboxDisplayName(LabelVehicleName)
            ' Rebuilds the vehicle combo box from the registration list after it is converted to a
            ' list, passing the label's Tag as the third argument.
            ComboxVehicleRefresh(ConvertHashtableToList(FrmMain.vehicleRegInfolist), ComboBoxVehicle, .Tag)
        End With
    End Sub
#End Region
    Private Sub ButtonExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExportExcel.Click
        ' Exports the same grid to Excel. The same string is passed as both of the last two
        ' arguments.
        ExportDataGridViewToExcel(DataGridViewList, "信息管理", "信息管理")
    End Sub
#Region "取文本框中值"
    Public Sub DisplayInTextBox(ByVal v As ClassVehicleInfo)
        Try
            With Me
                .txtGongSi.Text = v.GongSi
                .txtSimNO.Text = v.SimNo
                .txtVehicleNO.Text = v.VehicleNO
                ' Vehicle type and sex are shown by the names of their enum values.
                ' GetVehicleInfoFromTextBox parses those names back, so the two methods must use
                ' the same enums.
                .ComboBoxVehicleType.SelectedItem = [Enum].GetName(GetType(EnumCarTypeCn), v.VehicleType)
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
                .ComboBoxSex.SelectedItem = [Enum].GetName(GetType(EnumSex), v.Sex)
                .MaskedTextBoxYZBM.Text = v.YZBM
                .txtOwnerID.Text = v.OwnerId
                .txtOwner.Text = v.Owner
                .txtFaDongJiHao.Text = v.FaDongJiHao
                .DateTimePickerRegisterTime.Value = v.RegisterTime
                .DateTimePickerEndServerTime.Value = v.endSerVerTime
                .txtServerCharge.Text = v.SerVerCharge
                .txtQueryPWD.Text = v.QueryPWD
                .txtEmptyCostOil.Text = v.emptyCostOil
                .txtHalfCostOil.Text = v.halfCostOil
                .txtFullCostOil.Text = v.fullCostOil
                .CheckBoxVehicleEnableState.Checked = v.VehicleEnableState
                .TextBoxVsn.Text = v.Vsn
                .TextBoxMemo.Text = v.MemoInfo
                ' Uses the same day-count formula as the grid's ColumnValideDate cell, so the
                ' label and the grid agree.
                .LabelLblValideDate.Text = CStr(DateAndTime.DateDiff(DateInterval.Day, Date.Now, v.endSerVerTime)) & "天"
            End With
        Catch ex As Exception
            ' Errors are logged and not shown, so a partly filled form can remain after a failure.
            FrmGisClientNew.SystemLogWrite(ex.Message & "DPITB")
        End Try
    End Sub
    Public Function GetVehicleInfoFromTextBox() As ClassVehicleInfo
        Try
            Dim v As New ClassVehicleInfo
            With v
                .GongSi = Trim(txtGongSi.Text)
                .SimNo = Trim(txtSimNO.Text)
                .VehicleNO = Trim(txtVehicleNO.Text)
                .VehicleType = GetVtypeInt(ComboBoxVehicleType.Text)
                .CheJiaoHao = Trim(txtCheJiaHao.Text)
                '车型
                Dim strcartype As String = ""
                Try
                    ' A numeric model entry is kept as typed. Any other entry is read as a name of
                    ' GBPlatform.EnumGBVehicleType, and an unknown name or an empty entry raises
                    ' an exception that is caught just below.
                    If IsNumeric(ComboBoxCarModel.Text) Then
                        strcartype = ComboBoxCarModel.Text
                    Else
                        strcartype = [Enum].Parse(GetType(GBPlatform.EnumGBVehicleType), ComboBoxCarModel.Text)
                    End If
                Catch ex As Exception
                    strcartype = 20 '其它
                End Try
                '颜色
                Dim strcarColor As String = Trim(ComboBoxCarColor.Text)
                ' An empty colour is stored as "1" rather than left blank.
                If 0 = strcarColor.Length Then strcarColor = 1
                .BaoXian = CheckBoxHasBaoXian.Checked
                .CarColor = strcarColor
                .CarModel = strcartype


                .Owner = Trim(txtOwner.Text)
                .OwnerAddress = Trim(txtOwnerAddress.Text)
                .OwnerMobileTelephone = Trim(txtOwnerMobileTelephone.Text)
                ' Sex is parsed from the selected item's enum name. If nothing is selected,
                ' Enum.Parse throws, the outer Catch shows the message, and the function returns
                ' Nothing.
                .Sex = CByte([Enum].Parse(GetType(EnumSex), Me.ComboBoxSex.SelectedItem))
                .Email = Trim(TextBoxEmail.Text)
                .FirstUserName = Trim(TextBoxFirstUserName.Text)
                .SecondUserName = Trim(TextBoxSecondUserName.Text)
                .FirstUserPhone = MaskedTextBoxFirstUserPhone.Text
                .SecondUserPhone = MaskedTextBoxSecondUserPhone.Text
                .YZBM = MaskedTextBoxYZBM.Text
                .OwnerId = Trim(txtOwnerID.Text)
                .FaDongJiHao = Trim(txtFaDongJiHao.Text)

                .RegisterTime = DateTimePickerRegisterTime.Value
                .endSerVerTime = DateTimePickerEndServerTime.Value
                .SerVerCharge = txtServerCharge.Text
                .QueryPWD = Trim(txtQueryPWD.Text)
                .emptyCostOil = txtEmptyCostOil.Text
                .halfCostOil = txtHalfCostOil.Text
                .fullCostOil = txtFullCostOil.Text
                .VehicleEnableState = CheckBoxVehicleEnableState.Checked
                .MemoInfo = Trim(TextBoxMemo.Text)
                '先把第一个作为主要联系人
                .OwnerPhone1 = .Sex & "*" + .Email & "*" + .YZBM & "*" + .FirstUserName & "*" + .FirstUserPhone & "*" & .SecondUserName & "*" & .SecondUserPhone
                ' A non-numeric Vsn box makes the conversion throw, and the caller then receives
                ' Nothing after the error message.
                .Vsn = CType(TextBoxVsn.Text, Integer)
            End With
            '更换逗号
            ReplaceStrInVehicleInfo(v)

            Return v
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        ' Reached only after an exception, so callers must check for Nothing.
        Return Nothing
    End Function
    '格式化后用于输出在客户端
    Public Function FormatVehicleInfoToStr(ByVal v As ClassVehicleInfo)
        Dim strResult As String = String.Empty
        With v
            Dim ownerInfoStr As String = .Owner & "*" & CStr(.BaoXian) & "*" & .CarModel & "*" & .CarColor & "*" & .MemoInfo
            ' Writes OwnerPhone1 back into the passed object as a side effect, so the caller's
            ' record changes as well.
            .OwnerPhone1 = .Sex & "*" & .Email & "*" & .YZBM & "*" & .FirstUserName & "*" & .FirstUserPhone & "*" & .SecondUserName & "*" & .SecondUserPhone
            ' Produces 22 comma-separated fields. The ninth field is itself five
            ' asterisk-separated values (Owner, BaoXian, CarModel, CarColor, MemoInfo), and the
            ' twelfth is the seven-part OwnerPhone1. Dates are written with the default conversion
            ' to string.
            strResult = .groupName & "," & .TID & "," & .VehicleNO & "," & .Vsn & "," & .VehicleType & "," & .GongSi & "," & .SimNo & "," & .CheJiaoHao & "," & ownerInfoStr & "," & .OwnerAddress & "," & .OwnerMobileTelephone & "," & .OwnerPhone1 & "," & .OwnerId & "," & .FaDongJiHao & "," & .RegisterTime & "," & .endSerVerTime & "," & .SerVerCharge & "," & .QueryPWD & "," & .emptyCostOil & "," & .halfCostOil & "," & .fullCostOil & "," & .VehicleEnableState
        End With
        Return strResult
    End Function

#End Region
#Region "选择关键词自动匹配"
    '选择关键词自动匹配     
    Private Sub ComboBoxVehicle_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxVehicle.KeyDown
        Try
            ' The search runs only on Enter, so ordinary typing does not rebuild the second combo
            ' box.
            If e.KeyCode = Keys.Enter Then
                ' The previous matches are cleared first, so an input with no matches leaves the
                ' search box empty.
                ComboBoxSearchVehicle.Items.Clear()
                Dim vno As String = Trim(ComboBoxVehicle.Text)
                Dim listvnos = GetListStrFromComboBox(ComboBoxVehicle, vno) '根据文本框输入字符开头，获取来自原列表的选择列表

                If listvnos.Count > 0 Then
                    With Me.ComboBoxSearchVehicle
                        .Items.AddRange(listvnos.ToArray)
                        ' Preselects the first match so it is ready to use at once.
                        .SelectedItem = .Items.Item(0)
                    End With

                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxVehicleList_KeyDown")

        End Try

    End Sub
#End Region
    Private Sub ComboBoxVehicle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxVehicle.SelectedIndexChanged
        ' Any selection change delegates to SelectChange with the label, grid, map, converted
        ' registration list and search box, passing False as the last argument.
        SelectChange(LabelVehicleName, ComboBoxVehicle, DataGridViewList, FrmGisClientNew.GMapMain, ConvertHashtableToList(FrmMain.vehicleRegInfolist), ComboBoxSearchVehicle, False)
    End Sub

End Class
