<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTaxiCall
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
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTaxiCall))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripExportTxt = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemSaveTxt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripExportExcel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemExportToExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.YTableLayoutPanelTotal = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YLabelPhoneNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxPhoneNum = New System.Windows.Forms.TextBox()
        Me.YLabelPhoneIncomingTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.YLabel1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxAddr = New System.Windows.Forms.ComboBox()
        Me.YLabel2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckedListBoxSendList = New System.Windows.Forms.CheckedListBox()
        Me.YLabelCarNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownCarNum = New System.Windows.Forms.NumericUpDown()
        Me.YLabelAcceptCars = New WindowsControlLibrary.MyControls.YLabel()
        Me.YnButtonPlayRecord = New WindowsControlLibrary.MyControls.YNButton()
        Me.CheckedListBoxAcceptCars = New System.Windows.Forms.CheckedListBox()
        Me.YTableLayoutPanel2 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YnButtonReopenVoiceBox = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonOpenVoiceDir = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonAddBlackPhone = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonCarBlack = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonCallPhoneBlack = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonSearch = New WindowsControlLibrary.MyControls.YNButton()
        Me.DateTimePickerInComingDate = New System.Windows.Forms.DateTimePicker()
        Me.YLabelSendOverCars = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckedListBoxSendOverCars = New System.Windows.Forms.CheckedListBox()
        Me.YTableLayoutPanel3 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YnButtonCancelCall = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonSendCall = New WindowsControlLibrary.MyControls.YNButton()
        Me.YTabControlLogDetails = New WindowsControlLibrary.MyControls.YTabControl()
        Me.TabPageCallDetailLog = New System.Windows.Forms.TabPage()
        Me.RichTextBoxLogs = New System.Windows.Forms.RichTextBox()
        Me.TabPageCallLog = New System.Windows.Forms.TabPage()
        Me.YTableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.UserControlDateTimePickerCallLog = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.ComboBoxQueryLogType = New System.Windows.Forms.ComboBox()
        Me.ButtonQuery = New WindowsControlLibrary.MyControls.YNButton()
        Me.YPanel1 = New WindowsControlLibrary.MyControls.YPanel()
        Me.TextBoxQueryLogContent = New System.Windows.Forms.TextBox()
        Me.ComboBoxVnoList = New System.Windows.Forms.ComboBox()
        Me.YDataGridViewLog = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.TabPageAckReport = New System.Windows.Forms.TabPage()
        Me.YTableLayoutPanel4 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.YDataGridViewAckReport = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.UserControlDateTimePickerAckReport = New WindowsControlLibrary.UserControlDateTimePicker()
        Me.YnButtonAckReport = New WindowsControlLibrary.MyControls.YNButton()
        Me.YnButtonClosePhone = New WindowsControlLibrary.MyControls.YNButton()
        Me.ContextMenuStripExportTxt.SuspendLayout()
        Me.ContextMenuStripExportExcel.SuspendLayout()
        Me.YTableLayoutPanelTotal.SuspendLayout()
        CType(Me.NumericUpDownCarNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.YTableLayoutPanel2.SuspendLayout()
        Me.YTableLayoutPanel3.SuspendLayout()
        Me.YTabControlLogDetails.SuspendLayout()
        Me.TabPageCallDetailLog.SuspendLayout()
        Me.TabPageCallLog.SuspendLayout()
        Me.YTableLayoutPanel1.SuspendLayout()
        Me.YPanel1.SuspendLayout()
        CType(Me.YDataGridViewLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageAckReport.SuspendLayout()
        Me.YTableLayoutPanel4.SuspendLayout()
        CType(Me.YDataGridViewAckReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStripExportTxt
        '
        Me.ContextMenuStripExportTxt.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripExportTxt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSaveTxt, Me.ToolStripMenuItemCopy})
        Me.ContextMenuStripExportTxt.Name = "ContextMenuStripExportTxt"
        Me.ContextMenuStripExportTxt.Size = New System.Drawing.Size(101, 48)
        Me.ContextMenuStripExportTxt.Text = "复制"
        '
        'ToolStripMenuItemSaveTxt
        '
        Me.ToolStripMenuItemSaveTxt.Name = "ToolStripMenuItemSaveTxt"
        Me.ToolStripMenuItemSaveTxt.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItemSaveTxt.Text = "保存"
        '
        'ToolStripMenuItemCopy
        '
        Me.ToolStripMenuItemCopy.Name = "ToolStripMenuItemCopy"
        Me.ToolStripMenuItemCopy.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItemCopy.Text = "复制"
        '
        'ContextMenuStripExportExcel
        '
        Me.ContextMenuStripExportExcel.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripExportExcel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemExportToExcel})
        Me.ContextMenuStripExportExcel.Name = "ContextMenuStripExportExcel"
        Me.ContextMenuStripExportExcel.Size = New System.Drawing.Size(137, 26)
        Me.ContextMenuStripExportExcel.Text = "导出"
        '
        'ToolStripMenuItemExportToExcel
        '
        Me.ToolStripMenuItemExportToExcel.Name = "ToolStripMenuItemExportToExcel"
        Me.ToolStripMenuItemExportToExcel.Size = New System.Drawing.Size(136, 22)
        Me.ToolStripMenuItemExportToExcel.Text = "导出EXCEL"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "*.txt"
        Me.SaveFileDialog1.FileName = "叫车日志"
        Me.SaveFileDialog1.Filter = "文本文件|*.txt"
        Me.SaveFileDialog1.Title = "保存叫车日志"
        '
        'YTableLayoutPanelTotal
        '
        Me.YTableLayoutPanelTotal.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanelTotal.ColumnCount = 5
        Me.YTableLayoutPanelTotal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 83.0!))
        Me.YTableLayoutPanelTotal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.75969!))
        Me.YTableLayoutPanelTotal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.48062!))
        Me.YTableLayoutPanelTotal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.75969!))
        Me.YTableLayoutPanelTotal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabelPhoneNum, 0, 0)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.TextBoxPhoneNum, 1, 0)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabelPhoneIncomingTime, 2, 0)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabel1, 0, 1)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.ComboBoxAddr, 1, 1)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabel2, 0, 2)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.CheckedListBoxSendList, 1, 2)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabelCarNum, 0, 3)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.NumericUpDownCarNum, 1, 3)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabelAcceptCars, 0, 4)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YnButtonPlayRecord, 4, 0)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.CheckedListBoxAcceptCars, 1, 4)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YTableLayoutPanel2, 4, 3)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YnButtonSearch, 4, 1)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.DateTimePickerInComingDate, 3, 0)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YLabelSendOverCars, 0, 5)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.CheckedListBoxSendOverCars, 1, 5)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YTableLayoutPanel3, 2, 3)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YTabControlLogDetails, 0, 6)
        Me.YTableLayoutPanelTotal.Controls.Add(Me.YnButtonClosePhone, 4, 2)
        Me.YTableLayoutPanelTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanelTotal.Location = New System.Drawing.Point(0, 0)
        Me.YTableLayoutPanelTotal.Name = "YTableLayoutPanelTotal"
        Me.YTableLayoutPanelTotal.RowCount = 9
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.YTableLayoutPanelTotal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.YTableLayoutPanelTotal.Size = New System.Drawing.Size(600, 740)
        Me.YTableLayoutPanelTotal.TabIndex = 0
        '
        'YLabelPhoneNum
        '
        Me.YLabelPhoneNum.AutoSize = True
        Me.YLabelPhoneNum.BackColor = System.Drawing.Color.Transparent
        Me.YLabelPhoneNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabelPhoneNum.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.YLabelPhoneNum.Location = New System.Drawing.Point(3, 0)
        Me.YLabelPhoneNum.Name = "YLabelPhoneNum"
        Me.YLabelPhoneNum.Size = New System.Drawing.Size(77, 30)
        Me.YLabelPhoneNum.TabIndex = 0
        Me.YLabelPhoneNum.Text = "来电号码："
        '
        'TextBoxPhoneNum
        '
        Me.TextBoxPhoneNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxPhoneNum.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBoxPhoneNum.Location = New System.Drawing.Point(86, 3)
        Me.TextBoxPhoneNum.Name = "TextBoxPhoneNum"
        Me.TextBoxPhoneNum.Size = New System.Drawing.Size(142, 29)
        Me.TextBoxPhoneNum.TabIndex = 1
        '
        'YLabelPhoneIncomingTime
        '
        Me.YLabelPhoneIncomingTime.AutoSize = True
        Me.YLabelPhoneIncomingTime.BackColor = System.Drawing.Color.Transparent
        Me.YLabelPhoneIncomingTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabelPhoneIncomingTime.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.YLabelPhoneIncomingTime.Location = New System.Drawing.Point(234, 0)
        Me.YLabelPhoneIncomingTime.Name = "YLabelPhoneIncomingTime"
        Me.YLabelPhoneIncomingTime.Size = New System.Drawing.Size(80, 30)
        Me.YLabelPhoneIncomingTime.TabIndex = 2
        Me.YLabelPhoneIncomingTime.Text = "来电时间:"
        '
        'YLabel1
        '
        Me.YLabel1.AutoSize = True
        Me.YLabel1.BackColor = System.Drawing.Color.Transparent
        Me.YLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabel1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.YLabel1.Location = New System.Drawing.Point(3, 30)
        Me.YLabel1.Name = "YLabel1"
        Me.YLabel1.Size = New System.Drawing.Size(77, 30)
        Me.YLabel1.TabIndex = 5
        Me.YLabel1.Text = "乘车地点："
        '
        'ComboBoxAddr
        '
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.ComboBoxAddr, 3)
        Me.ComboBoxAddr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxAddr.FormattingEnabled = True
        Me.ComboBoxAddr.Location = New System.Drawing.Point(86, 33)
        Me.ComboBoxAddr.Name = "ComboBoxAddr"
        Me.ComboBoxAddr.Size = New System.Drawing.Size(376, 22)
        Me.ComboBoxAddr.TabIndex = 6
        '
        'YLabel2
        '
        Me.YLabel2.AutoSize = True
        Me.YLabel2.BackColor = System.Drawing.Color.Transparent
        Me.YLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabel2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.YLabel2.Location = New System.Drawing.Point(3, 60)
        Me.YLabel2.Name = "YLabel2"
        Me.YLabel2.Size = New System.Drawing.Size(77, 140)
        Me.YLabel2.TabIndex = 8
        Me.YLabel2.Text = "发送车辆："
        '
        'CheckedListBoxSendList
        '
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.CheckedListBoxSendList, 3)
        Me.CheckedListBoxSendList.ColumnWidth = 80
        Me.CheckedListBoxSendList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBoxSendList.FormattingEnabled = True
        Me.CheckedListBoxSendList.Location = New System.Drawing.Point(86, 63)
        Me.CheckedListBoxSendList.MultiColumn = True
        Me.CheckedListBoxSendList.Name = "CheckedListBoxSendList"
        Me.CheckedListBoxSendList.Size = New System.Drawing.Size(376, 134)
        Me.CheckedListBoxSendList.Sorted = True
        Me.CheckedListBoxSendList.TabIndex = 25
        '
        'YLabelCarNum
        '
        Me.YLabelCarNum.AutoSize = True
        Me.YLabelCarNum.BackColor = System.Drawing.Color.Transparent
        Me.YLabelCarNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabelCarNum.Location = New System.Drawing.Point(3, 200)
        Me.YLabelCarNum.Name = "YLabelCarNum"
        Me.YLabelCarNum.Size = New System.Drawing.Size(77, 40)
        Me.YLabelCarNum.TabIndex = 10
        Me.YLabelCarNum.Text = "用车数量："
        '
        'NumericUpDownCarNum
        '
        Me.NumericUpDownCarNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumericUpDownCarNum.Location = New System.Drawing.Point(86, 203)
        Me.NumericUpDownCarNum.Name = "NumericUpDownCarNum"
        Me.NumericUpDownCarNum.Size = New System.Drawing.Size(142, 23)
        Me.NumericUpDownCarNum.TabIndex = 11
        Me.NumericUpDownCarNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'YLabelAcceptCars
        '
        Me.YLabelAcceptCars.AutoSize = True
        Me.YLabelAcceptCars.BackColor = System.Drawing.Color.Transparent
        Me.YLabelAcceptCars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabelAcceptCars.Location = New System.Drawing.Point(3, 240)
        Me.YLabelAcceptCars.Name = "YLabelAcceptCars"
        Me.YLabelAcceptCars.Size = New System.Drawing.Size(77, 70)
        Me.YLabelAcceptCars.TabIndex = 13
        Me.YLabelAcceptCars.Text = "接单车辆："
        '
        'YnButtonPlayRecord
        '
        Me.YnButtonPlayRecord.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonPlayRecord.BackgroundImage = CType(resources.GetObject("YnButtonPlayRecord.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonPlayRecord.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonPlayRecord.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonPlayRecord.FlatAppearance.BorderSize = 0
        Me.YnButtonPlayRecord.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonPlayRecord.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonPlayRecord.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonPlayRecord.ForeColor = System.Drawing.Color.Black
        Me.YnButtonPlayRecord.Location = New System.Drawing.Point(468, 3)
        Me.YnButtonPlayRecord.Name = "YnButtonPlayRecord"
        Me.YnButtonPlayRecord.Size = New System.Drawing.Size(129, 24)
        Me.YnButtonPlayRecord.TabIndex = 4
        Me.YnButtonPlayRecord.Text = "播放录音"
        Me.YnButtonPlayRecord.UseVisualStyleBackColor = False
        '
        'CheckedListBoxAcceptCars
        '
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.CheckedListBoxAcceptCars, 3)
        Me.CheckedListBoxAcceptCars.ColumnWidth = 80
        Me.CheckedListBoxAcceptCars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBoxAcceptCars.FormattingEnabled = True
        Me.CheckedListBoxAcceptCars.Location = New System.Drawing.Point(86, 243)
        Me.CheckedListBoxAcceptCars.MultiColumn = True
        Me.CheckedListBoxAcceptCars.Name = "CheckedListBoxAcceptCars"
        Me.CheckedListBoxAcceptCars.Size = New System.Drawing.Size(376, 64)
        Me.CheckedListBoxAcceptCars.Sorted = True
        Me.CheckedListBoxAcceptCars.TabIndex = 26
        '
        'YTableLayoutPanel2
        '
        Me.YTableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel2.ColumnCount = 1
        Me.YTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonReopenVoiceBox, 0, 4)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonOpenVoiceDir, 0, 3)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonAddBlackPhone, 0, 0)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonCarBlack, 0, 1)
        Me.YTableLayoutPanel2.Controls.Add(Me.YnButtonCallPhoneBlack, 0, 2)
        Me.YTableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel2.Location = New System.Drawing.Point(468, 203)
        Me.YTableLayoutPanel2.Name = "YTableLayoutPanel2"
        Me.YTableLayoutPanel2.RowCount = 5
        Me.YTableLayoutPanelTotal.SetRowSpan(Me.YTableLayoutPanel2, 3)
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.YTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.YTableLayoutPanel2.Size = New System.Drawing.Size(129, 174)
        Me.YTableLayoutPanel2.TabIndex = 32
        '
        'YnButtonReopenVoiceBox
        '
        Me.YnButtonReopenVoiceBox.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonReopenVoiceBox.BackgroundImage = CType(resources.GetObject("YnButtonReopenVoiceBox.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonReopenVoiceBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonReopenVoiceBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonReopenVoiceBox.FlatAppearance.BorderSize = 0
        Me.YnButtonReopenVoiceBox.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonReopenVoiceBox.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonReopenVoiceBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonReopenVoiceBox.ForeColor = System.Drawing.Color.Black
        Me.YnButtonReopenVoiceBox.Location = New System.Drawing.Point(3, 139)
        Me.YnButtonReopenVoiceBox.Name = "YnButtonReopenVoiceBox"
        Me.YnButtonReopenVoiceBox.Size = New System.Drawing.Size(123, 32)
        Me.YnButtonReopenVoiceBox.TabIndex = 30
        Me.YnButtonReopenVoiceBox.Text = "打开语音盒"
        Me.YnButtonReopenVoiceBox.UseVisualStyleBackColor = False
        '
        'YnButtonOpenVoiceDir
        '
        Me.YnButtonOpenVoiceDir.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceDir.BackgroundImage = CType(resources.GetObject("YnButtonOpenVoiceDir.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonOpenVoiceDir.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonOpenVoiceDir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonOpenVoiceDir.FlatAppearance.BorderSize = 0
        Me.YnButtonOpenVoiceDir.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceDir.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonOpenVoiceDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonOpenVoiceDir.ForeColor = System.Drawing.Color.Black
        Me.YnButtonOpenVoiceDir.Location = New System.Drawing.Point(3, 105)
        Me.YnButtonOpenVoiceDir.Name = "YnButtonOpenVoiceDir"
        Me.YnButtonOpenVoiceDir.Size = New System.Drawing.Size(123, 28)
        Me.YnButtonOpenVoiceDir.TabIndex = 31
        Me.YnButtonOpenVoiceDir.Text = "语音目录"
        Me.YnButtonOpenVoiceDir.UseVisualStyleBackColor = False
        '
        'YnButtonAddBlackPhone
        '
        Me.YnButtonAddBlackPhone.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonAddBlackPhone.BackgroundImage = CType(resources.GetObject("YnButtonAddBlackPhone.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonAddBlackPhone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonAddBlackPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonAddBlackPhone.FlatAppearance.BorderSize = 0
        Me.YnButtonAddBlackPhone.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAddBlackPhone.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAddBlackPhone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonAddBlackPhone.ForeColor = System.Drawing.Color.Black
        Me.YnButtonAddBlackPhone.Location = New System.Drawing.Point(3, 3)
        Me.YnButtonAddBlackPhone.Name = "YnButtonAddBlackPhone"
        Me.YnButtonAddBlackPhone.Size = New System.Drawing.Size(123, 28)
        Me.YnButtonAddBlackPhone.TabIndex = 34
        Me.YnButtonAddBlackPhone.Text = "加入电话黑名单"
        Me.YnButtonAddBlackPhone.UseVisualStyleBackColor = False
        '
        'YnButtonCarBlack
        '
        Me.YnButtonCarBlack.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCarBlack.BackgroundImage = CType(resources.GetObject("YnButtonCarBlack.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCarBlack.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCarBlack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonCarBlack.FlatAppearance.BorderSize = 0
        Me.YnButtonCarBlack.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCarBlack.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCarBlack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCarBlack.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCarBlack.Location = New System.Drawing.Point(3, 37)
        Me.YnButtonCarBlack.Name = "YnButtonCarBlack"
        Me.YnButtonCarBlack.Size = New System.Drawing.Size(123, 28)
        Me.YnButtonCarBlack.TabIndex = 33
        Me.YnButtonCarBlack.Text = "车辆黑名单"
        Me.YnButtonCarBlack.UseVisualStyleBackColor = False
        '
        'YnButtonCallPhoneBlack
        '
        Me.YnButtonCallPhoneBlack.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCallPhoneBlack.BackgroundImage = CType(resources.GetObject("YnButtonCallPhoneBlack.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCallPhoneBlack.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCallPhoneBlack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonCallPhoneBlack.FlatAppearance.BorderSize = 0
        Me.YnButtonCallPhoneBlack.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCallPhoneBlack.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCallPhoneBlack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCallPhoneBlack.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCallPhoneBlack.Location = New System.Drawing.Point(3, 71)
        Me.YnButtonCallPhoneBlack.Name = "YnButtonCallPhoneBlack"
        Me.YnButtonCallPhoneBlack.Size = New System.Drawing.Size(123, 28)
        Me.YnButtonCallPhoneBlack.TabIndex = 32
        Me.YnButtonCallPhoneBlack.Text = "电话黑名单"
        Me.YnButtonCallPhoneBlack.UseVisualStyleBackColor = False
        '
        'YnButtonSearch
        '
        Me.YnButtonSearch.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonSearch.BackgroundImage = CType(resources.GetObject("YnButtonSearch.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonSearch.FlatAppearance.BorderSize = 0
        Me.YnButtonSearch.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSearch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonSearch.ForeColor = System.Drawing.Color.Black
        Me.YnButtonSearch.Location = New System.Drawing.Point(468, 33)
        Me.YnButtonSearch.Name = "YnButtonSearch"
        Me.YnButtonSearch.Size = New System.Drawing.Size(129, 24)
        Me.YnButtonSearch.TabIndex = 7
        Me.YnButtonSearch.Text = "查找"
        Me.YnButtonSearch.UseVisualStyleBackColor = False
        '
        'DateTimePickerInComingDate
        '
        Me.DateTimePickerInComingDate.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePickerInComingDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateTimePickerInComingDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerInComingDate.Location = New System.Drawing.Point(320, 3)
        Me.DateTimePickerInComingDate.Name = "DateTimePickerInComingDate"
        Me.DateTimePickerInComingDate.ShowUpDown = True
        Me.DateTimePickerInComingDate.Size = New System.Drawing.Size(142, 23)
        Me.DateTimePickerInComingDate.TabIndex = 29
        '
        'YLabelSendOverCars
        '
        Me.YLabelSendOverCars.AutoSize = True
        Me.YLabelSendOverCars.BackColor = System.Drawing.Color.Transparent
        Me.YLabelSendOverCars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YLabelSendOverCars.Location = New System.Drawing.Point(3, 310)
        Me.YLabelSendOverCars.Name = "YLabelSendOverCars"
        Me.YLabelSendOverCars.Size = New System.Drawing.Size(77, 70)
        Me.YLabelSendOverCars.TabIndex = 16
        Me.YLabelSendOverCars.Text = "送达车辆："
        '
        'CheckedListBoxSendOverCars
        '
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.CheckedListBoxSendOverCars, 3)
        Me.CheckedListBoxSendOverCars.ColumnWidth = 80
        Me.CheckedListBoxSendOverCars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckedListBoxSendOverCars.FormattingEnabled = True
        Me.CheckedListBoxSendOverCars.Location = New System.Drawing.Point(86, 313)
        Me.CheckedListBoxSendOverCars.MultiColumn = True
        Me.CheckedListBoxSendOverCars.Name = "CheckedListBoxSendOverCars"
        Me.CheckedListBoxSendOverCars.Size = New System.Drawing.Size(376, 64)
        Me.CheckedListBoxSendOverCars.Sorted = True
        Me.CheckedListBoxSendOverCars.TabIndex = 27
        '
        'YTableLayoutPanel3
        '
        Me.YTableLayoutPanel3.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel3.ColumnCount = 2
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.YTableLayoutPanel3, 2)
        Me.YTableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel3.Controls.Add(Me.YnButtonCancelCall, 1, 0)
        Me.YTableLayoutPanel3.Controls.Add(Me.YnButtonSendCall, 0, 0)
        Me.YTableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel3.Location = New System.Drawing.Point(234, 203)
        Me.YTableLayoutPanel3.Name = "YTableLayoutPanel3"
        Me.YTableLayoutPanel3.RowCount = 1
        Me.YTableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.YTableLayoutPanel3.Size = New System.Drawing.Size(228, 34)
        Me.YTableLayoutPanel3.TabIndex = 33
        '
        'YnButtonCancelCall
        '
        Me.YnButtonCancelCall.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelCall.BackgroundImage = CType(resources.GetObject("YnButtonCancelCall.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonCancelCall.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonCancelCall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonCancelCall.FlatAppearance.BorderSize = 0
        Me.YnButtonCancelCall.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelCall.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonCancelCall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonCancelCall.ForeColor = System.Drawing.Color.Black
        Me.YnButtonCancelCall.Location = New System.Drawing.Point(117, 3)
        Me.YnButtonCancelCall.Name = "YnButtonCancelCall"
        Me.YnButtonCancelCall.Size = New System.Drawing.Size(108, 28)
        Me.YnButtonCancelCall.TabIndex = 15
        Me.YnButtonCancelCall.Text = "取消叫车"
        Me.YnButtonCancelCall.UseVisualStyleBackColor = False
        '
        'YnButtonSendCall
        '
        Me.YnButtonSendCall.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonSendCall.BackgroundImage = CType(resources.GetObject("YnButtonSendCall.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonSendCall.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonSendCall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonSendCall.FlatAppearance.BorderSize = 0
        Me.YnButtonSendCall.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSendCall.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonSendCall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonSendCall.ForeColor = System.Drawing.Color.Black
        Me.YnButtonSendCall.Location = New System.Drawing.Point(3, 3)
        Me.YnButtonSendCall.Name = "YnButtonSendCall"
        Me.YnButtonSendCall.Size = New System.Drawing.Size(108, 28)
        Me.YnButtonSendCall.TabIndex = 12
        Me.YnButtonSendCall.Text = "叫车"
        Me.YnButtonSendCall.UseVisualStyleBackColor = False
        '
        'YTabControlLogDetails
        '
        Me.YTableLayoutPanelTotal.SetColumnSpan(Me.YTabControlLogDetails, 5)
        Me.YTabControlLogDetails.Controls.Add(Me.TabPageCallDetailLog)
        Me.YTabControlLogDetails.Controls.Add(Me.TabPageCallLog)
        Me.YTabControlLogDetails.Controls.Add(Me.TabPageAckReport)
        Me.YTabControlLogDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTabControlLogDetails.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.YTabControlLogDetails.ForeColor = System.Drawing.Color.Black
        Me.YTabControlLogDetails.Location = New System.Drawing.Point(3, 383)
        Me.YTabControlLogDetails.Name = "YTabControlLogDetails"
        Me.YTableLayoutPanelTotal.SetRowSpan(Me.YTabControlLogDetails, 3)
        Me.YTabControlLogDetails.SelectedIndex = 0
        Me.YTabControlLogDetails.Size = New System.Drawing.Size(594, 354)
        Me.YTabControlLogDetails.TabIndex = 28
        '
        'TabPageCallDetailLog
        '
        Me.TabPageCallDetailLog.Controls.Add(Me.RichTextBoxLogs)
        Me.TabPageCallDetailLog.Location = New System.Drawing.Point(1, 21)
        Me.TabPageCallDetailLog.Name = "TabPageCallDetailLog"
        Me.TabPageCallDetailLog.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCallDetailLog.Size = New System.Drawing.Size(592, 332)
        Me.TabPageCallDetailLog.TabIndex = 0
        Me.TabPageCallDetailLog.Text = "叫车流水"
        Me.TabPageCallDetailLog.UseVisualStyleBackColor = True
        '
        'RichTextBoxLogs
        '
        Me.RichTextBoxLogs.ContextMenuStrip = Me.ContextMenuStripExportTxt
        Me.RichTextBoxLogs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxLogs.Location = New System.Drawing.Point(3, 3)
        Me.RichTextBoxLogs.Name = "RichTextBoxLogs"
        Me.RichTextBoxLogs.Size = New System.Drawing.Size(586, 326)
        Me.RichTextBoxLogs.TabIndex = 24
        Me.RichTextBoxLogs.Text = ""
        '
        'TabPageCallLog
        '
        Me.TabPageCallLog.Controls.Add(Me.YTableLayoutPanel1)
        Me.TabPageCallLog.Location = New System.Drawing.Point(1, 21)
        Me.TabPageCallLog.Name = "TabPageCallLog"
        Me.TabPageCallLog.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCallLog.Size = New System.Drawing.Size(592, 332)
        Me.TabPageCallLog.TabIndex = 1
        Me.TabPageCallLog.Text = "叫车日志"
        Me.TabPageCallLog.UseVisualStyleBackColor = True
        '
        'YTableLayoutPanel1
        '
        Me.YTableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel1.ColumnCount = 3
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.YTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel1.Controls.Add(Me.UserControlDateTimePickerCallLog, 0, 0)
        Me.YTableLayoutPanel1.Controls.Add(Me.ComboBoxQueryLogType, 0, 1)
        Me.YTableLayoutPanel1.Controls.Add(Me.ButtonQuery, 2, 1)
        Me.YTableLayoutPanel1.Controls.Add(Me.YPanel1, 1, 1)
        Me.YTableLayoutPanel1.Controls.Add(Me.YDataGridViewLog, 0, 2)
        Me.YTableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.YTableLayoutPanel1.Name = "YTableLayoutPanel1"
        Me.YTableLayoutPanel1.RowCount = 4
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.YTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.YTableLayoutPanel1.Size = New System.Drawing.Size(586, 326)
        Me.YTableLayoutPanel1.TabIndex = 23
        '
        'UserControlDateTimePickerCallLog
        '
        Me.YTableLayoutPanel1.SetColumnSpan(Me.UserControlDateTimePickerCallLog, 3)
        Me.UserControlDateTimePickerCallLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDateTimePickerCallLog.EndTime = New Date(2021, 8, 14, 23, 59, 59, 0)
        Me.UserControlDateTimePickerCallLog.EndTimeString = "到2021年08月14日23时59分结束"
        Me.UserControlDateTimePickerCallLog.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerCallLog.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerCallLog.Name = "UserControlDateTimePickerCallLog"
        Me.UserControlDateTimePickerCallLog.ReportTotalString = "报表时间为：2021年08月14日，报表数据从2021年08月14日00时00分开始到2021年08月14日23时59" &
    "分结束"
        Me.UserControlDateTimePickerCallLog.Size = New System.Drawing.Size(584, 28)
        Me.UserControlDateTimePickerCallLog.StartTime = New Date(2021, 8, 14, 0, 0, 1, 0)
        Me.UserControlDateTimePickerCallLog.StartTimeString = "从2021年08月14日00时00分开始"
        Me.UserControlDateTimePickerCallLog.TabIndex = 1
        '
        'ComboBoxQueryLogType
        '
        Me.ComboBoxQueryLogType.FormattingEnabled = True
        Me.ComboBoxQueryLogType.Items.AddRange(New Object() {"叫车时间", "叫车电话", "接单车牌号"})
        Me.ComboBoxQueryLogType.Location = New System.Drawing.Point(3, 33)
        Me.ComboBoxQueryLogType.Name = "ComboBoxQueryLogType"
        Me.ComboBoxQueryLogType.Size = New System.Drawing.Size(194, 22)
        Me.ComboBoxQueryLogType.TabIndex = 19
        '
        'ButtonQuery
        '
        Me.ButtonQuery.BackColor = System.Drawing.Color.Transparent
        Me.ButtonQuery.BackgroundImage = CType(resources.GetObject("ButtonQuery.BackgroundImage"), System.Drawing.Image)
        Me.ButtonQuery.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonQuery.FlatAppearance.BorderSize = 0
        Me.ButtonQuery.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonQuery.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonQuery.ForeColor = System.Drawing.Color.Black
        Me.ButtonQuery.Location = New System.Drawing.Point(403, 33)
        Me.ButtonQuery.Name = "ButtonQuery"
        Me.ButtonQuery.Size = New System.Drawing.Size(87, 24)
        Me.ButtonQuery.TabIndex = 22
        Me.ButtonQuery.Text = "查询"
        Me.ButtonQuery.UseVisualStyleBackColor = False
        '
        'YPanel1
        '
        Me.YPanel1.BackColor = System.Drawing.Color.Transparent
        Me.YPanel1.Controls.Add(Me.TextBoxQueryLogContent)
        Me.YPanel1.Controls.Add(Me.ComboBoxVnoList)
        Me.YPanel1.Location = New System.Drawing.Point(203, 33)
        Me.YPanel1.Name = "YPanel1"
        Me.YPanel1.Size = New System.Drawing.Size(194, 24)
        Me.YPanel1.TabIndex = 23
        '
        'TextBoxQueryLogContent
        '
        Me.TextBoxQueryLogContent.Location = New System.Drawing.Point(57, -3)
        Me.TextBoxQueryLogContent.Name = "TextBoxQueryLogContent"
        Me.TextBoxQueryLogContent.Size = New System.Drawing.Size(82, 23)
        Me.TextBoxQueryLogContent.TabIndex = 23
        '
        'ComboBoxVnoList
        '
        Me.ComboBoxVnoList.FormattingEnabled = True
        Me.ComboBoxVnoList.Location = New System.Drawing.Point(0, -2)
        Me.ComboBoxVnoList.Name = "ComboBoxVnoList"
        Me.ComboBoxVnoList.Size = New System.Drawing.Size(51, 22)
        Me.ComboBoxVnoList.TabIndex = 24
        '
        'YDataGridViewLog
        '
        Me.YDataGridViewLog.AllowUserToAddRows = False
        Me.YDataGridViewLog.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.YDataGridViewLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YTableLayoutPanel1.SetColumnSpan(Me.YDataGridViewLog, 3)
        Me.YDataGridViewLog.ContextMenuStrip = Me.ContextMenuStripExportExcel
        Me.YDataGridViewLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewLog.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.YDataGridViewLog.EnableHeadersVisualStyles = False
        Me.YDataGridViewLog.Location = New System.Drawing.Point(3, 63)
        Me.YDataGridViewLog.Name = "YDataGridViewLog"
        Me.YTableLayoutPanel1.SetRowSpan(Me.YDataGridViewLog, 2)
        Me.YDataGridViewLog.RowTemplate.Height = 23
        Me.YDataGridViewLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewLog.Size = New System.Drawing.Size(580, 260)
        Me.YDataGridViewLog.TabIndex = 0
        Me.YDataGridViewLog.Tag = "叫车日志"
        '
        'TabPageAckReport
        '
        Me.TabPageAckReport.Controls.Add(Me.YTableLayoutPanel4)
        Me.TabPageAckReport.Location = New System.Drawing.Point(1, 21)
        Me.TabPageAckReport.Name = "TabPageAckReport"
        Me.TabPageAckReport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageAckReport.Size = New System.Drawing.Size(592, 332)
        Me.TabPageAckReport.TabIndex = 2
        Me.TabPageAckReport.Text = "接单报表"
        Me.TabPageAckReport.UseVisualStyleBackColor = True
        '
        'YTableLayoutPanel4
        '
        Me.YTableLayoutPanel4.BackColor = System.Drawing.Color.Transparent
        Me.YTableLayoutPanel4.ColumnCount = 2
        Me.YTableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.YTableLayoutPanel4.Controls.Add(Me.YDataGridViewAckReport, 0, 2)
        Me.YTableLayoutPanel4.Controls.Add(Me.UserControlDateTimePickerAckReport, 0, 0)
        Me.YTableLayoutPanel4.Controls.Add(Me.YnButtonAckReport, 1, 1)
        Me.YTableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YTableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.YTableLayoutPanel4.Name = "YTableLayoutPanel4"
        Me.YTableLayoutPanel4.RowCount = 3
        Me.YTableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.YTableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.YTableLayoutPanel4.Size = New System.Drawing.Size(586, 326)
        Me.YTableLayoutPanel4.TabIndex = 0
        '
        'YDataGridViewAckReport
        '
        Me.YDataGridViewAckReport.AllowUserToAddRows = False
        Me.YDataGridViewAckReport.AllowUserToDeleteRows = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.YDataGridViewAckReport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.YDataGridViewAckReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.YTableLayoutPanel4.SetColumnSpan(Me.YDataGridViewAckReport, 2)
        Me.YDataGridViewAckReport.ContextMenuStrip = Me.ContextMenuStripExportExcel
        Me.YDataGridViewAckReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YDataGridViewAckReport.EnableHeadersVisualStyles = False
        Me.YDataGridViewAckReport.Location = New System.Drawing.Point(3, 63)
        Me.YDataGridViewAckReport.Name = "YDataGridViewAckReport"
        Me.YDataGridViewAckReport.RowTemplate.Height = 23
        Me.YDataGridViewAckReport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.YDataGridViewAckReport.Size = New System.Drawing.Size(580, 260)
        Me.YDataGridViewAckReport.TabIndex = 0
        Me.YDataGridViewAckReport.Tag = "接单报表"
        '
        'UserControlDateTimePickerAckReport
        '
        Me.YTableLayoutPanel4.SetColumnSpan(Me.UserControlDateTimePickerAckReport, 2)
        Me.UserControlDateTimePickerAckReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlDateTimePickerAckReport.EndTime = New Date(2021, 8, 14, 23, 59, 59, 0)
        Me.UserControlDateTimePickerAckReport.EndTimeString = "到2021年08月14日23时59分结束"
        Me.UserControlDateTimePickerAckReport.Location = New System.Drawing.Point(1, 1)
        Me.UserControlDateTimePickerAckReport.Margin = New System.Windows.Forms.Padding(1)
        Me.UserControlDateTimePickerAckReport.Name = "UserControlDateTimePickerAckReport"
        Me.UserControlDateTimePickerAckReport.ReportTotalString = "报表时间为：2021年08月14日，报表数据从2021年08月14日00时00分开始到2021年08月14日23时59" &
    "分结束"
        Me.UserControlDateTimePickerAckReport.Size = New System.Drawing.Size(584, 28)
        Me.UserControlDateTimePickerAckReport.StartTime = New Date(2021, 8, 14, 0, 0, 1, 0)
        Me.UserControlDateTimePickerAckReport.StartTimeString = "从2021年08月14日00时00分开始"
        Me.UserControlDateTimePickerAckReport.TabIndex = 1
        '
        'YnButtonAckReport
        '
        Me.YnButtonAckReport.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonAckReport.BackgroundImage = CType(resources.GetObject("YnButtonAckReport.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonAckReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonAckReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonAckReport.FlatAppearance.BorderSize = 0
        Me.YnButtonAckReport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAckReport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonAckReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonAckReport.ForeColor = System.Drawing.Color.Black
        Me.YnButtonAckReport.Location = New System.Drawing.Point(529, 33)
        Me.YnButtonAckReport.Name = "YnButtonAckReport"
        Me.YnButtonAckReport.Size = New System.Drawing.Size(54, 24)
        Me.YnButtonAckReport.TabIndex = 2
        Me.YnButtonAckReport.Text = "查询"
        Me.YnButtonAckReport.UseVisualStyleBackColor = False
        '
        'YnButtonClosePhone
        '
        Me.YnButtonClosePhone.BackColor = System.Drawing.Color.Transparent
        Me.YnButtonClosePhone.BackgroundImage = CType(resources.GetObject("YnButtonClosePhone.BackgroundImage"), System.Drawing.Image)
        Me.YnButtonClosePhone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.YnButtonClosePhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YnButtonClosePhone.FlatAppearance.BorderSize = 0
        Me.YnButtonClosePhone.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClosePhone.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.YnButtonClosePhone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.YnButtonClosePhone.ForeColor = System.Drawing.Color.Black
        Me.YnButtonClosePhone.Location = New System.Drawing.Point(468, 63)
        Me.YnButtonClosePhone.Name = "YnButtonClosePhone"
        Me.YnButtonClosePhone.Size = New System.Drawing.Size(129, 134)
        Me.YnButtonClosePhone.TabIndex = 34
        Me.YnButtonClosePhone.Text = "断开"
        Me.YnButtonClosePhone.UseVisualStyleBackColor = False
        '
        'FormTaxiCall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 740)
        Me.Controls.Add(Me.YTableLayoutPanelTotal)
        Me.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Name = "FormTaxiCall"
        Me.TabText = "出租叫车"
        Me.Text = "出租叫车"
        Me.ContextMenuStripExportTxt.ResumeLayout(False)
        Me.ContextMenuStripExportExcel.ResumeLayout(False)
        Me.YTableLayoutPanelTotal.ResumeLayout(False)
        Me.YTableLayoutPanelTotal.PerformLayout()
        CType(Me.NumericUpDownCarNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.YTableLayoutPanel2.ResumeLayout(False)
        Me.YTableLayoutPanel3.ResumeLayout(False)
        Me.YTabControlLogDetails.ResumeLayout(False)
        Me.TabPageCallDetailLog.ResumeLayout(False)
        Me.TabPageCallLog.ResumeLayout(False)
        Me.YTableLayoutPanel1.ResumeLayout(False)
        Me.YPanel1.ResumeLayout(False)
        Me.YPanel1.PerformLayout()
        CType(Me.YDataGridViewLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAckReport.ResumeLayout(False)
        Me.YTableLayoutPanel4.ResumeLayout(False)
        CType(Me.YDataGridViewAckReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents YTableLayoutPanelTotal As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YLabelPhoneNum As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxPhoneNum As System.Windows.Forms.TextBox
    Friend WithEvents YLabelPhoneIncomingTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YnButtonPlayRecord As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabel1 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxAddr As System.Windows.Forms.ComboBox
    Friend WithEvents YnButtonSearch As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabel2 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabelCarNum As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents NumericUpDownCarNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents YnButtonSendCall As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabelAcceptCars As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YnButtonCancelCall As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YLabelSendOverCars As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxQueryLogType As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonQuery As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents RichTextBoxLogs As System.Windows.Forms.RichTextBox
    Friend WithEvents CheckedListBoxSendList As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBoxAcceptCars As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckedListBoxSendOverCars As System.Windows.Forms.CheckedListBox
    Friend WithEvents YTabControlLogDetails As WindowsControlLibrary.MyControls.YTabControl
    Friend WithEvents TabPageCallDetailLog As System.Windows.Forms.TabPage
    Friend WithEvents TabPageCallLog As System.Windows.Forms.TabPage
    Friend WithEvents YDataGridViewLog As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents UserControlDateTimePickerCallLog As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents YTableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents TextBoxQueryLogContent As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStripExportExcel As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemExportToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripExportTxt As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemSaveTxt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DateTimePickerInComingDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents YnButtonReopenVoiceBox As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ToolStripMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YnButtonOpenVoiceDir As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YPanel1 As WindowsControlLibrary.MyControls.YPanel
    Friend WithEvents ComboBoxVnoList As System.Windows.Forms.ComboBox
    Friend WithEvents YTableLayoutPanel2 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YTableLayoutPanel3 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YnButtonCallPhoneBlack As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonCarBlack As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonAddBlackPhone As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TabPageAckReport As System.Windows.Forms.TabPage
    Friend WithEvents YTableLayoutPanel4 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents YDataGridViewAckReport As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents UserControlDateTimePickerAckReport As WindowsControlLibrary.UserControlDateTimePicker
    Friend WithEvents YnButtonAckReport As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents YnButtonClosePhone As WindowsControlLibrary.MyControls.YNButton
End Class
