' Dockable form part that creates one ClassSaveLine per instance, builds designer controls on
' construction, and frees designer components when disposed.
Imports System.Web
Imports GMap.NET
Imports Pelnera.PublicFunc
Imports WindowsControlLibrary

Partial Public Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Windows 窗体设计器所必需的

#Region "变量定义"

    Private Property cBatchSaveLine As New ClassSaveLine()

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally ensures the base form's cleanup still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
