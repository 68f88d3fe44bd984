<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlDateTimePicker
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlDateTimePicker))
        Me.DateTimePickerEndTime = New System.Windows.Forms.DateTimePicker()
        Me.LabelEndTime = New System.Windows.Forms.Label()
        Me.DateTimePickerStartTime = New System.Windows.Forms.DateTimePicker()
        Me.LabelStartTime = New System.Windows.Forms.Label()
        Me.GroupBoxMain = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ComboBoxList = New System.Windows.Forms.ComboBox()
        Me.GroupBoxMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'DateTimePickerEndTime
        '
        Me.DateTimePickerEndTime.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.DateTimePickerEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerEndTime.Location = New System.Drawing.Point(318, 3)
        Me.DateTimePickerEndTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePickerEndTime.Name = "DateTimePickerEndTime"
        Me.DateTimePickerEndTime.ShowUpDown = True
        Me.DateTimePickerEndTime.Size = New System.Drawing.Size(160, 25)
        Me.DateTimePickerEndTime.TabIndex = 3
        '
        'LabelEndTime
        '
        Me.LabelEndTime.AutoSize = True
        Me.LabelEndTime.Location = New System.Drawing.Point(238, 8)
        Me.LabelEndTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelEndTime.Name = "LabelEndTime"
        Me.LabelEndTime.Size = New System.Drawing.Size(75, 15)
        Me.LabelEndTime.TabIndex = 2
        Me.LabelEndTime.Text = "结束时间:"
        '
        'DateTimePickerStartTime
        '
        Me.DateTimePickerStartTime.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.DateTimePickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerStartTime.Location = New System.Drawing.Point(78, 3)
        Me.DateTimePickerStartTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePickerStartTime.Name = "DateTimePickerStartTime"
        Me.DateTimePickerStartTime.ShowUpDown = True
        Me.DateTimePickerStartTime.Size = New System.Drawing.Size(159, 25)
        Me.DateTimePickerStartTime.TabIndex = 1
        '
        'LabelStartTime
        '
        Me.LabelStartTime.AutoSize = True
        Me.LabelStartTime.Location = New System.Drawing.Point(0, 8)
        Me.LabelStartTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStartTime.Name = "LabelStartTime"
        Me.LabelStartTime.Size = New System.Drawing.Size(75, 15)
        Me.LabelStartTime.TabIndex = 0
        Me.LabelStartTime.Text = "开始时间:"
        '
        'GroupBoxMain
        '
        Me.GroupBoxMain.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxMain.BackgroundImage = CType(resources.GetObject("GroupBoxMain.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxMain.Controls.Add(Me.ComboBoxList)
        Me.GroupBoxMain.Controls.Add(Me.LabelStartTime)
        Me.GroupBoxMain.Controls.Add(Me.DateTimePickerEndTime)
        Me.GroupBoxMain.Controls.Add(Me.DateTimePickerStartTime)
        Me.GroupBoxMain.Controls.Add(Me.LabelEndTime)
        Me.GroupBoxMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMain.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxMain.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxMain.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBoxMain.Name = "GroupBoxMain"
        Me.GroupBoxMain.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBoxMain.Size = New System.Drawing.Size(606, 34)
        Me.GroupBoxMain.TabIndex = 4
        Me.GroupBoxMain.TabStop = False
        '
        'ComboBoxList
        '
        Me.ComboBoxList.FormattingEnabled = True
        Me.ComboBoxList.Location = New System.Drawing.Point(488, 4)
        Me.ComboBoxList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxList.Name = "ComboBoxList"
        Me.ComboBoxList.Size = New System.Drawing.Size(113, 23)
        Me.ComboBoxList.TabIndex = 4
        '
        'UserControlDateTimePicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxMain)
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.Name = "UserControlDateTimePicker"
        Me.Size = New System.Drawing.Size(606, 34)
        Me.GroupBoxMain.ResumeLayout(False)
        Me.GroupBoxMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DateTimePickerEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelEndTime As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelStartTime As System.Windows.Forms.Label
    Friend WithEvents GroupBoxMain As MyControls.YGroupBox
    Friend WithEvents ComboBoxList As System.Windows.Forms.ComboBox
End Class
