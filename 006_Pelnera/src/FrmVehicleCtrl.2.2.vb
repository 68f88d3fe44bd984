' Drives a vehicle-control form: the constructor fills the vehicle group tree and several option
' lists, and public methods let other code check vehicles in the tree, recolour a vehicle node by
' online state and switch the visible command tab. The selectedVehicleType field decides which
' interval controls ChangeDisplayByVehicleType shows, and the two SetInterval methods toggle those
' controls. ButtonparaqueryClick turns each ticked query option into a numbered QuerySend call.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading.Thread
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.ModuleEnum
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModuleGroupTree
Imports WindowsControlLibrary.ModuleTreeNode
Imports WindowsControlLibrary.ModuleFormGAOJING
Imports WindowsControlLibrary.MyControls


Partial Public Class FrmVehicleCtrl
    Inherits YWinForm

#Region "设置指令基础信息"

#Region "指令"
    ''' <summary>
    ''' Starts as the enum value numbered 121; ChangeDisplayByVehicleType compares it against 移动热点
    ''' to choose which interval controls appear.
    ''' </summary>
    Private selectedVehicleType As EnumCarTypeCn = CType(121, EnumCarTypeCn)
    Private mvcCall As New ClassMVCCall(Of WeixinOpenResult)(isWriteLog, "", Nothing, "")

#End Region

#Region "cbm"
    Private TaxiMsgNo As String = ""
    Private useCarNum As Integer = 0

#End Region

#End Region


#Region "事件"
    ''' <summary>
    ''' InitializeComponent must run first so that the tree and combo boxes exist before they are
    ''' filled below.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ModuleGroupTree.GroupTreeNewHash(TreeViewVehicleControl, Me, GroupManager.GroupList, vehiclelist)
            ' Binding enum names means each list item is the member name string, not the numeric
            ' value.
            ComboBoxComControl.DataSource = [Enum].GetNames(GetType(EnumComControlType))
            ComboBoxTaxiMsgSex.DataSource = [Enum].GetNames(GetType(EnumSex))
            Dim gai As Integer = 5
            Dim array32(0) As Byte
            ' Dim array32(0) creates one element, so it is shrunk to empty before the loop appends
            ' values.
            System.Array.Resize(array32, 0)
            ' Appends 5, 10, … 85 (17 bytes); 90 fails the test, so it is never added.
            Do While gai < 90
                '2.动态扩展数组 
                System.Array.Resize(array32, array32.Length + 1)
                array32(array32.Length - 1) = CByte(gai)
                gai += 5
            Loop
            ComboBoxGuaiDian.DataSource = array32
            ComboBoxCorrect.DataSource = [Enum].GetNames(GetType(EnumCmdCorrectTimeMode0))

        Catch pEx As Exception
            ' Any failure above is logged and swallowed, so the form still opens, possibly with
            ' some lists left unfilled.
            ClassMyLog.WriteException(pEx, TraceEventType.Critical, "FrmVehicleCtrl_Load")
        End Try
    End Sub
    Private Sub FrmVehicleCtrl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Searches only below the first root node; an empty tree does nothing.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSel(vno as String)
        If TreeViewVehicleControl.Nodes.Count > 0 Then
        TreeViewVehicleCtrlSelect(vno, TreeViewVehicleControl.Nodes(0))
        End If
        
    End Sub
    ''' <summary>
    ''' Depth-first search: nodes tagged as vehicles are matched by Text, and any other node is
    ''' searched recursively.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSelect(vno as String,tn As TreeNode)
        Try
            Dim eachnode As TreeNode
            For Each eachnode In tn.Nodes
                If eachnode.Tag = GetCheckedNodeTypeStr(EnumCheckedNodeType.VEHICLE) Then
                    With eachnode
                        If .Text = vno Then
                            .Checked = True
							' Expanding the parent and scrolling makes the newly checked vehicle
							' visible to the user.
							.Parent.expandall
                            .ensurevisible
                            ' Exit Sub ends only the current recursion level, so the caller's loop
                            ' keeps scanning later branches and a same-named vehicle in another
                            ' group can also be checked.
                            Exit Sub
                        End If
                    End With
                Else
                    TreeViewVehicleCtrlSelect(vno,eachnode)
                End If
            Next
        Catch pEx As Exception
            ClassMyLog.WriteException(pEx, TraceEventType.Critical, "TreeViewVehicleCtrlSelect")
        End Try
    End Sub
    ''' <summary>
    ''' Each plate is searched independently, so every match is checked and nothing is unchecked.
    ''' </summary>
    Public Sub TreeViewVehicleCtrlSel(vno As List(Of String))
        For Each item As String In vno
            TreeViewVehicleCtrlSel(item)
        Next
    End Sub

    Public Sub SetColor(vGroup as string,vId as string,vOnline as String)
        Try
            ' Looks up nodes by key: the group among root nodes, then the vehicle inside it. A
            ' missing key yields Nothing, and the resulting exception is caught and logged.
            Dim tnnode As TreeNode  = TreeViewVehicleControl.Nodes(vGroup).Nodes(vId)
            ' Any status other than these two strings leaves the colour unchanged.
            Select Case vOnline
                Case "在线"
                    tnnode.ForeColor = System.Drawing.Color.Blue
                Case "离线"
                    tnnode.ForeColor = System.Drawing.Color.Black
            End Select
            tnnode = Nothing
        Catch ex As Exception 
            _frmGisClientNew.SystemLogWrite(ex.Message & "setcol")
        End Try
    End Sub
#End Region

#Region "切换显示选项卡"

    Private Sub RadioButtonParaQuery_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonParaQuery.CheckedChanged
        ' CheckedChanged also fires when the button is unchecked, so the tab switches only on the
        ' check.
        If RadioButtonParaQuery.Checked Then
            ShowTab("ClassMyTabPageParaQuery")
        End If

    End Sub
    ''' <summary>
    ''' Selects the page whose Name matches and hides all others; if no name matches, every page
    ''' ends up hidden. Errors are silently ignored.
    ''' </summary>
    Public Sub ShowTab(ClassMyTabPageName As String)
        Try
            With TabControlCmdPara

                For Each pTabPage As TabPage In .TabPages
                    If pTabPage.Name = ClassMyTabPageName Then
                        .SelectTab(ClassMyTabPageName)
                        pTabPage.Show()
                    Else
                        pTabPage.Hide()
                    End If

                Next
                .Update()
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same logic as ShowTab, but applied to TabControlCmdSelect.
    ''' </summary>
    Public Sub ShowTabForMenu(ClassMyTabPageName As String)
        Try
            With TabControlCmdSelect
                For Each pTabPage As TabPage In .TabPages
                    If pTabPage.Name = ClassMyTabPageName Then
                        .SelectTab(ClassMyTabPageName)
                        pTabPage.Show()
                    Else
                        pTabPage.Hide()
                    End If

                Next
                .Update()
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RadioButtonSetInterval_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSetInterval.CheckedChanged
        If RadioButtonSetInterval.Checked Then
            ShowTab("ClassMyTabPageSetInterval")
        End If

    End Sub

