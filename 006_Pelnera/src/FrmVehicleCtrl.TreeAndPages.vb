' Builds the vehicle group tree and fills the command-parameter combo boxes when the form is
' created, then serves callers that check or uncheck vehicle nodes, recolour a vehicle node by
' online status and bring one tab page forward in either of two tab controls. Tree searches
' recurse through child nodes, treat nodes whose Tag equals the vehicle node-type string as
' vehicles and match them by Text. selectedVehicleType decides which set of interval controls is
' shown. ButtonparaqueryClick turns each ticked query checkbox into its own QuerySend call.
Imports WindowsControlLibrary

Partial Public Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>
    ''' ChangeDisplayByVehicleType shows the GPS interval controls for every value except 手机定位, so
    ''' this default starts the form in GPS mode.
    ''' </summary>
    Private selectedVehicleType As EnumCarTypeCn = EnumCarTypeCn.通用车
    Private defaultPlace As String = My.Settings.appServiceAddr

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            ' Needs the controls created by InitializeComponent, so it must stay after that call.
            WindowsControlLibrary.ModuleGroupTree.GroupTreeNewHash(TreeViewVehicleControl, Me, FrmMain.GroupManager.GroupList, FrmMain.vehiclelist)
            ' Combo boxes bound to enum names hold name strings, not enum values.
            ComboBoxComControl.DataSource = [Enum].GetNames(GetType(WindowsControlLibrary.EnumComControlType))
            ComboBoxTaxiMsgSex.DataSource = [Enum].GetNames(GetType(NetLibrary.EnumSex))

            ' Builds the turn-angle list 5, 10, …, 85 in steps of 5, which gives 17 byte items.
            Dim angle As Integer = 5
            Dim angles(0) As Byte
            ' Shrinks the one-element array to zero length, so each loop pass grows it by exactly
            ' one slot and writes into that last slot.
            ReDim Preserve angles(-1)
            While angle < 90
                ReDim Preserve angles(angles.Length)
                angles(angles.Length - 1) = CByte(angle)
                angle = angle + 5
            End While
            ComboBoxGuaiDian.DataSource = angles
            ComboBoxCorrect.DataSource = [Enum].GetNames(GetType(WindowsControlLibrary.EnumCmdCorrectTimeMode0))
        Catch ex As Exception
            ' Any setup failure is logged and construction continues, so the combo boxes after the
            ' failing line may stay empty.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmVehicleCtrl_Load")
        End Try
    End Sub

    Private Sub FrmVehicleCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Exit Sub in the recursive search only leaves the current level, so vehicle nodes with the
    ''' same number under other groups are checked as well.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSel(ByVal vno As String)
        ' Every root node and its subtree are searched.
        For Each rootNode As TreeNode In Me.TreeViewVehicleControl.Nodes
            Me.TreeViewVehicleCtrlSelect(vno, rootNode)
        Next

    End Sub
    ''' <summary>
    ''' Vehicle-tagged nodes are compared and never descended into, and every other node is searched
    ''' recursively.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSelect(ByVal vno As String, ByVal tn As TreeNode)
        Try
            For Each n As TreeNode In tn.Nodes
                If n.Tag = GetCheckedNodeTypeStr(EnumCheckedNodeType.vehicle) Then
                    With n
                        If .Text = vno Then
                            .Checked = True
                            ' Parent can be used here because the node came from tn.Nodes, and
                            ' ExpandAll plus EnsureVisible scroll the checked vehicle into view.
                            .Parent.ExpandAll()
                            .EnsureVisible()
                            Exit Sub
                        End If
                    End With

                Else
                    TreeViewVehicleCtrlSelect(vno, n)
                End If

            Next
        Catch ex As Exception
            ' An error stops the search in this subtree only, and callers higher up carry on with
            ' their remaining nodes.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TreeViewVehicleCtrlSelect")
        End Try

    End Sub
    ''' <summary>
    ''' Runs one full-tree search per number and never clears earlier checks, so checks build up
    ''' until TreeViewVehicleCtrlUncheckAll is called.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSel(ByVal vno As List(Of String))
        For Each vvno As String In vno
            Me.TreeViewVehicleCtrlSel(vvno)
        Next
    End Sub
    ''' <summary>
    ''' 设置树颜色
    ''' </summary>
    ''' <param name="vGroup">车组group</param>
    ''' <param name="vId">车vid</param>
    ''' <param name="vOnline">在线状态在线为空离线为非空</param>
    ''' <remarks></remarks>
    Public Sub SetColor(ByVal vGroup As String, ByVal vId As String, ByVal vOnline As String)
        Try
            ' Looks nodes up by key, so the group must be a root node named vGroup and the vehicle
            ' its direct child named vId. A missing key gives Nothing, and the resulting error is
            ' caught below.
            With Me.TreeViewVehicleControl.Nodes(vGroup).Nodes(vId)
                ' Only the exact strings 在线 and 离线 change the colour, and any other value leaves
                ' it as it was.
                Select Case vOnline
                    Case "在线"
                        .ForeColor = Color.Blue
                    Case "离线"
                        .ForeColor = Color.Black
                End Select

            End With
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "setcol")
        End Try

    End Sub

    Private Sub RadioButtonParaQuery_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonParaQuery.CheckedChanged
        ' CheckedChanged also fires on uncheck, so the tab switches only when this button becomes
        ' checked.
        If RadioButtonParaQuery.Checked Then
            Me.ShowTab("ClassMyTabPageParaQuery")
        End If
    End Sub

    ''' <summary>
    ''' Matches pages by Name. If no page matches, every page is hidden and none is selected, and
    ''' all errors are silently swallowed.
    ''' </summary>
    Public Sub ShowTab(ByVal ClassMyTabPageName As String)
        Try
            With TabControlCmdPara
                For Each tp As TabPage In .TabPages
                    With tp
                        If .Name = ClassMyTabPageName Then
                            TabControlCmdPara.SelectTab(ClassMyTabPageName)
                            .Show()
                        Else
                            .Hide()
                        End If
                    End With
                Next
                .Update()
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same show-one-hide-the-rest logic as ShowTab, applied to TabControlCmdSelect.
    ''' </summary>
    Public Sub ShowTabForMenu(ByVal ClassMyTabPageName As String)
        Try
            With TabControlCmdSelect
                For Each tp As TabPage In .TabPages
                    With tp
                        If .Name = ClassMyTabPageName Then
                            TabControlCmdSelect.SelectTab(ClassMyTabPageName)
                            .Show()
                        Else
                            .Hide()
                        End If
                    End With
                Next
                .Update()
            End With
        Catch ex As Exception

        End Try

    End Sub
    Private Sub RadioButtonSetInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSetInterval.CheckedChanged
        If RadioButtonSetInterval.Checked Then
            ShowTab("ClassMyTabPageSetInterval")
        End If
    End Sub

    Private Sub ChangeDisplayByVehicleType()
        Try
            Select Case selectedVehicleType
                Case EnumCarTypeCn.手机定位
                    SetIntervalMobile(True)
                    SetIntervalGps(False)
                Case Else
                    SetIntervalMobile(False)
                    SetIntervalGps(True)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ChangeDisplayByVehicleType")
        End Try
    End Sub
    Private Sub SetIntervalMobile(ByVal b As Boolean)
        With ComboBoxMobileInterval
            .Visible = b
            ' Places the combo box to the right of the group box's centre, for example X=10 and
            ' Width=200 gives X=120. The label ends at the centre (110 minus its width), and both
            ' sit 30 pixels above the vertical middle. CInt rounds the Double that the division
            ' yields.
            .Location = New Point(CInt(GroupBoxInterval.Location.X + GroupBoxInterval.Width / 2 + 10), CInt(GroupBoxInterval.Location.Y + GroupBoxInterval.Height / 2 - 30))
        End With
        With LabelMobileInteral
            .Visible = b
            .Location = New Point(CInt(GroupBoxInterval.Location.X + GroupBoxInterval.Width / 2 - LabelMobileInteral.Width), CInt(GroupBoxInterval.Location.Y + GroupBoxInterval.Height / 2 - 30))

        End With
    End Sub
    Private Sub SetIntervalGps(ByVal b As Boolean)
        ' All GPS-side interval inputs are switched together, opposite to the mobile interval
        ' controls.
        LabelGPRS.Visible = b
        TextBoxGPRS.Visible = b
        LabelGPRSNOTE.Visible = b
        LabelGSM.Visible = b
        LabelGSMNOTE.Visible = b
        TextBoxGSM.Visible = b
        LabelNet.Visible = b
        TextBoxNet.Visible = b
        CheckBoxBatch.Visible = b
        TextBoxBatch.Visible = b
        LabelDriverNotLoginInterval.Visible = b
        MaskedTextBoxDriverNotLoginInterval.Visible = b
        LabelEmergencyInterval.Visible = b
        MaskedTextBoxEmergencyInterval.Visible = b
    End Sub
    Public Sub ButtonparaqueryClick()

        ' md carries the Chinese description passed to QuerySend with each query. Every ticked box
        ' sends its own query in this fixed order, and none ticked sends nothing.
        Dim md As String = ""
        If CheckBoxGprs.Checked Then
            md = "车台，查询GPRS间隔"
            Me.QuerySend(EnumQueryCommand.GPRS定位间隔, md)
        End If
        If CheckBoxGsm.Checked Then
            md = "车台，查询GSM间隔"
            Me.QuerySend(EnumQueryCommand.GSM间隔, md)
        End If
        If CheckBoxNetTest.Checked Then
            md = "车台，查询网络测试间隔"
            Me.QuerySend(EnumQueryCommand.心跳间隔, md)
        End If
        If CheckBoxLightStatus.Checked Then
            md = "车台，查询当前指示灯状态"
            Me.QuerySend(EnumQueryCommand.指示灯状态, md)
        End If
        If CheckBoxCurrentIP.Checked Then
            md = "车台，查询当前IP"
            Me.QuerySend(EnumQueryCommand.当前IP, md)
        End If
        If CheckBoxCurrentPort.Checked Then
            md = "车台，查询联网端口"
            Me.QuerySend(EnumQueryCommand.端口号, md)
        End If
        If CheckBoxAPN.Checked Then
            md = "车台，查询APN参数"
            Me.QuerySend(EnumQueryCommand.APN参数, md)

        End If
        If CheckBoxOverSpeed.Checked Then
            md = "车台，查询超速值"
            Me.QuerySend(EnumQueryCommand.超速报警值, md)

        End If
        If CheckBoxGSMCenter.Checked Then
            md = "车台，查询GSM控制中心"
            Me.QuerySend(EnumQueryCommand.GSM控制中心, md)

        End If
        If CheckBoxIsPressed.Checked Then
            md = "车台，查询压缩方式"
            Me.QuerySend(EnumQueryCommand.是否压缩, md)

        End If

    End Sub

    Public Sub TreeViewVehicleCtrlUncheckAll()
        Dim pNode As TreeNode 
        ' Only descendants are unchecked, so each root node keeps its own check state.
        For Each pNode In TreeViewVehicleControl.Nodes
            TreeViewVehicleCtrlUncheckSingle(pNode)
        Next
    End Sub

    ''' <summary>
    ''' Clears depth-first, unchecking each child before its subtree. Every change raises the
    ''' TreeView's check events.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlUncheckSingle(pNode As TreeNode)
        Try
            Dim eachnode As TreeNode
            For Each eachnode In pNode.Nodes
                eachnode.Checked = False
                TreeViewVehicleCtrlUncheckSingle(eachnode)
        Next
        Catch pEx As Exception
            ' Logs through ClassMyLog, unlike the other handlers here, and stops clearing the rest
            ' of this subtree.
            ClassMyLog.WriteException(pEx, TraceEventType.Critical, "TreeViewVehicleCtrlUncheckSingle")
        End Try
    End Sub
End Class
