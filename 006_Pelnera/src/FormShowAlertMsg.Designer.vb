<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormShowAlertMsg
    Inherits WindowsControlLibrary.MyControls.YWinForm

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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormShowAlertMsg))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.AlertMsgBindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
    Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
    Me.AlertMsgBindingSource = New System.Windows.Forms.BindingSource(Me.components)
    Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
    Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
    Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
    Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
    Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
    Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
    Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
    Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
    Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.AlertMsgBindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
    Me.AlertMsgDataGridView = New WindowsControlLibrary.MyControls.YDataGridView()
    Me.Vno = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.GroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Owner = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Phone = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.MsgContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.alertPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Longtitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Latitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.AlertTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.IsBatched = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.WhoBatch = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.BatchDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.BatchDetails = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.BatchCsn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.BatchCsnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.WhyAlert = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ContextMenuStripAlertShow = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.导出TXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.导出EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    CType(Me.AlertMsgBindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.AlertMsgBindingNavigator.SuspendLayout()
    CType(Me.AlertMsgBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.AlertMsgDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ContextMenuStripAlertShow.SuspendLayout()
    Me.SuspendLayout()
    '
    'AlertMsgBindingNavigator
    '
    Me.AlertMsgBindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
    Me.AlertMsgBindingNavigator.BindingSource = Me.AlertMsgBindingSource
    Me.AlertMsgBindingNavigator.CountItem = Me.BindingNavigatorCountItem
    Me.AlertMsgBindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
    Me.AlertMsgBindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem, Me.AlertMsgBindingNavigatorSaveItem})
    Me.AlertMsgBindingNavigator.Location = New System.Drawing.Point(0, 0)
    Me.AlertMsgBindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
    Me.AlertMsgBindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
    Me.AlertMsgBindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
    Me.AlertMsgBindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
    Me.AlertMsgBindingNavigator.Name = "AlertMsgBindingNavigator"
    Me.AlertMsgBindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
    Me.AlertMsgBindingNavigator.Size = New System.Drawing.Size(1167, 25)
    Me.AlertMsgBindingNavigator.TabIndex = 0
    Me.AlertMsgBindingNavigator.Text = "BindingNavigator1"
    '
    'BindingNavigatorAddNewItem
    '
    Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorAddNewItem.Image = CType(resources.GetObject("BindingNavigatorAddNewItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
    Me.BindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorAddNewItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorAddNewItem.Text = "新添"
    '
    'AlertMsgBindingSource
    '
    Me.AlertMsgBindingSource.DataSource = GetType(WindowsControlLibrary.ClassAlertMsg)
    '
    'BindingNavigatorCountItem
    '
    Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
    Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(47, 22)
    Me.BindingNavigatorCountItem.Text = "/ {0}"
    Me.BindingNavigatorCountItem.ToolTipText = "总项数"
    '
    'BindingNavigatorDeleteItem
    '
    Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorDeleteItem.Image = CType(resources.GetObject("BindingNavigatorDeleteItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
    Me.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorDeleteItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorDeleteItem.Text = "删除"
    '
    'BindingNavigatorMoveFirstItem
    '
    Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
    Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorMoveFirstItem.Text = "移到第一条记录"
    '
    'BindingNavigatorMovePreviousItem
    '
    Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
    Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorMovePreviousItem.Text = "移到上一条记录"
    '
    'BindingNavigatorSeparator
    '
    Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
    Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
    '
    'BindingNavigatorPositionItem
    '
    Me.BindingNavigatorPositionItem.AccessibleName = "位置"
    Me.BindingNavigatorPositionItem.AutoSize = False
    Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
    Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(65, 25)
    Me.BindingNavigatorPositionItem.Text = "0"
    Me.BindingNavigatorPositionItem.ToolTipText = "当前位置"
    '
    'BindingNavigatorSeparator1
    '
    Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
    Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
    '
    'BindingNavigatorMoveNextItem
    '
    Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
    Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorMoveNextItem.Text = "移到下一条记录"
    '
    'BindingNavigatorMoveLastItem
    '
    Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
    Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
    Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
    Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
    Me.BindingNavigatorMoveLastItem.Text = "移到最后一条记录"
    '
    'BindingNavigatorSeparator2
    '
    Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
    Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
    '
    'AlertMsgBindingNavigatorSaveItem
    '
    Me.AlertMsgBindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.AlertMsgBindingNavigatorSaveItem.Enabled = False
    Me.AlertMsgBindingNavigatorSaveItem.Image = CType(resources.GetObject("AlertMsgBindingNavigatorSaveItem.Image"), System.Drawing.Image)
    Me.AlertMsgBindingNavigatorSaveItem.Name = "AlertMsgBindingNavigatorSaveItem"
    Me.AlertMsgBindingNavigatorSaveItem.Size = New System.Drawing.Size(23, 22)
    Me.AlertMsgBindingNavigatorSaveItem.Text = "保存数据"
    '
    'AlertMsgDataGridView
    '
    Me.AlertMsgDataGridView.AllowUserToAddRows = False
    Me.AlertMsgDataGridView.AllowUserToDeleteRows = False
    Me.AlertMsgDataGridView.AllowUserToOrderColumns = True
    DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.AlertMsgDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    Me.AlertMsgDataGridView.AutoGenerateColumns = False
    Me.AlertMsgDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.AlertMsgDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Vno, Me.GroupName, Me.Owner, Me.Phone, Me.MsgContent, Me.alertPosition, Me.Longtitude, Me.Latitude, Me.AlertTime, Me.IsBatched, Me.WhoBatch, Me.BatchDate, Me.BatchDetails, Me.BatchCsn, Me.BatchCsnName, Me.WhyAlert, Me.DataGridViewTextBoxColumn12})
    Me.AlertMsgDataGridView.ContextMenuStrip = Me.ContextMenuStripAlertShow
    Me.AlertMsgDataGridView.DataSource = Me.AlertMsgBindingSource
    Me.AlertMsgDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AlertMsgDataGridView.Location = New System.Drawing.Point(0, 25)
    Me.AlertMsgDataGridView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.AlertMsgDataGridView.MultiSelect = False
    Me.AlertMsgDataGridView.Name = "AlertMsgDataGridView"
    Me.AlertMsgDataGridView.ReadOnly = True
    Me.AlertMsgDataGridView.RowTemplate.Height = 23
    Me.AlertMsgDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.AlertMsgDataGridView.Size = New System.Drawing.Size(1167, 469)
    Me.AlertMsgDataGridView.TabIndex = 1
    '
    'Vno
    '
    Me.Vno.DataPropertyName = "Vno"
    Me.Vno.HeaderText = "车牌号"
    Me.Vno.Name = "Vno"
    Me.Vno.ReadOnly = True
    '
    'GroupName
    '
    Me.GroupName.DataPropertyName = "Gongsi"
    Me.GroupName.HeaderText = "公司"
    Me.GroupName.Name = "GroupName"
    Me.GroupName.ReadOnly = True
    '
    'Owner
    '
    Me.Owner.DataPropertyName = "Owner"
    Me.Owner.HeaderText = "驾驶员"
    Me.Owner.Name = "Owner"
    Me.Owner.ReadOnly = True
    '
    'Phone
    '
    Me.Phone.DataPropertyName = "Phone"
    Me.Phone.HeaderText = "电话"
    Me.Phone.Name = "Phone"
    Me.Phone.ReadOnly = True
    '
    'MsgContent
    '
    Me.MsgContent.DataPropertyName = "MsgContent"
    Me.MsgContent.HeaderText = "报警内容"
    Me.MsgContent.Name = "MsgContent"
    Me.MsgContent.ReadOnly = True
    '
    'alertPosition
    '
    Me.alertPosition.DataPropertyName = "alertPosition"
    Me.alertPosition.HeaderText = "报警位置"
    Me.alertPosition.Name = "alertPosition"
    Me.alertPosition.ReadOnly = True
    '
    'Longtitude
    '
    Me.Longtitude.DataPropertyName = "Longtitude"
    Me.Longtitude.HeaderText = "经度"
    Me.Longtitude.Name = "Longtitude"
    Me.Longtitude.ReadOnly = True
    '
    'Latitude
    '
    Me.Latitude.DataPropertyName = "Latitude"
    Me.Latitude.HeaderText = "纬度"
    Me.Latitude.Name = "Latitude"
    Me.Latitude.ReadOnly = True
    '
    'AlertTime
    '
    Me.AlertTime.DataPropertyName = "AlertTime"
    Me.AlertTime.HeaderText = "报警时间"
    Me.AlertTime.Name = "AlertTime"
    Me.AlertTime.ReadOnly = True
    '
    'IsBatched
    '
    Me.IsBatched.DataPropertyName = "IsBatched"
    Me.IsBatched.HeaderText = "是否处理"
    Me.IsBatched.Name = "IsBatched"
    Me.IsBatched.ReadOnly = True
    '
    'WhoBatch
    '
    Me.WhoBatch.DataPropertyName = "WhoBatch"
    Me.WhoBatch.HeaderText = "处理人"
    Me.WhoBatch.Name = "WhoBatch"
    Me.WhoBatch.ReadOnly = True
    '
    'BatchDate
    '
    Me.BatchDate.DataPropertyName = "BatchDate"
    Me.BatchDate.HeaderText = "处理日期"
    Me.BatchDate.Name = "BatchDate"
    Me.BatchDate.ReadOnly = True
    '
    'BatchDetails
    '
    Me.BatchDetails.DataPropertyName = "BatchDetails"
    Me.BatchDetails.HeaderText = "详细处理信息"
    Me.BatchDetails.Name = "BatchDetails"
    Me.BatchDetails.ReadOnly = True
    '
    'BatchCsn
    '
    Me.BatchCsn.DataPropertyName = "BatchCsn"
    Me.BatchCsn.HeaderText = "BatchCsn"
    Me.BatchCsn.Name = "BatchCsn"
    Me.BatchCsn.ReadOnly = True
    Me.BatchCsn.Visible = False
    '
    'BatchCsnName
    '
    Me.BatchCsnName.DataPropertyName = "BatchCsnName"
    Me.BatchCsnName.HeaderText = "处理中心"
    Me.BatchCsnName.Name = "BatchCsnName"
    Me.BatchCsnName.ReadOnly = True
    '
    'WhyAlert
    '
    Me.WhyAlert.DataPropertyName = "WhyAlert"
    Me.WhyAlert.HeaderText = "报警原因"
    Me.WhyAlert.Name = "WhyAlert"
    Me.WhyAlert.ReadOnly = True
    '
    'DataGridViewTextBoxColumn12
    '
    Me.DataGridViewTextBoxColumn12.DataPropertyName = "Vsn"
    Me.DataGridViewTextBoxColumn12.HeaderText = "Vsn"
    Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
    Me.DataGridViewTextBoxColumn12.ReadOnly = True
    Me.DataGridViewTextBoxColumn12.Visible = False
    '
    'ContextMenuStripAlertShow
    '
    Me.ContextMenuStripAlertShow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出TXTToolStripMenuItem, Me.导出EXCELToolStripMenuItem})
    Me.ContextMenuStripAlertShow.Name = "ContextMenuStripAlertShow"
    Me.ContextMenuStripAlertShow.Size = New System.Drawing.Size(125, 48)
    '
    '导出TXTToolStripMenuItem
    '
    Me.导出TXTToolStripMenuItem.Name = "导出TXTToolStripMenuItem"
    Me.导出TXTToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
    Me.导出TXTToolStripMenuItem.Text = "导出TXT"
    '
    '导出EXCELToolStripMenuItem
    '
    Me.导出EXCELToolStripMenuItem.Name = "导出EXCELToolStripMenuItem"
    Me.导出EXCELToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
    Me.导出EXCELToolStripMenuItem.Text = "导出EXCEL"
    '
    'FormShowAlertMsg
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1167, 494)
    Me.Controls.Add(Me.AlertMsgDataGridView)
    Me.Controls.Add(Me.AlertMsgBindingNavigator)
    Me.Icon = My.Resources.Resources.gpsico
    Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Name = "FormShowAlertMsg"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "报表"
    CType(Me.AlertMsgBindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
    Me.AlertMsgBindingNavigator.ResumeLayout(False)
    Me.AlertMsgBindingNavigator.PerformLayout()
    CType(Me.AlertMsgBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.AlertMsgDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ContextMenuStripAlertShow.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents AlertMsgBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents AlertMsgBindingNavigator As System.Windows.Forms.BindingNavigator
  Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
  Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
  Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
  Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents AlertMsgBindingNavigatorSaveItem As System.Windows.Forms.ToolStripButton

  Friend WithEvents AlertMsgDataGridView As WindowsControlLibrary.MyControls.YDataGridView
  Friend WithEvents ContextMenuStripAlertShow As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents 导出TXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents 导出EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Vno As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents GroupName As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Owner1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Phone As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MsgContent As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents alertPosition As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Longtitude As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Latitude As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents AlertTime As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents IsBatched As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents WhoBatch As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents BatchDate As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents BatchDetails As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents BatchCsn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents BatchCsnName As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents WhyAlert As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Owner As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