#End Region

#Region "设置时间间隔和里程间隔"

    ''' <summary>
    ''' 根据车辆类型来恢复界面元素
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeDisplayByVehicleType()
        Try
            ' Exactly one control set is visible: mobile-hotspot vehicles get the mobile interval
            ' combo, and all other types get the GPRS/GSM fields.
            Select Case selectedVehicleType
                
                Case EnumCarTypeCn.移动热点
                    SetIntervalMobile(True)
                    SetIntervalGps(False)
                Case Else
                    SetIntervalMobile(False)
                    SetIntervalGps(True)
            End Select

        Catch pEx As Exception
            ClassMyLog.WriteException(pEx, TraceEventType.Critical, "ChangeDisplayByVehicleType")

        End Try

    End Sub

    ''' <summary>
    ''' 设置一些控件显示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetIntervalMobile(b As Boolean)
        With ComboBoxMobileInterval
            .Visible = b
            ' Positions the controls from the group box centre, e.g. for a box at (10,20) sized
            ' 200×100: X = 10+100+10 = 120, Y = 20+50-30 = 40.
            .Location = New System.Drawing.Point(GroupBoxInterval.Location.X + GroupBoxInterval.Width / 2 + 10, GroupBoxInterval.Location.Y + GroupBoxInterval.Height / 2 - 30)
        End With
        With LabelMobileInteral
            .Visible = b
            ' The label sits at the centre X minus its own width (110 - width), so its right edge
            ' is 10 px left of the combo at the same Y.
            .Location = New System.Drawing.Point(GroupBoxInterval.Location.X + GroupBoxInterval.Width / 2 - LabelMobileInteral.Width, GroupBoxInterval.Location.Y + GroupBoxInterval.Height / 2 - 30)
        End With
    End Sub

    Private Sub SetIntervalGps(b As Boolean)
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
#End Region

#Region "参数查询指令"
    ''' <summary>
    ''' Each ticked option sends its own query, codes 1 to 10 in this order. Several ticks send
    ''' several queries; none sends nothing.
    ''' </summary>
    Public Sub ButtonparaqueryClick()
        Dim sparam As String = ""
        If CheckBoxGprs.Checked = True Then
            sparam = "车台，查询GPRS间隔"
            QuerySend(1, sparam)
        End If
        If Me.CheckBoxGsm.Checked = True Then
            sparam = "车台，查询GSM间隔"
            QuerySend(2, sparam)
        End If
        If Me.CheckBoxNetTest.Checked = True Then
            sparam = "车台，查询网络测试间隔"
            QuerySend(3, sparam)
        End If
        If Me.CheckBoxLightStatus.Checked = True Then
            sparam = "车台，查询当前指示灯状态"
            QuerySend(4, sparam)
        End If
        If Me.CheckBoxCurrentIP.Checked = True Then
            sparam = "车台，查询当前IP"
            QuerySend(5, sparam)
        End If
        If Me.CheckBoxCurrentPort.Checked = True Then
            sparam = "车台，查询联网端口"
            QuerySend(6, sparam)
        End If
        If Me.CheckBoxAPN.Checked = True Then
            sparam = "车台，查询APN参数"
            QuerySend(7, sparam)
        End If
        If Me.CheckBoxOverSpeed.Checked = True Then
            sparam = "车台，查询超速值"
            QuerySend(8, sparam)
        End If
        If Me.CheckBoxGSMCenter.Checked = True Then
            sparam = "车台，查询GSM控制中心"
            QuerySend(9, sparam)
        End If
        If Me.CheckBoxIsPressed.Checked = True Then
            sparam = "车台，查询压缩方式"
            QuerySend(10, sparam)
        End If
    End Sub

#End Region

End Class
