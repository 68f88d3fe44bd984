' The partial form class declares the fields for a vehicle registration window: export, modify,
' delete and register buttons, a vehicle combo box, a label, and typed DataGridView column
' objects. The Dispose override releases the designer's component container only on an explicit
' dispose, then always hands off to the YWinForm base class. Two private Boolean flags hold form
' state between event handlers.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormRegVehicleInfo
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class still disposes even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, so other managed objects
            ' are left alone. The Nothing check covers a form whose designer never created a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The same flag goes to YWinForm so the base form can release its own handles and
            ' child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in this class handle these controls' events through Handles clauses.
    ''' Renaming a field breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents ButtonExportExcel As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents btnModify As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents btnDelete As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents btnRegNew As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonExport As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnVsn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGongSi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSimNO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVehicleType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCheJiaHao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCarModel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCarColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOwner As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOwnerAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOwnerMobileTelephone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFirstUsername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFirstUserPhone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSecondUsername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSecondUserPhone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnYZBM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColOwnerId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColFaDongJiHao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COLRegisterTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEndServerTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colServerCharge As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQueryPWD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmptyCostOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHalfCostOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullCostOil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVehicleEnableState As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This is the only check box column. Its cells show their values as check boxes rather than
    ''' text, unlike the text box columns around it.
    ''' </summary>
    Friend WithEvents ColumnBaoXian As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnMemoInfo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnValideDate As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Both flags start as False until code sets them, so any reader gets False before the first
    ''' assignment.
    ''' </summary>
    Private vehicleExist As Boolean
    Private mdyClick As Boolean
End Class
