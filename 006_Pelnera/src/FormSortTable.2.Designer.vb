Imports WindowsControlLibrary.MyControls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSortTable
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSortTable))
        Me.TableLayoutPanelMain = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.GroupPanel2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RichTextBoxLog = New System.Windows.Forms.RichTextBox()
        Me.GroupPanel1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.DataGridViewList = New WindowsControlLibrary.MyControls.YDataGridView()
        Me.ContextMenuStripSave = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存为文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSortTable = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonSyncSortTable = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        CType(Me.DataGridViewList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripSave.SuspendLayout()
        Me.ToolStripSortTable.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 533.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupPanel2, 1, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.GroupPanel1, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ToolStripSortTable, 0, 1)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelMain.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 2
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(1024, 640)
        Me.TableLayoutPanelMain.TabIndex = 0
        '
        'GroupPanel2
        '
        Me.GroupPanel2.Controls.Add(Me.RichTextBoxLog)
        Me.GroupPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel2.Location = New System.Drawing.Point(494, 3)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(527, 609)
        Me.GroupPanel2.TabIndex = 1
        Me.GroupPanel2.TabStop = False
        Me.GroupPanel2.Text = "日志"
        '
        'RichTextBoxLog
        '
        Me.RichTextBoxLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxLog.Location = New System.Drawing.Point(3, 21)
        Me.RichTextBoxLog.Margin = New System.Windows.Forms.Padding(4)
        Me.RichTextBoxLog.Name = "RichTextBoxLog"
        Me.RichTextBoxLog.ReadOnly = True
        Me.RichTextBoxLog.Size = New System.Drawing.Size(521, 585)
        Me.RichTextBoxLog.TabIndex = 0
        Me.RichTextBoxLog.Text = ""
        '
        'GroupPanel1
        '
        Me.GroupPanel1.Controls.Add(Me.DataGridViewList)
        Me.GroupPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel1.Location = New System.Drawing.Point(3, 3)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(485, 609)
        Me.GroupPanel1.TabIndex = 1
        Me.GroupPanel1.TabStop = False
        Me.GroupPanel1.Text = "详细列表"
        '
        'DataGridViewList
        '
        Me.DataGridViewList.AllowUserToAddRows = False
        Me.DataGridViewList.AllowUserToDeleteRows = False
        Me.DataGridViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewList.ContextMenuStrip = Me.ContextMenuStripSave
        Me.DataGridViewList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridViewList.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewList.Location = New System.Drawing.Point(3, 21)
        Me.DataGridViewList.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridViewList.Name = "DataGridViewList"
        Me.DataGridViewList.RowTemplate.Height = 23
        Me.DataGridViewList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewList.Size = New System.Drawing.Size(479, 585)
        Me.DataGridViewList.TabIndex = 0
        '
        'ContextMenuStripSave
        '
        Me.ContextMenuStripSave.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存ToolStripMenuItem, Me.删除ToolStripMenuItem})
        Me.ContextMenuStripSave.Name = "ContextMenuStripSave"
        Me.ContextMenuStripSave.Size = New System.Drawing.Size(95, 48)
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存为EXCELToolStripMenuItem, Me.保存为文本ToolStripMenuItem})
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        '保存为EXCELToolStripMenuItem
        '
        Me.保存为EXCELToolStripMenuItem.Name = "保存为EXCELToolStripMenuItem"
        Me.保存为EXCELToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.保存为EXCELToolStripMenuItem.Text = "保存为EXCEL"
        '
        '保存为文本ToolStripMenuItem
        '
        Me.保存为文本ToolStripMenuItem.Name = "保存为文本ToolStripMenuItem"
        Me.保存为文本ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.保存为文本ToolStripMenuItem.Text = "保存为文本"
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        'ToolStripSortTable
        '
        Me.TableLayoutPanelMain.SetColumnSpan(Me.ToolStripSortTable, 2)
        Me.ToolStripSortTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSyncSortTable})
        Me.ToolStripSortTable.Location = New System.Drawing.Point(0, 615)
        Me.ToolStripSortTable.Name = "ToolStripSortTable"
        Me.ToolStripSortTable.Size = New System.Drawing.Size(1024, 25)
        Me.ToolStripSortTable.TabIndex = 2
        Me.ToolStripSortTable.Text = "同步"
        '
        'ToolStripButtonSyncSortTable
        '
        Me.ToolStripButtonSyncSortTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonSyncSortTable.Image = CType(resources.GetObject("ToolStripButtonSyncSortTable.Image"), System.Drawing.Image)
        Me.ToolStripButtonSyncSortTable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSyncSortTable.Name = "ToolStripButtonSyncSortTable"
        Me.ToolStripButtonSyncSortTable.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripButtonSyncSortTable.Text = "同步"
        '
        'FormSortTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 640)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.Icon = My.Resources.Resources.gpsico
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormSortTable"
        Me.TabText = "进出站列表"
        Me.Text = "进出站列表"
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.TableLayoutPanelMain.PerformLayout()
        Me.GroupPanel2.ResumeLayout(False)
        Me.GroupPanel1.ResumeLayout(False)
        CType(Me.DataGridViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripSave.ResumeLayout(False)
        Me.ToolStripSortTable.ResumeLayout(False)
        Me.ToolStripSortTable.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
