Imports System.Collections
Imports System.Drawing
Imports System.Net.Sockets
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports System.Timers
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.ObjectModel
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports PublicClass.Common
Imports WindowsControlLibrary
Imports MarkerBase = GMap.NET.WindowsForms.Markers.GMarkerGoogle
Imports Serilog
Imports System.Windows.Forms.DataVisualization.Charting
Imports WindowsControlLibrary.MyControls
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Collections.Generic
Imports System.Web
Imports System.Windows.Forms
Imports GMap.NET.Internals
Imports NetLibrary
Imports NetLibrary.GaoDe
Imports NetLibrary.TianDiTu
Imports PublicLibrary
Imports Region = PublicClass.Region

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Windows 窗体设计器所必需的


#Region "宏定义"





#End Region


End Class
