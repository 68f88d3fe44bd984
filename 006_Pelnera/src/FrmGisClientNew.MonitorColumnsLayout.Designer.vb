Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    '''<summary>
    '''注意:  以下过程是每 Windows 窗体设计器所必需的
    '''可以使用 Windows 窗体设计器修改它。  
    '''不要使用代码编辑器修改它。
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.ButtonManualSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonManualSearch.ForeColor = System.Drawing.Color.Black
        Me.ButtonManualSearch.Location = New System.Drawing.Point(282, 10)
        Me.ButtonManualSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonManualSearch.Name = "ButtonManualSearch"
        Me.ButtonManualSearch.Size = New System.Drawing.Size(68, 24)
        Me.ButtonManualSearch.TabIndex = 6
        Me.ButtonManualSearch.Text = "定位"
        Me.ButtonManualSearch.UseVisualStyleBackColor = False
        Me.LabelLat.AutoSize = True
        Me.LabelLat.BackColor = System.Drawing.Color.Transparent
        Me.LabelLat.Location = New System.Drawing.Point(155, 14)
        Me.LabelLat.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelLat.Name = "LabelLat"
        Me.LabelLat.Size = New System.Drawing.Size(29, 12)
        Me.LabelLat.TabIndex = 2
        Me.LabelLat.Text = "纬度"
        Me.LabelRetAddr.BackColor = System.Drawing.Color.Transparent
        Me.LabelRetAddr.Location = New System.Drawing.Point(45, 45)
        Me.LabelRetAddr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LabelRetAddr.Name = "LabelRetAddr"
        Me.LabelRetAddr.Size = New System.Drawing.Size(295, 77)
        Me.LabelRetAddr.TabIndex = 5
        Me.LabelRetAddr.Text = "Label1"
        Me.TextBoxLat.Location = New System.Drawing.Point(188, 12)
        Me.TextBoxLat.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLat.Name = "TextBoxLat"
        Me.TextBoxLat.Size = New System.Drawing.Size(91, 21)
        Me.TextBoxLat.TabIndex = 3
        Me.TextBoxLng.Location = New System.Drawing.Point(75, 12)
        Me.TextBoxLng.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxLng.Name = "TextBoxLng"
        Me.TextBoxLng.Size = New System.Drawing.Size(76, 21)
        Me.TextBoxLng.TabIndex = 1
        Me.SplitContainer4.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer4.IsSplitterFixed = True
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer4.Size = New System.Drawing.Size(1494, 395)
        Me.SplitContainer4.SplitterDistance = 369
        Me.SplitContainer4.SplitterWidth = 1
        Me.SplitContainer4.TabIndex = 4
        'ColRecNow
        Me.ColRecNow.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ColRecNow.HeaderText = "实时"
        Me.ColRecNow.Name = "ColRecNow"
        Me.ColRecNow.ReadOnly = True
        Me.ColRecNow.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColRecNow.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColRecNow.ToolTipText = "是否实时接收数据？"
        Me.ColRecNow.TrueValue = "1"
        Me.ColRecNow.Width = 54
        'ColGroupName
        Me.ColGroupName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColGroupName.HeaderText = "组名"
        Me.ColGroupName.Name = "ColGroupName"
        Me.ColGroupName.ReadOnly = True
        Me.ColGroupName.ToolTipText = "显示分组名称"
        Me.ColGroupName.Width = 62
        'colVehicleName
        Me.colVehicleName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colVehicleName.HeaderText = "车牌号"
        Me.colVehicleName.Name = "colVehicleName"
        Me.colVehicleName.ReadOnly = True
        Me.colVehicleName.Width = 77
        'colVehicleSpeed
        Me.colVehicleSpeed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colVehicleSpeed.HeaderText = "车速"
        Me.colVehicleSpeed.Name = "colVehicleSpeed"
        Me.colVehicleSpeed.ReadOnly = True
        Me.colVehicleSpeed.Width = 62
        'colAngle
        Me.colAngle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colAngle.HeaderText = "方向"
        Me.colAngle.Name = "colAngle"
        Me.colAngle.ReadOnly = True
        Me.colAngle.Width = 62
        'ColAreaName
        Me.ColAreaName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColAreaName.HeaderText = "所在地"
        Me.ColAreaName.Name = "ColAreaName"
        Me.ColAreaName.ReadOnly = True
        Me.ColAreaName.Width = 129
        'colInterval
        Me.colInterval.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colInterval.HeaderText = "间隔"
        Me.colInterval.Name = "colInterval"
        Me.colInterval.ReadOnly = True
        Me.colInterval.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colInterval.Width = 62
        'colDate
        Me.colDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colDate.HeaderText = "GPS时间"
        Me.colDate.Name = "colDate"
        Me.colDate.ReadOnly = True
        Me.colDate.Width = 160
        'colIsValide
        Me.colIsValide.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIsValide.HeaderText = "有效"
        Me.colIsValide.Name = "colIsValide"
        Me.colIsValide.ReadOnly = True
        Me.colIsValide.Width = 70
        'colIsOnline
        Me.colIsOnline.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIsOnline.HeaderText = "在线"
        Me.colIsOnline.Name = "colIsOnline"
        Me.colIsOnline.ReadOnly = True
        Me.colIsOnline.Width = 66
        'ColumnIsLoadOn
        Me.ColumnIsLoadOn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnIsLoadOn.HeaderText = "载客"
        Me.ColumnIsLoadOn.Name = "ColumnIsLoadOn"
        Me.ColumnIsLoadOn.ReadOnly = True
        Me.ColumnIsLoadOn.Width = 66
        'ColumnIsPowerOn
        Me.ColumnIsPowerOn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnIsPowerOn.HeaderText = "点火"
        Me.ColumnIsPowerOn.Name = "ColumnIsPowerOn"
        Me.ColumnIsPowerOn.ReadOnly = True
        Me.ColumnIsPowerOn.Width = 66
        'ColumnWeight
        Me.ColumnWeight.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnWeight.HeaderText = "载重(KG)"
        Me.ColumnWeight.Name = "ColumnWeight"
        Me.ColumnWeight.ReadOnly = True
        'ColumnOther
        Me.ColumnOther.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnOther.HeaderText = "扩展信息"
        Me.ColumnOther.Name = "ColumnOther"
        Me.ColumnOther.ReadOnly = True
        Me.ColumnOther.Width = 92
        'colLongtitude
        Me.colLongtitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLongtitude.HeaderText = "经度"
        Me.colLongtitude.Name = "colLongtitude"
        Me.colLongtitude.ReadOnly = True
        Me.colLongtitude.Width = 80
        'colLatitude
        Me.colLatitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colLatitude.HeaderText = "纬度"
        Me.colLatitude.Name = "colLatitude"
        Me.colLatitude.ReadOnly = True
        Me.colLatitude.Width = 80
        'ColumnTerminalID
        Me.ColumnTerminalID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColumnTerminalID.HeaderText = "终端号"
        Me.ColumnTerminalID.Name = "ColumnTerminalID"
        Me.ColumnTerminalID.ReadOnly = True
        Me.ColumnTerminalID.Width = 77
        'ColumnMemo
        Me.ColumnMemo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.ColumnMemo.HeaderText = "距到期"
        Me.ColumnMemo.Name = "ColumnMemo"
        Me.ColumnMemo.ReadOnly = True
        Me.ColumnMemo.Width = 66
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1125, 573)
        Me.Controls.Add(Me.PanelEx1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = My.Resources.Resources.gpsico
        Me.KeyPreview = True
        Me.Name = "FrmGisClientNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TabText = "实时监控"
        Me.Text = "实时监控"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.ContextMenuStripPosition.ResumeLayout(False)
        CType(Me.DataGridViewFocusOne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripCommon.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.TableLayoutPanelMain.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStripGisMonitor.ResumeLayout(False)
        Me.ToolStripGisMonitor.PerformLayout()
        Me.TabControlBottom.ResumeLayout(False)
        Me.ClassMyTabPageMonitor.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanelMonitor.ResumeLayout(False)
        Me.GroupBoxMonitor.ResumeLayout(False)
        Me.GroupBoxMonitor.PerformLayout()
        CType(Me.DataGridViewDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageRecMsg.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanelMessage.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DataGridViewMsgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageAlert.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanelAlert.ResumeLayout(False)
        CType(Me.DataGridViewAlertMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ClassMyTabPageCmdLogList.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanelCmdLog.ResumeLayout(False)
        CType(Me.DataGridViewCmdLogList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ClassMyTabPageSystemLog.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.DataGridViewSystemLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageFocusOne.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.ClassMyTabPageBaoYang.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.DataGridViewBaoYang, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageOffLine.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.TableLayoutPanelOffLine.ResumeLayout(False)
        CType(Me.DataGridViewOffline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDate.ResumeLayout(False)
        Me.PanelDate.PerformLayout()
        Me.ClassMyTabPageDriverWork.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.SplitContainerDriverWork.Panel1.ResumeLayout(False)
        Me.SplitContainerDriverWork.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerDriverWork, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerDriverWork.ResumeLayout(False)
        Me.YGroupBox1.ResumeLayout(False)
        CType(Me.DataGridViewDriverWorkLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageOfflineReport.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.YGroupBox2.ResumeLayout(False)
        CType(Me.DataGridViewOfflineReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClassMyTabPageManualPos.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.YGroupBox3.ResumeLayout(False)
        Me.YGroupBox3.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
