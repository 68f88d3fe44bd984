' Lists driver records in a grid and lets the user add, modify, delete or rebind a driver to a
' vehicle. Selecting a grid row or a name in the combo box copies that ClassDriver into the text
' boxes through SetTextBoxFromClassDriver. Each action rebuilds a ClassDriver from the boxes with
' GetClassDriverFromTextBox and sends it as a command prefix plus cd.ToString to
' ModuleSendMsgToComm. The form does not edit its list locally; ShowDriver must be called to
' re-read FrmMain.DriverManager.GetCDList. Add and modify take two clicks each and share
' currentState, so only one of them can be in progress at a time.
Option Strict On
Imports WindowsControlLibrary

Public Class FormDriverManager
    ''' <summary>
    ''' Edit mode used by the add and modify buttons; 无 means idle, and a new add or modify can only
    ''' start from it.
    ''' </summary>
    Private Enum enumCurrentState
        无
        添加
        修改
        删除
    End Enum
    Private currentState As enumCurrentState
    ''' <summary>
    ''' True while SetTextBoxFromClassDriver writes the boxes, so that changing
    ''' ComboBoxDriverName.Text there is not handled again as a user's name selection.
    ''' </summary>
    Private fillingFields As Boolean
    ''' <summary>
    ''' 'load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormDriverManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Start read-only; the fields unlock only after an add or modify click.
            ChangeState(False)
            ShowDriver()
            ' The name combo uses the same driver list as the grid, so picking a name fills every
            ' field from that driver.
            ComboBoxDriverName.DataSource = FrmMain.DriverManager.GetCDList
            ComboBoxDriverName.DisplayMember = "DriverName"
            ' Vehicles come from a Hashtable, converted to a list so the combo box can bind to it
            ' and show VehicleNO.
            Dim l = ConvertHashtableToList(FrmMain.vehiclelist)
            Me.ComboBoxVnoList.DataSource = l
            Me.ComboBoxVnoList.DisplayMember = "VehicleNO"
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormDriverManager_Load")
        End Try
    End Sub

    Public Sub ShowDriver()
        Try
            With Me.ClassDriverBindingSource
                ' Clearing the source first makes the binding drop the old list, so the grid
                ' re-reads it even when GetCDList returns the same list object;
                ' ResetBindings(True) also refreshes column metadata.
                .DataSource = Nothing
                .DataSource = FrmMain.DriverManager.GetCDList
                .ResetBindings(True)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormDriverManager_Load")
        End Try
    End Sub
    ''' <summary>
    ''' 选中
    ''' </summary>
    ''' <param name="vsn"></param>
    ''' <remarks></remarks>
    Public Sub SelectDriver(ByVal vsn As Integer)
        ' A negative index means no row has this VehicleSN in its VehicleSN column, and then the
        ' selection is left unchanged.
        Dim ind As Integer = GetDataGridViewRowIndex(ClassDriverDataGridView, "VehicleSN", CStr(vsn))
        If ind >= 0 Then
            With ClassDriverDataGridView
                .Rows(ind).Selected = True
            End With
        End If
    End Sub
    Private vsnValue As Integer
    Public Property Vsn As Integer
        Get
            Return vsnValue
        End Get
        Set(value As Integer)
            ' Setting Vsn also writes the vehicle number box, and a later add copies this value
            ' into the new blank driver.
            VehicleSNTextBox.Text = CStr(value)
            vsnValue = value
        End Set
    End Property

#Region "菜单按钮"

    Private Sub ToolStripButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ChangeState(False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonSave_Click")
        End Try
    End Sub
    ''' <summary>
    ''' 修改
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonChange.Click
        Try
            Dim str = ToolStripButtonChange.Text
            ' The button's caption acts as the click's phase: "修改" starts editing, "确定" confirms
            ' it.
            Select Case str
                Case "修改"
                    ' Ignored while an add is in progress, so the two flows never share the
                    ' unlocked fields.
                    If currentState <> enumCurrentState.无 Then Return
                    currentState = enumCurrentState.修改
                    ToolStripButtonChange.Text = "确定"
                    ChangeState(True)
                Case "确定"
                    If currentState <> enumCurrentState.修改 Then Return
                    ' On a failed check the state stays 修改 and the caption stays "确定", so the user
                    ' can correct the fields and confirm again.
                    If CheckIllegInput() Then
                        ChangeState(False)
                        currentState = enumCurrentState.无
                        ToolStripButtonChange.Text = "修改"
                        ' The fields are already locked and the state reset at this point, so if
                        ' building the driver fails, only the message is shown and editing must be
                        ' restarted.
                        Dim cd As ClassDriver = GetClassDriverFromTextBox()
                        If cd IsNot Nothing Then
                            ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.cmddriver, "update," & cd.ToString)
                        Else
                            MsgBox("修改失败，请重试")
                        End If
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonChange_Click")
        End Try
    End Sub
    ''' <summary>
    ''' 改变状态 可编辑和禁止编辑
    ''' </summary>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Public Sub ChangeState(ByVal b As Boolean)
        With Me
            .DriverAddressTextBox.Enabled = b
            .DriverCardTextBox.Enabled = b
            .DriverIDTextBox.Enabled = b
            .DriverMobileTelephoneTextBox.Enabled = b
            .ComboBoxDriverName.Enabled = b
            .DriverPhoneTextBox.Enabled = b
            .DriverZhengShuTextBox.Enabled = b
        End With
    End Sub
    ''' <summary>
    ''' 添加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAdd.Click
        Try
            Dim str = ToolStripButtonAdd.Text
            Select Case str
                Case "添加"
                    If currentState <> enumCurrentState.无 Then
                        Return
                    Else
                        currentState = enumCurrentState.添加
                    End If
                    ToolStripButtonAdd.Text = "确定"
                    ChangeState(True)
                    ' A new blank ClassDriver carrying the current Vsn clears the fields, keeping
                    ' only the vehicle number ready for entry.
                    Dim tempcd As New ClassDriver
                    tempcd.VehicleSN = Vsn
                    SetTextBoxFromClassDriver(tempcd)
                Case "确定"
                    Dim cd As ClassDriver = Nothing
                    If currentState <> enumCurrentState.添加 Then Return
                    ' Same confirm rules as modify: a failed check leaves the add open, a passed
                    ' check locks the fields before the driver is built.
                    If CheckIllegInput() Then
                        ChangeState(False)
                        currentState = enumCurrentState.无
                        ToolStripButtonAdd.Text = "添加"

                        cd = GetClassDriverFromTextBox()
                        If cd IsNot Nothing Then
                            ' The "add," prefix tells the receiver which action to take; the
                            ' payload format is whatever ClassDriver.ToString produces.
                            ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.cmddriver, "add," & cd.ToString)
                        Else
                            MsgBox("添加失败，请重试")
                        End If

                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonAdd_Click")
        End Try
    End Sub

    Public Sub SetTextBoxFromClassDriver(cd As ClassDriver)
        Try
            ' Reset in Finally so a failure while filling cannot leave combo selections ignored
            ' for good.
            fillingFields = True
            ' A Nothing driver throws here; the exception is only logged and the boxes keep what
            ' they had so far.
            With cd
                DriverAddressTextBox.Text = .DriverAddress
                DriverCardTextBox.Text = .DriverICCard
                DriverIDTextBox.Text = CStr(.DriverID)
                DriverMobileTelephoneTextBox.Text = .DriverMobileTelephone
                ComboBoxDriverName.Text = .DriverName
                DriverPhoneTextBox.Text = .DriverPhone
                DriverZhengShuTextBox.Text = .DriverZhengShu
                OtherTextBox.Text = .Other
                VehicleSNTextBox.Text = CStr(.VehicleSN)
                TextBoxDriverCardID.Text = .DriverCardId
                TextBoxVNO.Text = .VehicleNo
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetTextBoxFromClassDriver")
        Finally
            fillingFields = False
        End Try
    End Sub
    Public Function GetClassDriverFromTextBox() As ClassDriver
        Try
            Dim cd As New ClassDriver
            With cd
                .CenterSN = FrmMain.UserInfo.CenterSN
                .DriverAddress = Trim(DriverAddressTextBox.Text)
                .DriverICCard = Trim(DriverCardTextBox.Text)
                ' CInt throws on empty or non-numeric ID or vehicle number text; the Catch then
                ' returns Nothing, which every caller reports as a failure message.
                .DriverID = CInt(DriverIDTextBox.Text)
                .DriverMobileTelephone = Trim(DriverMobileTelephoneTextBox.Text)
                .DriverName = Trim(ComboBoxDriverName.Text)
                .DriverPhone = Trim(DriverPhoneTextBox.Text)
                .DriverZhengShu = Trim(DriverZhengShuTextBox.Text)
                .Other = Trim(OtherTextBox.Text)
                .VehicleSN = CInt(VehicleSNTextBox.Text)
                .DriverCardId = Trim(TextBoxDriverCardID.Text)
                .VehicleNo = TextBoxVNO.Text
            End With
            Return cd
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassDriverFromTextBox")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Example: card " 12 " trims to "12", length 2, below 3, so the card box gets focus and False
    ''' is returned before the name is checked.
    ''' </summary>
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
            ' No Return in this branch, so after logging the function returns the default False
            ' and the confirm step is treated as a failed check.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckIllegInput")
        End Try
    End Function

    Public Sub ShowStateStrMsgbox()
        ' Shows the current state by its enum member name, found with System.Enum.GetName.
        MsgBox(String.Format("正在{0}状态，请取消", System.Enum.GetName(GetType(enumCurrentState), currentState)))
    End Sub

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDelete.Click
        Try
            ' A driver ID of -1 stops the delete before anything is sent; text that is not numeric
            ' makes CDbl throw, and the exception is logged.
            If CDbl(DriverIDTextBox.Text) = -1 Then Exit Sub
            Dim cd As ClassDriver = GetClassDriverFromTextBox()
            If cd IsNot Nothing Then
                ' Sends the whole driver rebuilt from the boxes, so unsaved edits in the boxes are
                ' sent as well.
                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.cmddriver, "delete," & cd.ToString)
            Else
                MsgBox("删除失败，请重试")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonDelete_Click")
        End Try
    End Sub
    ''' <summary>
    ''' 列表点击
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ClassDriverDataGridView_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ClassDriverDataGridView.CellClick

    End Sub
    ''' <summary>
    ''' 下拉菜单 选择改变
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxDriverName_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBoxDriverName.SelectedIndexChanged
        Try
            ' Skips changes to the combo made by SetTextBoxFromClassDriver itself, which would
            ' otherwise run the fill again from inside the fill.
            If fillingFields Then Return
            ' SelectedItem is a ClassDriver because the combo is bound to GetCDList in Load.
            Dim cd = CType(ComboBoxDriverName.SelectedItem, ClassDriver)
            SetTextBoxFromClassDriver(cd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboBoxDriverName_SelectedIndexChanged")
        End Try
    End Sub

#End Region
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        ' Asks for the driver list by sending the command name as a string, not through
        ' ModuleSendMsgToComm.
        FrmMain.SendMsgToComm("cmddriver", "list")
    End Sub

#Region "datagridview"
    Private Sub ClassDriverDataGridView_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles ClassDriverDataGridView.DataBindingComplete
        ' Runs again after every binding pass, including each one triggered by ShowDriver.
        DisplayDatagridViewHeader(ClassDriverDataGridView)
    End Sub

    Private Sub ClassDriverDataGridView_SelectionChanged(sender As Object, e As System.EventArgs) Handles ClassDriverDataGridView.SelectionChanged
        Try
            ' Only the first selected row is shown; with nothing selected the boxes keep their
            ' last values.
            If ClassDriverDataGridView.SelectedRows.Count > 0 Then
                Dim dgvr As DataGridViewRow = ClassDriverDataGridView.SelectedRows(0)
                Dim cd = CType(dgvr.DataBoundItem, ClassDriver)
                SetTextBoxFromClassDriver(cd)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDriverDataGridView_CellContentClick")
        End Try
    End Sub

    Private Sub ClassDriverDataGridView_Sorted(sender As Object, e As System.EventArgs) Handles ClassDriverDataGridView.Sorted
        DisplayDatagridViewHeader(ClassDriverDataGridView)
    End Sub

    Private Sub ToolStripLabelDeleteDb_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripLabelDeleteDb.Click
        Try
            ' Same -1 check as delete, and the same payload, but sent under the "deletedb,"
            ' prefix.
            If CDbl(DriverIDTextBox.Text) = -1 Then Exit Sub
            Dim cd As ClassDriver = GetClassDriverFromTextBox()
            If cd IsNot Nothing Then
                ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.cmddriver, "deletedb," & cd.ToString)
            Else
                MsgBox("删除失败，请重试")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripButtonDelete_Click")
        End Try
    End Sub

