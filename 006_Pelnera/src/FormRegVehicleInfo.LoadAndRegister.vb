' Runs the vehicle registration form: it fills the dropdowns from enum names and enables buttons
' according to the current user's rights. It also loads the vehicle list from a pool thread, which
' hands the work back to the UI thread. Clicking a grid row looks up that vehicle by its VSN and
' shows it in the edit fields. The add button works in two steps, "添加" then "确定". The first click
' shows a default record and locks the grid, modify and delete. The second click validates the
' record and sends an add command, while modify sends an update command.
Imports WindowsControlLibrary

Partial Public Class FormRegVehicleInfo
    Inherits WindowsControlLibrary.MyControls.YWinForm

    Private Sub FormRegVehicleInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub FormRegVehicleInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            FillEnumNameLists(ComboBoxCarColor, ComboBoxCarModel, ComboBoxVehicleType, ComboBoxSex)
            InitBtnState()
            DataGridViewList.AllowUserToOrderColumns = False
            btnRegNew.Text = "添加"
            ' With vehicleExist false, a confirmed add sends "cmdvreginfo,add" instead of
            ' "cmdvreginfo,addexist".
            vehicleExist = False
            LabelVehicleName.Tag = PublicClass.ComboxDisplayTypeCn.车牌号
            ' The list is loaded on a thread-pool thread, so FrmRegVehicleList sees InvokeRequired
            ' as true and posts the grid work to the UI thread.
            Threading.ThreadPool.QueueUserWorkItem(AddressOf FrmRegVehicleList)
        Catch ex As Exception
            MsgBox(ex.Message + "Load")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the lists of car colour, car model, vehicle type and sex of a vehicle form (this one and
    ''' FrmRegVehicle, whose lists have the same names).
    ''' </summary>
    Friend Shared Sub FillEnumNameLists(ComboBoxCarColor As ComboBox, ComboBoxCarModel As ComboBox, ComboBoxVehicleType As ComboBox, ComboBoxSex As ComboBox)
        ' Each list is cleared before AddRange, so a repeated call does not duplicate entries. The
        ' items are the enum member names as strings, in declaration order.
        Dim Names As String()
        Names = [Enum].GetNames(GetType(WindowsControlLibrary.EnumCarColor))
        With ComboBoxCarColor.Items
            .Clear()
            .AddRange(Names)
        End With
        Names = [Enum].GetNames(GetType(WindowsControlLibrary.GBPlatform.EnumGBVehicleType))
        With ComboBoxCarModel.Items
            .Clear()
            .AddRange(Names)
        End With
        Names = [Enum].GetNames(GetType(NetLibrary.EnumCarTypeCn))
        With ComboBoxVehicleType.Items
            .Clear()
            .AddRange(Names)
        End With

        Names = [Enum].GetNames(GetType(NetLibrary.EnumSex))
        With ComboBoxSex.Items
            .Clear()
            .AddRange(Names)
        End With
    End Sub


    ''' <summary>
    ''' Each control's Enabled state follows the matching permission flag of FrmMain.UserInfo.
    ''' Re-enabling the grid also undoes the lock set by the first click of btnRegNew.
    ''' </summary>
    Public Sub InitBtnState()
        Dim info As WindowsControlLibrary.ClassUserInfo = FrmMain.UserInfo ''当前用户

        DataGridViewList.Enabled = True
        btnDelete.Enabled = info.DelVehicle
        btnRegNew.Enabled = info.AddVehicle
        DateTimePickerEndServerTime.Enabled = info.ModifyEndVehicleServerDate
        btnModify.Enabled = info.ModifyVehicle
    End Sub


    Public Sub FrmRegVehicleList()

        If Me.InvokeRequired Then
            ' BeginInvoke queues the call without waiting, so the calling thread returns before
            ' the grid is filled.
            Me.BeginInvoke(New DelegateFrmRegVehicleListInvoke(AddressOf FrmRegVehicleListInvoke))
        Else
            FrmRegVehicleListInvoke()
        End If

    End Sub
    Public Sub FrmRegVehicleListInvoke()
        ' The shared vehicleRegInfolist hashtable is converted to a list before it is displayed.
        FrmRegVehicleListDo(WindowsControlLibrary.ModuleGroupTree.ConvertHashtableToList(FrmMain.vehicleRegInfolist))

    End Sub

    Private Sub DataGridViewList_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewList.CellMouseDown
        Try
            ' The clicked row is recorded even in "确定" mode. Only the display is skipped there, so
            ' the record being entered is not overwritten.
            clickedRow = e.RowIndex
            If btnRegNew.Text = "确定" Then
                Return
            End If
            DisplayFirstRow(e.RowIndex)
        Catch ex As Exception
            MsgBox(ex.Message + "CellMouseDown", MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub DisplayFirstRow(ByVal rowindex As Integer)
        Try
            ' The header row reports -1.
            If rowindex = -1 Then
                Return
            End If
            If (DataGridViewList.RowCount <= 0) Then
                Return
            End If
            ' The VSN cell is the key into FrmMain.vehicleRegInfolist. If the VSN is not found,
            ' the edit fields keep their current contents.
            Dim vsn As Integer = DataGridViewList.Rows(rowindex).Cells("ColumnVsn").Value
            Dim info As ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVsn(vsn, FrmMain.vehicleRegInfolist)
            If info Is Nothing Then
                Return
            Else
                DisplayInTextBox(info)
            End If
        Catch ex As Exception
            ' Errors here are only written to the system log and never shown to the user.
            FrmGisClientNew.SystemLogWrite(ex.Message + "DisplayFirstRow")
        End Try
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        Try
            Dim info As WindowsControlLibrary.ClassVehicleInfo = GetVehicleInfoFromTextBox()
            ' mdyClick is set only after validation passes and the update is sent. IsMdyClick
            ' exposes this flag to other code.
            If VerifyRecord() Then
                Dim sendstr As String = FormatVehicleInfoToStr(info)
                mdyClick = True
                FrmMain.SendMsgToComm("cmdvreginfo,update", sendstr)
                FrmGisClientNew.SystemLogWrite("修改车辆" + txtVehicleNO.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "Modi", MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub RemoveRowFromDataGridView(ByVal vsn As Integer)
        ' Only the first row with a matching VSN is removed. Row 0 is then shown, and
        ' DisplayFirstRow returns early if the grid is now empty.
        For Each dr As DataGridViewRow In DataGridViewList.Rows
            If dr.Cells("ColumnVsn").Value = vsn Then
                DataGridViewList.Rows.Remove(dr)
                Exit For
            End If
        Next
        DisplayFirstRow(0)
    End Sub

    Public Function IsMdyClick() As Boolean
        Return mdyClick
    End Function

    ''' <summary>
    ''' The record a new vehicle starts from, in this form and in FrmRegVehicle.
    ''' </summary>
    Friend Shared Function NewVehicleInfo() As ClassVehicleInfo
        Dim info As WindowsControlLibrary.ClassVehicleInfo = New WindowsControlLibrary.ClassVehicleInfo
        ' A record created now gets a service end date exactly one year later, for example
        ' registered on 5 March with service ending on 5 March of the next year.
        info.RegisterTime = Now()
        info.endSerVerTime = DateAdd(DateInterval.Year, 1, Now())
        info.Sex = EnumSex.男
        info.VehicleType = EnumCarTypeCn.轿车
        info.CarModel = 20
        info.CarColor = [Enum].GetName(GetType(WindowsControlLibrary.EnumCarColor), EnumCarColor.白)
        Return info
    End Function

    Private Sub btnRegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegNew.Click
        Try
            Dim per As String = btnRegNew.Text

            ' The first click fills the edit fields with defaults and blocks grid selection,
            ' modify and delete until the second click.
            If per = "添加" Then
                DisplayInTextBox(NewVehicleInfo())
                btnRegNew.Text = "确定"
                DataGridViewList.Enabled = False
                btnModify.Enabled = False
                btnDelete.Enabled = False
                Return
            End If
            If per = "确定" Then
                InitBtnState()

                Dim info As WindowsControlLibrary.ClassVehicleInfo = GetVehicleInfoFromTextBox()
                If VerifyRecord() Then
                    Dim sendstr As String = FormatVehicleInfoToStr(info)
                    ' vehicleExist chooses between the "addexist" and "add" commands and is reset
                    ' to false once the command is sent.
                    If vehicleExist Then

                        FrmMain.SendMsgToComm("cmdvreginfo,addexist", sendstr)
                    Else
                        FrmMain.SendMsgToComm("cmdvreginfo,add", sendstr)
                    End If
                    FrmGisClientNew.SystemLogWrite("添加车辆" + txtVehicleNO.Text)
                    ' The button text returns to "添加" only when validation passes, so a failed
                    ' check leaves the form waiting for another "确定".
                    btnRegNew.Text = "添加"
                    vehicleExist = False
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message + "BtnRegNew", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
