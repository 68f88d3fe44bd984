Partial Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents ToolStripTextBoxGoogleMapChina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemGoogleMapChinaHybrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemYahoo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemYahooMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemYahooSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemYahooMapHybrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBingMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBingSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBingHybrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 天地图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 道路图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 卫星图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 百度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Google地形图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MapABCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Yahoo中国ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcGisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabelMapName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SplitContainer1 As WindowsControlLibrary.MyControls.YSplitContainer
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents YGroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents YGroupBox2 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents YGroupBox3 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ToolStripButtonHideLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBoxShowPopupPhoto As System.Windows.Forms.CheckBox
    Friend WithEvents QQToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 平面ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 卫星ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 地形图ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 附加物管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemModifyPointName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemModifyRouteName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemModifyRegionName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHidePoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideRoute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideRegion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideOtherPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideOtherRoute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemHideOtherRegion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDisplayAllPoint As System.Windows.Forms.ToolStripMenuItem
End Class
