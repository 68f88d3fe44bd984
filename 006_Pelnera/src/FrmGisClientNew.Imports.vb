Imports WindowsControlLibrary
Imports YTIntStr
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports WeifenLuo.WinFormsUI.Docking
Imports DBUtility
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports System.Web
Imports Newtonsoft.Json
Partial Public Class FrmGisClientNew
    Inherits DockContent


End Class
