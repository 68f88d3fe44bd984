Imports WindowsControlLibrary
Imports Serilog
Imports WindowsControlLibrary.Mapx
Imports System.Runtime.InteropServices
Imports MQTTnet.Client
Imports NetLibrary
Imports NetLibrary.Mapx
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region "mqtt透传"
#End Region

#Region "照片"

#End Region

    Friend WithEvents 出租叫车管理ToolStripMenuItem As ToolStripMenuItem

#Region "其他变量"
#End Region
End Class