#End Region

    Private Sub ButtonBindVno_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBindVno.Click
        Try
            ' The vehicle combo is bound to ClassVehicleInfo items in Load; Nothing means no
            ' vehicle is chosen.
            Dim selvi = CType(ComboBoxVnoList.SelectedItem, ClassVehicleInfo)
            If selvi Is Nothing Then
                MsgBox("请选择一个车")
            Else
                Dim cd As ClassDriver = GetClassDriverFromTextBox()
                If cd IsNot Nothing Then
                    ' The vehicle fields from the boxes are replaced with the chosen vehicle's
                    ' before sending, so the vehicle number box itself does not need editing.
                    cd.VehicleSN = selvi.Vsn
                    cd.VehicleNo = selvi.VehicleNO
                    ModuleSendMsgToComm.SendMsgToComm(EnumCommCmd.cmddriver, "updatedv," & cd.ToString)
                Else
                    MsgBox("修改失败，请重试")
                End If


            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonBindVno_Click")
        End Try

    End Sub

    Private Sub 导出EXCELToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出EXCELToolStripMenuItem.Click
        ' Exports what the grid shows, in its current sort order, with "司机列表" passed as the names.
        ExportDataGridViewToExcel(Me.ClassDriverDataGridView, "司机列表", "司机列表")
    End Sub

    Private Sub 导出TXTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导出TXTToolStripMenuItem.Click
        ExportDataGridViewToTxtFile(Me.ClassDriverDataGridView, "司机列表")
    End Sub
End Class
