' Declares the designer half of a settings form built on YWinForm, holding its control fields, an
' ini manager field and the dispose logic. The constructor builds the controls through
' InitializeComponent, and Dispose releases the designer's component container before handing off
' to the base form.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.MyServices.FileIO
Imports WindowsControlLibrary.MyControls
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Web


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSystemConfig
    Inherits YWinForm
    ''' <summary>
    ''' Field initializers run before the constructor body, so this manager exists before
    ''' InitializeComponent is called.
    ''' </summary>
    Dim iniManager As New ClassIniManager("pelnera")

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, and are skipped when the designer
            ' created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these controls.
    ''' </summary>
    Friend WithEvents MaskedTextBoxEmergencyPhone As System.Windows.Forms.MaskedTextBox
    Friend WithEvents YLabelEmgencyPhone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents MaskedTextBoxTotalRefreshTime As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelTotalRefreshTime As System.Windows.Forms.Label
    Friend WithEvents LabelSingleDisplayTime As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxSingleDisplayTime As System.Windows.Forms.MaskedTextBox
    Friend WithEvents CheckBoxCloseTipBaloon As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxServiceAddr As System.Windows.Forms.TextBox
    Friend WithEvents YLabelServiceAddr As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabel1 As WindowsControlLibrary.MyControls.YLabel
End Class
