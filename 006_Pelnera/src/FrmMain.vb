' Declares part of a docking main form: its menu items as event-bound fields, private state flags
' and counters grouped by region, and a Dispose override. The Dispose override releases the
' designer component container first and then always hands off to the base class.
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports Newtonsoft.Json
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets Handles clauses elsewhere in the partial class attach to these items,
    ''' and assigning a new item to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents 区域报警ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemSortTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTangCi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTangCiSql As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 图片统计ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMultiReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoneAlertReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 司机管理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLiuLiangJi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTransData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemOneKeyNavi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemEndServeDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 车辆注册ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 详细信息报表ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "私有成员"
#End Region

#Region "通讯"
#End Region

#Region "推送信息"
#Region "油量"
    Private oilTotal As Integer
#End Region
#End Region

#Region "单车跟踪"
    Private trAckFlagIn As String
    ''' <summary>
    ''' Stays Nothing unless assigned elsewhere in the class; .NET parse and format methods given a
    ''' Nothing provider fall back to the current culture.
    ''' </summary>
    Private provider As IFormatProvider
#End Region

#Region "报警"
#End Region
#Region "对讲机"
    ''' <summary>
    ''' 对讲机接收结束
    ''' </summary>
    ''' <remarks></remarks>
    Private oilRecOver As Boolean

#End Region
#Region "联系人保存"
    ''' <summary>
    ''' Like the other Boolean fields here, this starts False when the form is constructed.
    ''' </summary>
    Private cmduvlistEnd As Boolean
#End Region
#Region "类命名"
#End Region

#Region "数据管理"
#End Region
#Region "图片管理"
#End Region

#Region "单车报表"

#End Region

#Region "分组"
#End Region
#Region "点线区域管理"
#End Region
#Region "Tr087"
#End Region
#Region "司机管理"
#End Region
#Region "物流平台"
    Private trackInfoOk As Boolean
#End Region
#Region "远程加油"
#End Region
#Region "命令队列"
#End Region
#Region "dayReport"
#End Region

#Region "点击图标触发事件"

#End Region

#Region "遍历"
    ''' <summary>
    ''' Starts at 0 with the form, alongside the False flag below.
    ''' </summary>
    Private totalVehicle As Integer
    Private recVehicleEnd As Boolean
#End Region

#Region "离线记录"
    Private loginOkValue As Boolean
    Private isHasLoginValue As Boolean
    Private pToolTip As Boolean
    Private vToolTip As Boolean
    Private recDataDate As Date
#End Region

#Region "用户信息"
#End Region

#Region "心跳"
    Private hearManager As ClassHeartManager
#End Region

#Region "流量记报表"
#End Region

#Region "详细信息报表"
#End Region


#Region "pln"

#End Region

    ''' <summary>
    ''' Holds the zero value of EnumCommCmd until first assigned.
    ''' </summary>
    Private cmdTypeValue As EnumCommCmd

    Private showPhotoDetailsValue As Boolean

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base disposal runs even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; components is Nothing if the designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class releases its own controls and handle and must run on every path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
