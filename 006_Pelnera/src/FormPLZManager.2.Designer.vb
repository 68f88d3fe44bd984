<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPLZManager
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPLZManager))
        Me.ButtonDel = New WindowsControlLibrary.MyControls.YNButton()
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupPanel1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TreeViewVehicleList = New System.Windows.Forms.TreeView()
        Me.Panel2 = New WindowsControlLibrary.MyControls.YPanel()
        Me.SplitContainer2 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.GroupBoxPointList = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ButtonRefresh = New WindowsControlLibrary.MyControls.YNButton()
        Me.ListViewPointList = New System.Windows.Forms.ListView()
        Me.CheckBoxCheckAllPoint = New System.Windows.Forms.CheckBox()
        Me.GroupBoxAlert = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxAlertToPhone = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsBusStation = New System.Windows.Forms.CheckBox()
        Me.TextBoxRunTime = New System.Windows.Forms.TextBox()
        Me.LabelRunTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxShiGuQu = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZoneSort = New System.Windows.Forms.CheckBox()
        Me.TextBoxStayTimeOut = New System.Windows.Forms.TextBox()
        Me.LabelStayTimeOut = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxZoneOut = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZoneIn = New System.Windows.Forms.CheckBox()
        Me.TextBoxOverspeed = New System.Windows.Forms.TextBox()
        Me.LabelOverSpeed = New WindowsControlLibrary.MyControls.YLabel()
        Me.GroupBoxAlertTime = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.SplitContainer3 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.ButtonTimeAdd = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonDeleteLast = New WindowsControlLibrary.MyControls.YNButton()
        Me.RichTextBoxAlertTime = New System.Windows.Forms.RichTextBox()
        Me.DateTimePickerStart = New System.Windows.Forms.DateTimePicker()
        Me.LabelTimeEnd = New WindowsControlLibrary.MyControls.YLabel()
        Me.DateTimePickerEnd = New System.Windows.Forms.DateTimePicker()
        Me.LabelAlertDistance = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxAlertDistance = New System.Windows.Forms.TextBox()
        Me.ButtonSetOK = New WindowsControlLibrary.MyControls.YNButton()
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.GroupPanel2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ListViewVehiclePointList = New System.Windows.Forms.ListView()
        Me.ButtonMoveOutVehiclePoint = New WindowsControlLibrary.MyControls.YNButton()
        Me.PanelEx1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.GroupBoxVMS = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TableLayoutPanel2 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.ButtonSave = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveIn = New WindowsControlLibrary.MyControls.YNButton()
        Me.ButtonMoveOut = New WindowsControlLibrary.MyControls.YNButton()
        Me.PanelMain = New WindowsControlLibrary.MyControls.YPanel()
        Me.StatusStripMain = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel3 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TextBoxSearchVno = New System.Windows.Forms.TextBox()
        Me.CheckBoxCheckAllVehicle = New System.Windows.Forms.CheckBox()
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBoxPointList.SuspendLayout()
        Me.GroupBoxAlert.SuspendLayout()
        Me.GroupBoxAlertTime.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.GroupBoxVMS.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.StatusStripMain.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonDel
        '
        Me.ButtonDel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDel.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDel.BackgroundImage = CType(resources.GetObject("ButtonDel.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDel.FlatAppearance.BorderSize = 0
        Me.ButtonDel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDel.ForeColor = System.Drawing.Color.Black
        Me.ButtonDel.Location = New System.Drawing.Point(172, 202)
        Me.ButtonDel.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDel.Name = "ButtonDel"
        Me.ButtonDel.Size = New System.Drawing.Size(90, 30)
        Me.ButtonDel.TabIndex = 1
        Me.ButtonDel.Text = "删除"
        Me.ButtonDel.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupPanel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelMain, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1119, 656)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.BackgroundImage = CType(resources.GetObject("GroupPanel1.BackgroundImage"), System.Drawing.Image)
        Me.GroupPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupPanel1.Controls.Add(Me.TreeViewVehicleList)
        Me.GroupPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel1.ForeColor = System.Drawing.Color.Black
        Me.GroupPanel1.Location = New System.Drawing.Point(0, 3)
        Me.GroupPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupPanel1.Size = New System.Drawing.Size(369, 575)
        Me.GroupPanel1.TabIndex = 2
        Me.GroupPanel1.TabStop = False
        Me.GroupPanel1.Text = "车辆列表"
        '
        'TreeViewVehicleList
        '
        Me.TreeViewVehicleList.CheckBoxes = True
        Me.TreeViewVehicleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewVehicleList.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewVehicleList.Margin = New System.Windows.Forms.Padding(4)
        Me.TreeViewVehicleList.Name = "TreeViewVehicleList"
        Me.TreeViewVehicleList.Size = New System.Drawing.Size(369, 575)
        Me.TreeViewVehicleList.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.SplitContainer2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(742, 4)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.TableLayoutPanel1.SetRowSpan(Me.Panel2, 2)
        Me.Panel2.Size = New System.Drawing.Size(373, 610)
        Me.Panel2.TabIndex = 3
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBoxPointList)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBoxAlert)
        Me.SplitContainer2.Size = New System.Drawing.Size(373, 610)
        Me.SplitContainer2.SplitterDistance = 235
        Me.SplitContainer2.SplitterWidth = 5
        Me.SplitContainer2.TabIndex = 4
        '
        'GroupBoxPointList
        '
        Me.GroupBoxPointList.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxPointList.BackgroundImage = CType(resources.GetObject("GroupBoxPointList.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxPointList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxPointList.Controls.Add(Me.ButtonRefresh)
        Me.GroupBoxPointList.Controls.Add(Me.ListViewPointList)
        Me.GroupBoxPointList.Controls.Add(Me.CheckBoxCheckAllPoint)
        Me.GroupBoxPointList.Controls.Add(Me.ButtonDel)
        Me.GroupBoxPointList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxPointList.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxPointList.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxPointList.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxPointList.Name = "GroupBoxPointList"
        Me.GroupBoxPointList.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxPointList.Size = New System.Drawing.Size(373, 235)
        Me.GroupBoxPointList.TabIndex = 4
        Me.GroupBoxPointList.TabStop = False
        Me.GroupBoxPointList.Text = "点列表："
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.BackgroundImage = CType(resources.GetObject("ButtonRefresh.BackgroundImage"), System.Drawing.Image)
        Me.ButtonRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonRefresh.FlatAppearance.BorderSize = 0
        Me.ButtonRefresh.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRefresh.ForeColor = System.Drawing.Color.Black
        Me.ButtonRefresh.Location = New System.Drawing.Point(73, 202)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(90, 30)
        Me.ButtonRefresh.TabIndex = 4
        Me.ButtonRefresh.Text = "刷新"
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'ListViewPointList
        '
        Me.ListViewPointList.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListViewPointList.FullRowSelect = True
        Me.ListViewPointList.GridLines = True
        Me.ListViewPointList.Location = New System.Drawing.Point(4, 22)
        Me.ListViewPointList.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewPointList.Name = "ListViewPointList"
        Me.ListViewPointList.Size = New System.Drawing.Size(365, 71)
        Me.ListViewPointList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewPointList.TabIndex = 3
        Me.ListViewPointList.UseCompatibleStateImageBehavior = False
        Me.ListViewPointList.View = System.Windows.Forms.View.Details
        '
        'CheckBoxCheckAllPoint
        '
        Me.CheckBoxCheckAllPoint.AutoSize = True
        Me.CheckBoxCheckAllPoint.Location = New System.Drawing.Point(8, 213)
        Me.CheckBoxCheckAllPoint.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxCheckAllPoint.Name = "CheckBoxCheckAllPoint"
        Me.CheckBoxCheckAllPoint.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxCheckAllPoint.TabIndex = 1
        Me.CheckBoxCheckAllPoint.Text = "全选"
        '
        'GroupBoxAlert
        '
        Me.GroupBoxAlert.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAlert.BackgroundImage = CType(resources.GetObject("GroupBoxAlert.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxAlert.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxAlertToPhone)
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxIsBusStation)
        Me.GroupBoxAlert.Controls.Add(Me.TextBoxRunTime)
        Me.GroupBoxAlert.Controls.Add(Me.LabelRunTime)
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxShiGuQu)
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxZoneSort)
        Me.GroupBoxAlert.Controls.Add(Me.TextBoxStayTimeOut)
        Me.GroupBoxAlert.Controls.Add(Me.LabelStayTimeOut)
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxZoneOut)
        Me.GroupBoxAlert.Controls.Add(Me.CheckBoxZoneIn)
        Me.GroupBoxAlert.Controls.Add(Me.TextBoxOverspeed)
        Me.GroupBoxAlert.Controls.Add(Me.LabelOverSpeed)
        Me.GroupBoxAlert.Controls.Add(Me.GroupBoxAlertTime)
        Me.GroupBoxAlert.Controls.Add(Me.LabelAlertDistance)
        Me.GroupBoxAlert.Controls.Add(Me.TextBoxAlertDistance)
        Me.GroupBoxAlert.Controls.Add(Me.ButtonSetOK)
        Me.GroupBoxAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxAlert.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAlert.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxAlert.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlert.Name = "GroupBoxAlert"
        Me.GroupBoxAlert.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlert.Size = New System.Drawing.Size(373, 370)
        Me.GroupBoxAlert.TabIndex = 0
        Me.GroupBoxAlert.TabStop = False
        Me.GroupBoxAlert.Text = "报警设置"
        '
        'CheckBoxAlertToPhone
        '
        Me.CheckBoxAlertToPhone.AutoSize = True
        Me.CheckBoxAlertToPhone.Location = New System.Drawing.Point(259, 105)
        Me.CheckBoxAlertToPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxAlertToPhone.Name = "CheckBoxAlertToPhone"
        Me.CheckBoxAlertToPhone.Size = New System.Drawing.Size(104, 19)
        Me.CheckBoxAlertToPhone.TabIndex = 23
        Me.CheckBoxAlertToPhone.Text = "报警到手机"
        '
        'CheckBoxIsBusStation
        '
        Me.CheckBoxIsBusStation.AutoSize = True
        Me.CheckBoxIsBusStation.Location = New System.Drawing.Point(275, 54)
        Me.CheckBoxIsBusStation.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxIsBusStation.Name = "CheckBoxIsBusStation"
        Me.CheckBoxIsBusStation.Size = New System.Drawing.Size(89, 19)
        Me.CheckBoxIsBusStation.TabIndex = 22
        Me.CheckBoxIsBusStation.Text = "公交报站"
        '
        'TextBoxRunTime
        '
        Me.TextBoxRunTime.Location = New System.Drawing.Point(208, 142)
        Me.TextBoxRunTime.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxRunTime.Name = "TextBoxRunTime"
        Me.TextBoxRunTime.Size = New System.Drawing.Size(84, 25)
        Me.TextBoxRunTime.TabIndex = 21
        Me.TextBoxRunTime.Text = "0"
        Me.ToolTipMain.SetToolTip(Me.TextBoxRunTime, "零为无效")
        '
        'LabelRunTime
        '
        Me.LabelRunTime.AutoSize = True
        Me.LabelRunTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelRunTime.Location = New System.Drawing.Point(191, 116)
        Me.LabelRunTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelRunTime.Name = "LabelRunTime"
        Me.LabelRunTime.Size = New System.Drawing.Size(98, 15)
        Me.LabelRunTime.TabIndex = 20
        Me.LabelRunTime.Text = "运行超时(分)"
        '
        'CheckBoxShiGuQu
        '
        Me.CheckBoxShiGuQu.AutoSize = True
        Me.CheckBoxShiGuQu.Location = New System.Drawing.Point(245, 81)
        Me.CheckBoxShiGuQu.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxShiGuQu.Name = "CheckBoxShiGuQu"
        Me.CheckBoxShiGuQu.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxShiGuQu.TabIndex = 19
        Me.CheckBoxShiGuQu.Text = "事故区"
        '
        'CheckBoxZoneSort
        '
        Me.CheckBoxZoneSort.AutoSize = True
        Me.CheckBoxZoneSort.Location = New System.Drawing.Point(172, 81)
        Me.CheckBoxZoneSort.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxZoneSort.Name = "CheckBoxZoneSort"
        Me.CheckBoxZoneSort.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxZoneSort.TabIndex = 18
        Me.CheckBoxZoneSort.Text = "排序"
        '
        'TextBoxStayTimeOut
        '
        Me.TextBoxStayTimeOut.Location = New System.Drawing.Point(95, 110)
        Me.TextBoxStayTimeOut.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxStayTimeOut.Name = "TextBoxStayTimeOut"
        Me.TextBoxStayTimeOut.Size = New System.Drawing.Size(81, 25)
        Me.TextBoxStayTimeOut.TabIndex = 17
        Me.TextBoxStayTimeOut.Text = "20"
        Me.ToolTipMain.SetToolTip(Me.TextBoxStayTimeOut, "零为无效")
        '
        'LabelStayTimeOut
        '
        Me.LabelStayTimeOut.AutoSize = True
        Me.LabelStayTimeOut.BackColor = System.Drawing.Color.Transparent
        Me.LabelStayTimeOut.Location = New System.Drawing.Point(7, 110)
        Me.LabelStayTimeOut.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStayTimeOut.Name = "LabelStayTimeOut"
        Me.LabelStayTimeOut.Size = New System.Drawing.Size(98, 15)
        Me.LabelStayTimeOut.TabIndex = 16
        Me.LabelStayTimeOut.Text = "停留超时(分)"
        '
        'CheckBoxZoneOut
        '
        Me.CheckBoxZoneOut.AutoSize = True
        Me.CheckBoxZoneOut.Location = New System.Drawing.Point(84, 81)
        Me.CheckBoxZoneOut.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxZoneOut.Name = "CheckBoxZoneOut"
        Me.CheckBoxZoneOut.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZoneOut.TabIndex = 15
        Me.CheckBoxZoneOut.Text = "出区域"
        '
        'CheckBoxZoneIn
        '
        Me.CheckBoxZoneIn.AutoSize = True
        Me.CheckBoxZoneIn.Location = New System.Drawing.Point(8, 81)
        Me.CheckBoxZoneIn.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxZoneIn.Name = "CheckBoxZoneIn"
        Me.CheckBoxZoneIn.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZoneIn.TabIndex = 14
        Me.CheckBoxZoneIn.Text = "进区域"
        '
        'TextBoxOverspeed
        '
        Me.TextBoxOverspeed.Location = New System.Drawing.Point(100, 48)
        Me.TextBoxOverspeed.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxOverspeed.Name = "TextBoxOverspeed"
        Me.TextBoxOverspeed.Size = New System.Drawing.Size(80, 25)
        Me.TextBoxOverspeed.TabIndex = 13
        Me.TextBoxOverspeed.Text = "80"
        Me.ToolTipMain.SetToolTip(Me.TextBoxOverspeed, "零为无效")
        '
        'LabelOverSpeed
        '
        Me.LabelOverSpeed.AutoSize = True
        Me.LabelOverSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelOverSpeed.Location = New System.Drawing.Point(5, 48)
        Me.LabelOverSpeed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOverSpeed.Name = "LabelOverSpeed"
        Me.LabelOverSpeed.Size = New System.Drawing.Size(115, 15)
        Me.LabelOverSpeed.TabIndex = 12
        Me.LabelOverSpeed.Text = "最大速度(KM/H)"
        '
        'GroupBoxAlertTime
        '
        Me.GroupBoxAlertTime.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxAlertTime.BackgroundImage = CType(resources.GetObject("GroupBoxAlertTime.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxAlertTime.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxAlertTime.Controls.Add(Me.SplitContainer3)
        Me.GroupBoxAlertTime.Controls.Add(Me.RichTextBoxAlertTime)
        Me.GroupBoxAlertTime.Controls.Add(Me.DateTimePickerStart)
        Me.GroupBoxAlertTime.Controls.Add(Me.LabelTimeEnd)
        Me.GroupBoxAlertTime.Controls.Add(Me.DateTimePickerEnd)
        Me.GroupBoxAlertTime.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxAlertTime.Location = New System.Drawing.Point(7, 126)
        Me.GroupBoxAlertTime.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlertTime.Name = "GroupBoxAlertTime"
        Me.GroupBoxAlertTime.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxAlertTime.Size = New System.Drawing.Size(309, 162)
        Me.GroupBoxAlertTime.TabIndex = 11
        Me.GroupBoxAlertTime.TabStop = False
        Me.GroupBoxAlertTime.Text = "报警时段："
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitContainer3.Location = New System.Drawing.Point(4, 118)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.ButtonTimeAdd)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.ButtonDeleteLast)
        Me.SplitContainer3.Size = New System.Drawing.Size(301, 40)
        Me.SplitContainer3.SplitterDistance = 129
        Me.SplitContainer3.SplitterWidth = 5
        Me.SplitContainer3.TabIndex = 12
        '
        'ButtonTimeAdd
        '
        Me.ButtonTimeAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonTimeAdd.BackColor = System.Drawing.Color.Transparent
        Me.ButtonTimeAdd.BackgroundImage = CType(resources.GetObject("ButtonTimeAdd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonTimeAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonTimeAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonTimeAdd.FlatAppearance.BorderSize = 0
        Me.ButtonTimeAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonTimeAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonTimeAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonTimeAdd.ForeColor = System.Drawing.Color.Black
        Me.ButtonTimeAdd.Location = New System.Drawing.Point(0, 0)
        Me.ButtonTimeAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonTimeAdd.Name = "ButtonTimeAdd"
        Me.ButtonTimeAdd.Size = New System.Drawing.Size(129, 40)
        Me.ButtonTimeAdd.TabIndex = 10
        Me.ButtonTimeAdd.Text = "添加"
        Me.ButtonTimeAdd.UseVisualStyleBackColor = False
        '
        'ButtonDeleteLast
        '
        Me.ButtonDeleteLast.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonDeleteLast.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDeleteLast.BackgroundImage = CType(resources.GetObject("ButtonDeleteLast.BackgroundImage"), System.Drawing.Image)
        Me.ButtonDeleteLast.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonDeleteLast.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonDeleteLast.FlatAppearance.BorderSize = 0
        Me.ButtonDeleteLast.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonDeleteLast.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonDeleteLast.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDeleteLast.ForeColor = System.Drawing.Color.Black
        Me.ButtonDeleteLast.Location = New System.Drawing.Point(0, 0)
        Me.ButtonDeleteLast.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonDeleteLast.Name = "ButtonDeleteLast"
        Me.ButtonDeleteLast.Size = New System.Drawing.Size(167, 40)
        Me.ButtonDeleteLast.TabIndex = 0
        Me.ButtonDeleteLast.Text = "删除"
        Me.ButtonDeleteLast.UseVisualStyleBackColor = False
        '
        'RichTextBoxAlertTime
        '
        Me.RichTextBoxAlertTime.Location = New System.Drawing.Point(4, 21)
        Me.RichTextBoxAlertTime.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBoxAlertTime.Name = "RichTextBoxAlertTime"
        Me.RichTextBoxAlertTime.ReadOnly = True
        Me.RichTextBoxAlertTime.Size = New System.Drawing.Size(160, 62)
        Me.RichTextBoxAlertTime.TabIndex = 11
        Me.RichTextBoxAlertTime.Text = "00:00:01-23:59:59"
        '
        'DateTimePickerStart
        '
        Me.DateTimePickerStart.CustomFormat = "HH:mm"
        Me.DateTimePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerStart.Location = New System.Drawing.Point(4, 92)
        Me.DateTimePickerStart.Margin = New System.Windows.Forms.Padding(4)
        Me.DateTimePickerStart.Name = "DateTimePickerStart"
        Me.DateTimePickerStart.ShowUpDown = True
        Me.DateTimePickerStart.Size = New System.Drawing.Size(69, 25)
        Me.DateTimePickerStart.TabIndex = 6
        '
        'LabelTimeEnd
        '
        Me.LabelTimeEnd.BackColor = System.Drawing.Color.Transparent
        Me.LabelTimeEnd.Location = New System.Drawing.Point(75, 98)
        Me.LabelTimeEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTimeEnd.Name = "LabelTimeEnd"
        Me.LabelTimeEnd.Size = New System.Drawing.Size(17, 15)
        Me.LabelTimeEnd.TabIndex = 9
        Me.LabelTimeEnd.Text = "到"
        '
        'DateTimePickerEnd
        '
        Me.DateTimePickerEnd.CustomFormat = "HH:mm"
        Me.DateTimePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerEnd.Location = New System.Drawing.Point(97, 92)
        Me.DateTimePickerEnd.Margin = New System.Windows.Forms.Padding(4)
        Me.DateTimePickerEnd.Name = "DateTimePickerEnd"
        Me.DateTimePickerEnd.ShowUpDown = True
        Me.DateTimePickerEnd.Size = New System.Drawing.Size(72, 25)
        Me.DateTimePickerEnd.TabIndex = 7
        '
        'LabelAlertDistance
        '
        Me.LabelAlertDistance.AutoSize = True
        Me.LabelAlertDistance.BackColor = System.Drawing.Color.Transparent
        Me.LabelAlertDistance.Location = New System.Drawing.Point(4, 21)
        Me.LabelAlertDistance.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelAlertDistance.Name = "LabelAlertDistance"
        Me.LabelAlertDistance.Size = New System.Drawing.Size(98, 15)
        Me.LabelAlertDistance.TabIndex = 0
        Me.LabelAlertDistance.Text = "偏离距离(米)"
        '
        'TextBoxAlertDistance
        '
        Me.TextBoxAlertDistance.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBoxAlertDistance.Location = New System.Drawing.Point(137, 15)
        Me.TextBoxAlertDistance.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxAlertDistance.Name = "TextBoxAlertDistance"
        Me.TextBoxAlertDistance.Size = New System.Drawing.Size(44, 25)
        Me.TextBoxAlertDistance.TabIndex = 1
        Me.TextBoxAlertDistance.Text = "20"
        Me.ToolTipMain.SetToolTip(Me.TextBoxAlertDistance, "零为无效")
        '
        'ButtonSetOK
        '
        Me.ButtonSetOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSetOK.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSetOK.BackgroundImage = CType(resources.GetObject("ButtonSetOK.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSetOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSetOK.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonSetOK.Enabled = False
        Me.ButtonSetOK.FlatAppearance.BorderSize = 0
        Me.ButtonSetOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSetOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSetOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSetOK.ForeColor = System.Drawing.Color.Black
        Me.ButtonSetOK.Location = New System.Drawing.Point(4, 326)
        Me.ButtonSetOK.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSetOK.Name = "ButtonSetOK"
        Me.ButtonSetOK.Size = New System.Drawing.Size(365, 40)
        Me.ButtonSetOK.TabIndex = 5
        Me.ButtonSetOK.Text = "设置"
        Me.ButtonSetOK.UseVisualStyleBackColor = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(373, 4)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupPanel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ButtonMoveOutVehiclePoint)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelEx1)
        Me.TableLayoutPanel1.SetRowSpan(Me.SplitContainer1, 2)
        Me.SplitContainer1.Size = New System.Drawing.Size(361, 610)
        Me.SplitContainer1.SplitterDistance = 394
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 7
        '
        'GroupPanel2
        '
        Me.GroupPanel2.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel2.BackgroundImage = CType(resources.GetObject("GroupPanel2.BackgroundImage"), System.Drawing.Image)
        Me.GroupPanel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupPanel2.Controls.Add(Me.ListViewVehiclePointList)
        Me.GroupPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel2.ForeColor = System.Drawing.Color.Black
        Me.GroupPanel2.Location = New System.Drawing.Point(0, 0)
        Me.GroupPanel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupPanel2.Size = New System.Drawing.Size(361, 354)
        Me.GroupPanel2.TabIndex = 2
        Me.GroupPanel2.TabStop = False
        Me.GroupPanel2.Text = "子列表"
        '
        'ListViewVehiclePointList
        '
        Me.ListViewVehiclePointList.CheckBoxes = True
        Me.ListViewVehiclePointList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewVehiclePointList.FullRowSelect = True
        Me.ListViewVehiclePointList.GridLines = True
        Me.ListViewVehiclePointList.Location = New System.Drawing.Point(0, 24)
        Me.ListViewVehiclePointList.Margin = New System.Windows.Forms.Padding(4)
        Me.ListViewVehiclePointList.Name = "ListViewVehiclePointList"
        Me.ListViewVehiclePointList.Size = New System.Drawing.Size(361, 327)
        Me.ListViewVehiclePointList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewVehiclePointList.TabIndex = 0
        Me.ListViewVehiclePointList.UseCompatibleStateImageBehavior = False
        Me.ListViewVehiclePointList.View = System.Windows.Forms.View.Details
        '
        'ButtonMoveOutVehiclePoint
        '
        Me.ButtonMoveOutVehiclePoint.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveOutVehiclePoint.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutVehiclePoint.BackgroundImage = CType(resources.GetObject("ButtonMoveOutVehiclePoint.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveOutVehiclePoint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveOutVehiclePoint.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonMoveOutVehiclePoint.FlatAppearance.BorderSize = 0
        Me.ButtonMoveOutVehiclePoint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutVehiclePoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOutVehiclePoint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveOutVehiclePoint.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveOutVehiclePoint.Location = New System.Drawing.Point(0, 354)
        Me.ButtonMoveOutVehiclePoint.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveOutVehiclePoint.Name = "ButtonMoveOutVehiclePoint"
        Me.ButtonMoveOutVehiclePoint.Size = New System.Drawing.Size(361, 40)
        Me.ButtonMoveOutVehiclePoint.TabIndex = 1
        Me.ButtonMoveOutVehiclePoint.Text = "移出"
        Me.ButtonMoveOutVehiclePoint.UseVisualStyleBackColor = False
        '
        'PanelEx1
        '
        Me.PanelEx1.BackColor = System.Drawing.Color.Transparent
        Me.PanelEx1.Controls.Add(Me.GroupBoxVMS)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(361, 211)
        Me.PanelEx1.TabIndex = 0
        '
        'GroupBoxVMS
        '
        Me.GroupBoxVMS.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxVMS.BackgroundImage = CType(resources.GetObject("GroupBoxVMS.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxVMS.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxVMS.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBoxVMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxVMS.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxVMS.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxVMS.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVMS.Name = "GroupBoxVMS"
        Me.GroupBoxVMS.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxVMS.Size = New System.Drawing.Size(361, 211)
        Me.GroupBoxVMS.TabIndex = 7
        Me.GroupBoxVMS.TabStop = False
        Me.GroupBoxVMS.Text = "报警管理"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonSave, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonMoveIn, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonMoveOut, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 22)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(353, 185)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'ButtonSave
        '
        Me.ButtonSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSave.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.BackgroundImage = CType(resources.GetObject("ButtonSave.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonSave.FlatAppearance.BorderSize = 0
        Me.ButtonSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSave.ForeColor = System.Drawing.Color.Black
        Me.ButtonSave.Location = New System.Drawing.Point(4, 126)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(345, 55)
        Me.ButtonSave.TabIndex = 6
        Me.ButtonSave.Text = "保存"
        Me.ButtonSave.UseVisualStyleBackColor = False
        '
        'ButtonMoveIn
        '
        Me.ButtonMoveIn.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveIn.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.BackgroundImage = CType(resources.GetObject("ButtonMoveIn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveIn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonMoveIn.FlatAppearance.BorderSize = 0
        Me.ButtonMoveIn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveIn.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveIn.Location = New System.Drawing.Point(4, 4)
        Me.ButtonMoveIn.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveIn.Name = "ButtonMoveIn"
        Me.ButtonMoveIn.Size = New System.Drawing.Size(345, 53)
        Me.ButtonMoveIn.TabIndex = 0
        Me.ButtonMoveIn.Text = "<移入"
        Me.ButtonMoveIn.UseVisualStyleBackColor = False
        '
        'ButtonMoveOut
        '
        Me.ButtonMoveOut.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonMoveOut.BackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.BackgroundImage = CType(resources.GetObject("ButtonMoveOut.BackgroundImage"), System.Drawing.Image)
        Me.ButtonMoveOut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonMoveOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonMoveOut.FlatAppearance.BorderSize = 0
        Me.ButtonMoveOut.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonMoveOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveOut.ForeColor = System.Drawing.Color.Black
        Me.ButtonMoveOut.Location = New System.Drawing.Point(4, 65)
        Me.ButtonMoveOut.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonMoveOut.Name = "ButtonMoveOut"
        Me.ButtonMoveOut.Size = New System.Drawing.Size(345, 53)
        Me.ButtonMoveOut.TabIndex = 0
        Me.ButtonMoveOut.Text = "移出>"
        Me.ButtonMoveOut.UseVisualStyleBackColor = False
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.SetColumnSpan(Me.PanelMain, 3)
        Me.PanelMain.Controls.Add(Me.StatusStripMain)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(4, 622)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(1111, 30)
        Me.PanelMain.TabIndex = 8
        '
        'StatusStripMain
        '
        Me.StatusStripMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel})
        Me.StatusStripMain.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripMain.Name = "StatusStripMain"
        Me.StatusStripMain.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStripMain.Size = New System.Drawing.Size(1111, 30)
        Me.StatusStripMain.TabIndex = 0
        Me.StatusStripMain.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(1091, 25)
        Me.ToolStripStatusLabel.Spring = True
        Me.ToolStripStatusLabel.Text = "状态栏"
        Me.ToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.TextBoxSearchVno)
        Me.Panel3.Controls.Add(Me.CheckBoxCheckAllVehicle)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(4, 582)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(361, 32)
        Me.Panel3.TabIndex = 9
        '
        'TextBoxSearchVno
        '
        Me.TextBoxSearchVno.Location = New System.Drawing.Point(104, 2)
        Me.TextBoxSearchVno.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxSearchVno.Name = "TextBoxSearchVno"
        Me.TextBoxSearchVno.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxSearchVno.TabIndex = 2
        '
        'CheckBoxCheckAllVehicle
        '
        Me.CheckBoxCheckAllVehicle.AutoSize = True
        Me.CheckBoxCheckAllVehicle.Location = New System.Drawing.Point(12, 5)
        Me.CheckBoxCheckAllVehicle.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxCheckAllVehicle.Name = "CheckBoxCheckAllVehicle"
        Me.CheckBoxCheckAllVehicle.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxCheckAllVehicle.TabIndex = 1
        Me.CheckBoxCheckAllVehicle.Text = "全选"
        '
        'FormPLZManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1119, 656)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormPLZManager"
        Me.ShowInTaskbar = False
        Me.TabText = "管理器"
        Me.Text = "管理器"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBoxPointList.ResumeLayout(False)
        Me.GroupBoxPointList.PerformLayout()
        Me.GroupBoxAlert.ResumeLayout(False)
        Me.GroupBoxAlert.PerformLayout()
        Me.GroupBoxAlertTime.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupPanel2.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.GroupBoxVMS.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.StatusStripMain.ResumeLayout(False)
        Me.StatusStripMain.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
