<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDriverManager
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DriverAddressLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverCardLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverIDLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverMobileTelephoneLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverNameLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverPhoneLabel As WindowsControlLibrary.MyControls.YLabel
        Dim DriverZhengShuLabel As WindowsControlLibrary.MyControls.YLabel
        Dim OtherLabel As WindowsControlLibrary.MyControls.YLabel
        Dim VehicleSNLabel As WindowsControlLibrary.MyControls.YLabel
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDriverManager))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New WindowsControlLibrary.MyControls.YSplitContainer()
        Me.ButtonBindVno = New WindowsControlLibrary.MyControls.YNButton()
        Me.LabelVnoList = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxVnoList = New System.Windows.Forms.ComboBox()
        Me.ComboBoxDriverName = New System.Windows.Forms.ComboBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonChange = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelDeleteDb = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonViewPhoto = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.PictureBoxPhoto = New System.Windows.Forms.PictureBox()
        Me.DriverAddressTextBox = New System.Windows.Forms.TextBox()
        Me.DriverCardTextBox = New System.Windows.Forms.TextBox()
        Me.DriverIDTextBox = New System.Windows.Forms.TextBox()
        Me.DriverMobileTelephoneTextBox = New System.Windows.Forms.TextBox()
        Me.DriverPhoneTextBox = New System.Windows.Forms.TextBox()
        Me.DriverZhengShuTextBox = New System.Windows.Forms.TextBox()
        Me.OtherTextBox = New System.Windows.Forms.TextBox()
        Me.VehicleSNTextBox = New System.Windows.Forms.TextBox()
        Me.ClassDriverDataGridView = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.CenterSN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VehicleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverICCard = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverMobileTelephone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverPhone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverZhengShu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DriverCardId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Other = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VehicleSN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClassDriverBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.LabelVno = New System.Windows.Forms.Label()
        Me.TextBoxVNO = New System.Windows.Forms.TextBox()
        Me.LabelID = New System.Windows.Forms.Label()
        Me.TextBoxDriverCardID = New System.Windows.Forms.TextBox()
        DriverAddressLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverCardLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverIDLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverMobileTelephoneLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverNameLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverPhoneLabel = New WindowsControlLibrary.MyControls.YLabel()
        DriverZhengShuLabel = New WindowsControlLibrary.MyControls.YLabel()
        OtherLabel = New WindowsControlLibrary.MyControls.YLabel()
        VehicleSNLabel = New WindowsControlLibrary.MyControls.YLabel()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PictureBoxPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClassDriverDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.ClassDriverBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DriverAddressLabel
        '
        DriverAddressLabel.AutoSize = True
        DriverAddressLabel.BackColor = System.Drawing.Color.Transparent
        DriverAddressLabel.Location = New System.Drawing.Point(15, 81)
        DriverAddressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverAddressLabel.Name = "DriverAddressLabel"
        DriverAddressLabel.Size = New System.Drawing.Size(45, 15)
        DriverAddressLabel.TabIndex = 2
        DriverAddressLabel.Text = "地址:"
        '
        'DriverCardLabel
        '
        DriverCardLabel.AutoSize = True
        DriverCardLabel.BackColor = System.Drawing.Color.Transparent
        DriverCardLabel.Location = New System.Drawing.Point(15, 119)
        DriverCardLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverCardLabel.Name = "DriverCardLabel"
        DriverCardLabel.Size = New System.Drawing.Size(61, 15)
        DriverCardLabel.TabIndex = 4
        DriverCardLabel.Text = "IC卡号:"
        '
        'DriverIDLabel
        '
        DriverIDLabel.AutoSize = True
        DriverIDLabel.BackColor = System.Drawing.Color.Transparent
        DriverIDLabel.Location = New System.Drawing.Point(395, 260)
        DriverIDLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverIDLabel.Name = "DriverIDLabel"
        DriverIDLabel.Size = New System.Drawing.Size(87, 15)
        DriverIDLabel.TabIndex = 6
        DriverIDLabel.Text = "Driver ID:"
        DriverIDLabel.Visible = False
        '
        'DriverMobileTelephoneLabel
        '
        DriverMobileTelephoneLabel.AutoSize = True
        DriverMobileTelephoneLabel.BackColor = System.Drawing.Color.Transparent
        DriverMobileTelephoneLabel.Location = New System.Drawing.Point(15, 156)
        DriverMobileTelephoneLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverMobileTelephoneLabel.Name = "DriverMobileTelephoneLabel"
        DriverMobileTelephoneLabel.Size = New System.Drawing.Size(45, 15)
        DriverMobileTelephoneLabel.TabIndex = 8
        DriverMobileTelephoneLabel.Text = "手机:"
        '
        'DriverNameLabel
        '
        DriverNameLabel.AutoSize = True
        DriverNameLabel.BackColor = System.Drawing.Color.Transparent
        DriverNameLabel.Location = New System.Drawing.Point(15, 44)
        DriverNameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverNameLabel.Name = "DriverNameLabel"
        DriverNameLabel.Size = New System.Drawing.Size(45, 15)
        DriverNameLabel.TabIndex = 10
        DriverNameLabel.Text = "姓名:"
        '
        'DriverPhoneLabel
        '
        DriverPhoneLabel.AutoSize = True
        DriverPhoneLabel.BackColor = System.Drawing.Color.Transparent
        DriverPhoneLabel.Location = New System.Drawing.Point(15, 194)
        DriverPhoneLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverPhoneLabel.Name = "DriverPhoneLabel"
        DriverPhoneLabel.Size = New System.Drawing.Size(45, 15)
        DriverPhoneLabel.TabIndex = 12
        DriverPhoneLabel.Text = "驾龄:"
        '
        'DriverZhengShuLabel
        '
        DriverZhengShuLabel.AutoSize = True
        DriverZhengShuLabel.BackColor = System.Drawing.Color.Transparent
        DriverZhengShuLabel.Location = New System.Drawing.Point(15, 231)
        DriverZhengShuLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DriverZhengShuLabel.Name = "DriverZhengShuLabel"
        DriverZhengShuLabel.Size = New System.Drawing.Size(60, 15)
        DriverZhengShuLabel.TabIndex = 14
        DriverZhengShuLabel.Text = "驾驶证:"
        '
        'OtherLabel
        '
        OtherLabel.AutoSize = True
        OtherLabel.BackColor = System.Drawing.Color.Transparent
        OtherLabel.Location = New System.Drawing.Point(313, 159)
        OtherLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        OtherLabel.Name = "OtherLabel"
        OtherLabel.Size = New System.Drawing.Size(45, 15)
        OtherLabel.TabIndex = 16
        OtherLabel.Text = "其它:"
        '
        'VehicleSNLabel
        '
        VehicleSNLabel.AutoSize = True
        VehicleSNLabel.BackColor = System.Drawing.Color.Transparent
        VehicleSNLabel.Location = New System.Drawing.Point(13, 267)
        VehicleSNLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        VehicleSNLabel.Name = "VehicleSNLabel"
        VehicleSNLabel.Size = New System.Drawing.Size(95, 15)
        VehicleSNLabel.TabIndex = 18
        VehicleSNLabel.Text = "Vehicle SN:"
        VehicleSNLabel.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBoxDriverCardID)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelID)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBoxVNO)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelVno)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ButtonBindVno)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelVnoList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBoxVnoList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBoxDriverName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBoxPhoto)
        Me.SplitContainer1.Panel1.Controls.Add(DriverAddressLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverAddressTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(DriverCardLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverCardTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(DriverIDLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverIDTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(DriverMobileTelephoneLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverMobileTelephoneTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(DriverNameLabel)
        Me.SplitContainer1.Panel1.Controls.Add(DriverPhoneLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverPhoneTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(DriverZhengShuLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DriverZhengShuTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(OtherLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OtherTextBox)
        Me.SplitContainer1.Panel1.Controls.Add(VehicleSNLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.VehicleSNTextBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.ClassDriverDataGridView)
        Me.SplitContainer1.Size = New System.Drawing.Size(1016, 560)
        Me.SplitContainer1.SplitterDistance = 300
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 0
        '
        'ButtonBindVno
        '
        Me.ButtonBindVno.BackColor = System.Drawing.Color.Transparent
        Me.ButtonBindVno.BackgroundImage = CType(resources.GetObject("ButtonBindVno.BackgroundImage"), System.Drawing.Image)
        Me.ButtonBindVno.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonBindVno.FlatAppearance.BorderSize = 0
        Me.ButtonBindVno.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonBindVno.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonBindVno.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonBindVno.ForeColor = System.Drawing.Color.Black
        Me.ButtonBindVno.Location = New System.Drawing.Point(525, 40)
        Me.ButtonBindVno.Name = "ButtonBindVno"
        Me.ButtonBindVno.Size = New System.Drawing.Size(75, 23)
        Me.ButtonBindVno.TabIndex = 26
        Me.ButtonBindVno.Text = "绑定"
        Me.ButtonBindVno.UseVisualStyleBackColor = True
        '
        'LabelVnoList
        '
        Me.LabelVnoList.AutoSize = True
        Me.LabelVnoList.BackColor = System.Drawing.Color.Transparent
        Me.LabelVnoList.Location = New System.Drawing.Point(313, 44)
        Me.LabelVnoList.Name = "LabelVnoList"
        Me.LabelVnoList.Size = New System.Drawing.Size(82, 15)
        Me.LabelVnoList.TabIndex = 25
        Me.LabelVnoList.Text = "车牌号列表"
        '
        'ComboBoxVnoList
        '
        Me.ComboBoxVnoList.FormattingEnabled = True
        Me.ComboBoxVnoList.Location = New System.Drawing.Point(398, 40)
        Me.ComboBoxVnoList.Name = "ComboBoxVnoList"
        Me.ComboBoxVnoList.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxVnoList.TabIndex = 24
        '
        'ComboBoxDriverName
        '
        Me.ComboBoxDriverName.FormattingEnabled = True
        Me.ComboBoxDriverName.Location = New System.Drawing.Point(95, 40)
        Me.ComboBoxDriverName.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxDriverName.Name = "ComboBoxDriverName"
        Me.ComboBoxDriverName.Size = New System.Drawing.Size(187, 23)
        Me.ComboBoxDriverName.TabIndex = 23
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAdd, Me.ToolStripButtonChange, Me.ToolStripButtonDelete, Me.ToolStripLabelDeleteDb, Me.ToolStripButtonViewPhoto, Me.ToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(629, 25)
        Me.ToolStrip1.TabIndex = 22
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonAdd
        '
        Me.ToolStripButtonAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAdd.Name = "ToolStripButtonAdd"
        Me.ToolStripButtonAdd.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripButtonAdd.Text = "添加"
        '
        'ToolStripButtonChange
        '
        Me.ToolStripButtonChange.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonChange.Image = CType(resources.GetObject("ToolStripButtonChange.Image"), System.Drawing.Image)
        Me.ToolStripButtonChange.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonChange.Name = "ToolStripButtonChange"
        Me.ToolStripButtonChange.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripButtonChange.Text = "修改"
        '
        'ToolStripButtonDelete
        '
        Me.ToolStripButtonDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDelete.Name = "ToolStripButtonDelete"
        Me.ToolStripButtonDelete.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripButtonDelete.Text = "删除"
        '
        'ToolStripLabelDeleteDb
        '
        Me.ToolStripLabelDeleteDb.Name = "ToolStripLabelDeleteDb"
        Me.ToolStripLabelDeleteDb.Size = New System.Drawing.Size(67, 22)
        Me.ToolStripLabelDeleteDb.Text = "彻底删除"
        '
        'ToolStripButtonViewPhoto
        '
        Me.ToolStripButtonViewPhoto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewPhoto.Name = "ToolStripButtonViewPhoto"
        Me.ToolStripButtonViewPhoto.Size = New System.Drawing.Size(71, 22)
        Me.ToolStripButtonViewPhoto.Text = "查看照片"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(71, 22)
        Me.ToolStripButton1.Text = "刷新司机"
        '
        'PictureBoxPhoto
        '
        Me.PictureBoxPhoto.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBoxPhoto.Image = My.Resources.Resources.实时监控icon
        Me.PictureBoxPhoto.Location = New System.Drawing.Point(629, 0)
        Me.PictureBoxPhoto.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBoxPhoto.Name = "PictureBoxPhoto"
        Me.PictureBoxPhoto.Size = New System.Drawing.Size(387, 300)
        Me.PictureBoxPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxPhoto.TabIndex = 20
        Me.PictureBoxPhoto.TabStop = False
        '
        'DriverAddressTextBox
        '
        Me.DriverAddressTextBox.Location = New System.Drawing.Point(95, 81)
        Me.DriverAddressTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverAddressTextBox.Name = "DriverAddressTextBox"
        Me.DriverAddressTextBox.Size = New System.Drawing.Size(187, 25)
        Me.DriverAddressTextBox.TabIndex = 3
        '
        'DriverCardTextBox
        '
        Me.DriverCardTextBox.Location = New System.Drawing.Point(95, 119)
        Me.DriverCardTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverCardTextBox.Name = "DriverCardTextBox"
        Me.DriverCardTextBox.Size = New System.Drawing.Size(187, 25)
        Me.DriverCardTextBox.TabIndex = 5
        '
        'DriverIDTextBox
        '
        Me.DriverIDTextBox.Location = New System.Drawing.Point(490, 257)
        Me.DriverIDTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverIDTextBox.Name = "DriverIDTextBox"
        Me.DriverIDTextBox.Size = New System.Drawing.Size(132, 25)
        Me.DriverIDTextBox.TabIndex = 7
        Me.DriverIDTextBox.Visible = False
        '
        'DriverMobileTelephoneTextBox
        '
        Me.DriverMobileTelephoneTextBox.Location = New System.Drawing.Point(95, 156)
        Me.DriverMobileTelephoneTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverMobileTelephoneTextBox.Name = "DriverMobileTelephoneTextBox"
        Me.DriverMobileTelephoneTextBox.Size = New System.Drawing.Size(187, 25)
        Me.DriverMobileTelephoneTextBox.TabIndex = 9
        '
        'DriverPhoneTextBox
        '
        Me.DriverPhoneTextBox.Location = New System.Drawing.Point(95, 194)
        Me.DriverPhoneTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverPhoneTextBox.Name = "DriverPhoneTextBox"
        Me.DriverPhoneTextBox.Size = New System.Drawing.Size(187, 25)
        Me.DriverPhoneTextBox.TabIndex = 13
        '
        'DriverZhengShuTextBox
        '
        Me.DriverZhengShuTextBox.Location = New System.Drawing.Point(95, 231)
        Me.DriverZhengShuTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DriverZhengShuTextBox.Name = "DriverZhengShuTextBox"
        Me.DriverZhengShuTextBox.Size = New System.Drawing.Size(187, 25)
        Me.DriverZhengShuTextBox.TabIndex = 15
        '
        'OtherTextBox
        '
        Me.OtherTextBox.Location = New System.Drawing.Point(398, 156)
        Me.OtherTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.OtherTextBox.Multiline = True
        Me.OtherTextBox.Name = "OtherTextBox"
        Me.OtherTextBox.Size = New System.Drawing.Size(214, 100)
        Me.OtherTextBox.TabIndex = 17
        '
        'VehicleSNTextBox
        '
        Me.VehicleSNTextBox.Location = New System.Drawing.Point(116, 264)
        Me.VehicleSNTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.VehicleSNTextBox.Name = "VehicleSNTextBox"
        Me.VehicleSNTextBox.Size = New System.Drawing.Size(132, 25)
        Me.VehicleSNTextBox.TabIndex = 19
        Me.VehicleSNTextBox.Visible = False
        '
        'ClassDriverDataGridView
        '
        Me.ClassDriverDataGridView.AllowUserToAddRows = False
        Me.ClassDriverDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Black
        Me.ClassDriverDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.ClassDriverDataGridView.AutoGenerateColumns = False
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClassDriverDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.ClassDriverDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ClassDriverDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CenterSN, Me.DriverID, Me.VehicleNo, Me.DriverName, Me.DriverICCard, Me.DriverAddress, Me.DriverMobileTelephone, Me.DriverPhone, Me.DriverZhengShu, Me.DriverCardId, Me.Other, Me.VehicleSN})
        Me.ClassDriverDataGridView.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ClassDriverDataGridView.DataSource = Me.ClassDriverBindingSource
        Me.ClassDriverDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClassDriverDataGridView.EnableHeadersVisualStyles = False
        Me.ClassDriverDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ClassDriverDataGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.ClassDriverDataGridView.MultiSelect = False
        Me.ClassDriverDataGridView.Name = "ClassDriverDataGridView"
        Me.ClassDriverDataGridView.RowTemplate.Height = 23
        Me.ClassDriverDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ClassDriverDataGridView.Size = New System.Drawing.Size(1016, 255)
        Me.ClassDriverDataGridView.TabIndex = 0
        '
        'CenterSN
        '
        Me.CenterSN.DataPropertyName = "CenterSN"
        Me.CenterSN.HeaderText = "CenterSN"
        Me.CenterSN.Name = "CenterSN"
        Me.CenterSN.Visible = False
        '
        'DriverID
        '
        Me.DriverID.DataPropertyName = "DriverID"
        Me.DriverID.HeaderText = "DriverID"
        Me.DriverID.Name = "DriverID"
        Me.DriverID.Visible = False
        '
        'VehicleNo
        '
        Me.VehicleNo.DataPropertyName = "VehicleNo"
        Me.VehicleNo.HeaderText = "车牌号"
        Me.VehicleNo.Name = "VehicleNo"
        '
        'DriverName
        '
        Me.DriverName.DataPropertyName = "DriverName"
        Me.DriverName.HeaderText = "姓名"
        Me.DriverName.Name = "DriverName"
        '
        'DriverICCard
        '
        Me.DriverICCard.DataPropertyName = "DriverICCard"
        Me.DriverICCard.HeaderText = "IC卡"
        Me.DriverICCard.Name = "DriverICCard"
        '
        'DriverAddress
        '
        Me.DriverAddress.DataPropertyName = "DriverAddress"
        Me.DriverAddress.HeaderText = "地址"
        Me.DriverAddress.Name = "DriverAddress"
        '
        'DriverMobileTelephone
        '
        Me.DriverMobileTelephone.DataPropertyName = "DriverMobileTelephone"
        Me.DriverMobileTelephone.HeaderText = "手机"
        Me.DriverMobileTelephone.Name = "DriverMobileTelephone"
        '
        'DriverPhone
        '
        Me.DriverPhone.DataPropertyName = "DriverPhone"
        Me.DriverPhone.HeaderText = "驾龄"
        Me.DriverPhone.Name = "DriverPhone"
        '
        'DriverZhengShu
        '
        Me.DriverZhengShu.DataPropertyName = "DriverZhengShu"
        Me.DriverZhengShu.HeaderText = "驾驶证"
        Me.DriverZhengShu.Name = "DriverZhengShu"
        '
        'DriverCardId
        '
        Me.DriverCardId.DataPropertyName = "DriverCardId"
        Me.DriverCardId.HeaderText = "身份证"
        Me.DriverCardId.Name = "DriverCardId"
        '
        'Other
        '
        Me.Other.DataPropertyName = "Other"
        Me.Other.HeaderText = "其它"
        Me.Other.Name = "Other"
        '
        'VehicleSN
        '
        Me.VehicleSN.DataPropertyName = "VehicleSN"
        Me.VehicleSN.HeaderText = "VehicleSN"
        Me.VehicleSN.Name = "VehicleSN"
        Me.VehicleSN.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出EXCELToolStripMenuItem, Me.导出TXTToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(145, 48)
        '
        '导出EXCELToolStripMenuItem
        '
        Me.导出EXCELToolStripMenuItem.Name = "导出EXCELToolStripMenuItem"
        Me.导出EXCELToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.导出EXCELToolStripMenuItem.Text = "导出EXCEL"
        '
        '导出TXTToolStripMenuItem
        '
        Me.导出TXTToolStripMenuItem.Name = "导出TXTToolStripMenuItem"
        Me.导出TXTToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.导出TXTToolStripMenuItem.Text = "导出TXT"
        '
        'ClassDriverBindingSource
        '
        Me.ClassDriverBindingSource.AllowNew = False
        Me.ClassDriverBindingSource.DataSource = GetType(WindowsControlLibrary.ClassDriver)
        '
        'LabelVno
        '
        Me.LabelVno.AutoSize = True
        Me.LabelVno.Location = New System.Drawing.Point(313, 84)
        Me.LabelVno.Name = "LabelVno"
        Me.LabelVno.Size = New System.Drawing.Size(67, 15)
        Me.LabelVno.TabIndex = 27
        Me.LabelVno.Text = "车牌号："
        '
        'TextBoxVNO
        '
        Me.TextBoxVNO.Location = New System.Drawing.Point(398, 78)
        Me.TextBoxVNO.Name = "TextBoxVNO"
        Me.TextBoxVNO.Size = New System.Drawing.Size(100, 25)
        Me.TextBoxVNO.TabIndex = 28
        '
        'LabelID
        '
        Me.LabelID.AutoSize = True
        Me.LabelID.Location = New System.Drawing.Point(313, 122)
        Me.LabelID.Name = "LabelID"
        Me.LabelID.Size = New System.Drawing.Size(67, 15)
        Me.LabelID.TabIndex = 29
        Me.LabelID.Text = "身份证："
        '
        'TextBoxDriverCardID
        '
        Me.TextBoxDriverCardID.Location = New System.Drawing.Point(398, 119)
        Me.TextBoxDriverCardID.Name = "TextBoxDriverCardID"
        Me.TextBoxDriverCardID.Size = New System.Drawing.Size(214, 25)
        Me.TextBoxDriverCardID.TabIndex = 30
        '
        'FormDriverManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 560)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormDriverManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "司机信息"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PictureBoxPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClassDriverDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.ClassDriverBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
