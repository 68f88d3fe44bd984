' Lets the user view and edit drivers. A grid and a name combo are both bound to
' FrmMain.DriverManager.GetCDList, and picking a driver in either one copies its fields into the
' edit controls. Add and change each take two clicks: the button caption and currentState together
' track whether the inputs are enabled. The second click validates the input, builds a ClassDriver
' from the controls and sends a command word plus its ToString through ModuleSendMsgToComm.
' Delete, database delete and vehicle binding send requests the same way but skip validation, and
' nothing here edits the bound list directly.
Imports CommonDll
Imports WindowsControlLibrary

Public Class FormDriverManager

    Private Enum enumCurrentState
        无 = 0
        添加 '用户点击添加，整个输入框空的，等待用户输入，用户可以按确定或者取消
        修改 '用户选择了一个后再点修改，看到的是现有的，用户也可以按确定或者取消
        删除 '选了一个车，按删除
    End Enum
    ''' <summary>
    ''' Shared by the add and change handlers. Each one starts an edit only from 无, so only one edit
    ''' mode can be active at a time, and a 确定 click is ignored unless the state matches its own
    ''' button.
    ''' </summary>
    Private currentState As enumCurrentState

    Private Sub FormDriverManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ChangeState(False)
            ShowDriver()
            ' The name combo uses the same driver list as the grid, so choosing a name fills every
            ' field through ComboBoxDriverName_SelectedIndexChanged.
            ComboBoxDriverName.DataSource = FrmMain.DriverManager.GetCDList
            ComboBoxDriverName.DisplayMember = "DriverName"
            ' vehiclelist is a Hashtable, so it is turned into a list before it can be used as a
            ' combo DataSource for ButtonBindVno_Click.
            Dim vl As List(Of ClassVehicleInfo) = ModuleGroupTree.ConvertHashtableToList(vehiclelist)
            ComboBoxVnoList.DataSource = vl
            ComboBoxVnoList.DisplayMember = "VehicleNO"
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormDriverManager_Load")
        End Try
    End Sub

    Public Sub ShowDriver()
        Try
            ' Setting DataSource to Nothing first forces a real rebind even when GetCDList returns
            ' the same list object. ResetBindings(True) then tells the grid the schema may have
            ' changed, so its columns are rebuilt.
            With ClassDriverBindingSource
                .DataSource = Nothing
                .DataSource = FrmMain.DriverManager.GetCDList
                .ResetBindings(True)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormDriverManager_Load")
        End Try
    End Sub

    Public Sub SelectDriver(vsn As Integer)
        ' The row is found by the value in its VehicleSN column, and only a non-negative index is
        ' selected. Selecting it raises SelectionChanged, which loads that driver into the text
        ' boxes.
        Dim index As Integer = GetDataGridViewRowIndex(ClassDriverDataGridView, "VehicleSN", vsn)
        If index >= 0 Then
            With ClassDriverDataGridView
                .Rows(index).Selected = True
            End With
        End If
    End Sub
    Private vsnValue As Integer
    ''' <summary>
    ''' The setter also writes the number into VehicleSNTextBox. The add handler reads this value as
    ''' the default vehicle serial for a new driver.
    ''' </summary>
    Property Vsn As Integer
        Get
            Return vsnValue
        End Get
        Set(value As Integer)
            VehicleSNTextBox.Text = value
            vsnValue = value
        End Set
    End Property

    Private Sub ToolStripButtonSave_Click(sender As Object, e As EventArgs)
        Try
            ChangeState(False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonSave_Click")
        End Try
    End Sub

    Private Sub ToolStripButtonChange_Click(sender As Object, e As EventArgs) Handles ToolStripButtonChange.Click
        Try
            ' The caption doubles as a second state flag: "修改" starts editing and "确定" commits.
            Select Case ToolStripButtonChange.Text
                Case "修改"
                    '如果当前状态是未知，确实可以修改，设置可输入状态为真  
                    If currentState = enumCurrentState.无 Then
                        currentState = enumCurrentState.修改
                        ToolStripButtonChange.Text = "确定"
                        '设置输入状态 
                        ChangeState(True)
                    End If
                Case "确定"
                    ' If validation fails, the state, caption and enabled inputs stay as they are,
                    ' so the user can correct the fields and click again.
                    If currentState = enumCurrentState.修改 Then
                        '检查输入合法性
                        If CheckIllegInput() = True Then
                            '设置输入状态 
                            ChangeState(False)
                            ' The state and caption are reset before the item is built. If
                            ' GetClassDriverFromTextBox returns Nothing, the form is already back
                            ' in 无 with the inputs disabled.
                            currentState = enumCurrentState.无
                            ToolStripButtonChange.Text = "修改"
                            '发送修改指令
                            '获取界面中的数据
                            Dim item = GetClassDriverFromTextBox()
                            If item IsNot Nothing Then
                                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.CmdDriver, "update," & item.ToString)
                            Else
                                MsgBox("修改失败，请重试")
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonChange_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Toggles only the editable driver fields. OtherTextBox, VehicleSNTextBox, TextBoxDriverCardID
    ''' and TextBoxVNO keep their enabled state whatever b is.
    ''' </summary>
    Public Sub ChangeState(b As Boolean)
        DriverAddressTextBox.Enabled = b
        DriverCardTextBox.Enabled = b
        DriverIDTextBox.Enabled = b
        DriverMobileTelephoneTextBox.Enabled = b
        ComboBoxDriverName.Enabled = b
        DriverPhoneTextBox.Enabled = b
        DriverZhengShuTextBox.Enabled = b
    End Sub

    Private Sub ToolStripButtonAdd_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAdd.Click
        Try
            Select Case ToolStripButtonAdd.Text
                Case "添加"
                    '如果当前状态是未知，确实可以添加，设置可输入状态为真
                    If currentState = enumCurrentState.无 Then
                        currentState = enumCurrentState.添加
                        ToolStripButtonAdd.Text = "确定"
                        '设置输入状态 
                        ChangeState(True)
                        ' Loading a new ClassDriver replaces whatever driver was shown with that
                        ' object's values, except that Vehiclesn is preset from Vsn.
                        Dim item As New ClassDriver
                        '赋默认值
                        item.Vehiclesn = Vsn
                        SetTextBoxFromClassDriver(item)
                    End If
                Case "确定"
                    If currentState = enumCurrentState.添加 Then
                        '检查输入合法性
                        If CheckIllegInput() = True Then
                            '设置输入状态 
                            ChangeState(False)
                            currentState = enumCurrentState.无
                            ToolStripButtonAdd.Text = "添加"
                            '发送添加指令
                            '获取界面中的数据
                            Dim item = GetClassDriverFromTextBox()
                            If item IsNot Nothing Then
                                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.CmdDriver, "add," & item.ToString)
                            Else
                                MsgBox("添加失败，请重试")
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonAdd_Click")
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing cd makes the first member read throw. The Catch logs it, and no control is
    ''' changed.
    ''' </summary>
    Public Sub SetTextBoxFromClassDriver(cd As ClassDriver)
        Try
            With cd
                DriverAddressTextBox.Text = .DriverAddress
                DriverCardTextBox.Text = .DriverICCard
                DriverIDTextBox.Text = .DriverID
                DriverMobileTelephoneTextBox.Text = .DriverMobileTelephone
                ComboBoxDriverName.Text = .DriverName
                DriverPhoneTextBox.Text = .DriverPhone
                DriverZhengShuTextBox.Text = .DriverZhengShu
                OtherTextBox.Text = .Other
                VehicleSNTextBox.Text = .Vehiclesn
                TextBoxDriverCardID.Text = .DriverCardId
                TextBoxVNO.Text = .VehicleNo
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetTextBoxFromClassDriver")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new object on every call and never reads the grid's bound item, so the result
    ''' reflects what is currently typed. CenterSN comes from UserInfo rather than from a control.
    ''' </summary>
    Public Function GetClassDriverFromTextBox() As ClassDriver
        Try
            Dim cd As New ClassDriver
            With cd
                .CenterSN = UserInfo.CenterSN
                .DriverAddress = Trim(DriverAddressTextBox.Text)
                .DriverICCard = Trim(DriverCardTextBox.Text)
                ' DriverID, Vehiclesn and VehicleNo are not trimmed, unlike the other fields.
                .DriverID = DriverIDTextBox.Text
                .DriverMobileTelephone = Trim(DriverMobileTelephoneTextBox.Text)
                .DriverName = Trim(ComboBoxDriverName.Text)
                .DriverPhone = Trim(DriverPhoneTextBox.Text)
                .DriverZhengShu = Trim(DriverZhengShuTextBox.Text)
                .Other = Trim(OtherTextBox.Text)
                ' The text is converted implicitly. If the conversion throws, the Catch logs it
                ' and the function returns Nothing, which callers report with a MsgBox.
                .Vehiclesn = VehicleSNTextBox.Text
                .DriverCardId = Trim(TextBoxDriverCardID.Text)
                .VehicleNo = TextBoxVNO.Text
            End With
            Return cd
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassDriverFromTextBox")
        End Try
        Return Nothing
    End Function
    '检查输入值的合法性

    Public Function CheckIllegInput() As Boolean
        Try
            If Trim(DriverCardTextBox.Text).Length < 3 Then
                MsgBox("卡号输入不合法，至少三位", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                DriverCardTextBox.Focus()
                Return False
            End If
            If Trim(ComboBoxDriverName.Text).Length < 2 Then
                MsgBox("姓名输入不合法，至少二位", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                ComboBoxDriverName.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckIllegInput")
        End Try
    End Function
    '显示表指令状态
    Public Sub ShowStateStrMsgbox()
        ' Enum.GetName supplies the member name, for example 修改, which is placed into the message.
        MsgBox(String.Format("正在{0}状态，请取消", System.Enum.GetName(GetType(enumCurrentState), currentState)))
    End Sub

    '删除
    Private Sub ToolStripButtonDelete_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDelete.Click
        Try
            ' The text is converted to a number to compare it with -1. A value of -1 ends the
            ' handler without sending anything, and non-numeric text throws, which the Catch logs.
            If DriverIDTextBox.Text = -1 Then
                Exit Sub
            End If
            Dim item = GetClassDriverFromTextBox()
            If item IsNot Nothing Then
                ' Sends whatever the text boxes show, which is the last driver loaded from the
                ' grid or combo, plus any edits made since.
                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.CmdDriver, "delete," & item.ToString)
            Else
                MsgBox("删除失败，请重试")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonDelete_Click")
        End Try
    End Sub

    Private Sub ClassDriverDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles ClassDriverDataGridView.CellClick

    End Sub

    Private Sub ComboBoxDriverName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxDriverName.SelectedIndexChanged
        Try
            ' SelectedItem is a ClassDriver because the combo's DataSource is the driver list.
            Dim cd As ClassDriver = ComboBoxDriverName.SelectedItem
            SetTextBoxFromClassDriver(cd)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ComboBoxDriverName_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Sends the list request through FrmMain with string arguments instead of the EnumCommCmd
        ' form used by the other buttons.
        FrmMain.SendMsgToComm("cmddriver", "list")
    End Sub

    Private Sub ClassDriverDataGridView_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles ClassDriverDataGridView.DataBindingComplete
        ' Headers are reapplied after every rebind from ShowDriver and after every sort, so both
        ' events call the same helper.
        DisplayDatagridViewHeader(ClassDriverDataGridView)
    End Sub

    ''' <summary>
    ''' Runs whatever currentState is, so selecting a row during an add or change replaces the
    ''' values typed so far.
    ''' </summary>
    Private Sub ClassDriverDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ClassDriverDataGridView.SelectionChanged
        Try
            With ClassDriverDataGridView
                If .SelectedRows.Count > 0 Then
                    Dim row = .SelectedRows(0)
                    ' DataBoundItem is the ClassDriver object from the list bound in ShowDriver.
                    Dim cd As ClassDriver = row.DataBoundItem
                    SetTextBoxFromClassDriver(cd)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriverDataGridView_CellContentClick")
        End Try

    End Sub

    Private Sub ClassDriverDataGridView_Sorted(sender As Object, e As EventArgs) Handles ClassDriverDataGridView.Sorted
        DisplayDatagridViewHeader(ClassDriverDataGridView)
    End Sub

    Private Sub ToolStripLabelDeleteDb_Click(sender As Object, e As EventArgs) Handles ToolStripLabelDeleteDb.Click
        Try
            If DriverIDTextBox.Text = -1 Then
                Exit Sub
            End If
            Dim item = GetClassDriverFromTextBox()
            If item IsNot Nothing Then
                ' Same input and guard as the delete button, but sends the "deletedb" command
                ' word.
                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.CmdDriver, "deletedb," & item.ToString)
            Else
                MsgBox("删除失败，请重试")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripButtonDelete_Click")
        End Try
    End Sub

    Private Sub ButtonBindVno_Click(sender As Object, e As EventArgs) Handles ButtonBindVno.Click
        Try
            ' A vehicle must be chosen first; otherwise the user is prompted and nothing is sent.
            Dim cvi As ClassVehicleInfo = ComboBoxVnoList.SelectedItem
            If cvi IsNot Nothing Then
                Dim cd = GetClassDriverFromTextBox()
                If cd IsNot Nothing Then
                    '更新车辆编号与司机关系
                    cd.Vehiclesn = cvi.vehiclesn
                    cd.VehicleNo = cvi.VehicleNO
                    ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.CmdDriver, "updatedv," & cd.ToString)
                Else
                    MsgBox("修改失败，请重试")
                End If
            Else
                MsgBox("请选择一个车")
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonBindVno_Click")
            ' Unlike most handlers, this one also tells the user that the operation failed after
            ' logging it.
            MsgBox("修改失败，请重试")
        End Try

    End Sub


    Private Sub 导出EXCELToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ' The grid is exported as shown, including its current sort order.
        ExportDataGridViewToExcel(ClassDriverDataGridView, "司机列表", "司机列表")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ExportDataGridViewToTxtFile(ClassDriverDataGridView, "司机列表")
    End Sub
End Class
