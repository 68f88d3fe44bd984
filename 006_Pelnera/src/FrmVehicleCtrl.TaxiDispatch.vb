Imports System.ComponentModel
Imports System.Net.Sockets
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports System.Web
Imports System.Web.HttpUtility
Imports NetLibrary
Imports Newtonsoft.Json
Imports WindowsControlLibrary
Imports Serilog
Imports MQTTnet.Client
Imports MQTTnet
Imports MQTTnet.Protocol
Imports System.Threading.Channels
Partial Public Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

#Region "Windows 窗体设计器生成的代码 "

#End Region

    '微信小程序下单流程   1.发起叫车请求，2.车辆安排成功  3.取消叫车 4.再次叫相同地点（取消再不取消就叫车成功）
#Region "出租车调度指令"

#End Region
End Class
