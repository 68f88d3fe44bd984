' Holds the designer-managed half of a Windows Forms window for registering and editing vehicle
' records. It declares the entry controls (text, masked, combo, date and check boxes), the
' buttons, a grid whose columns mirror those entry fields, a background worker, a tooltip and a
' few private state fields. Every control is a Friend WithEvents field, so handler methods can
' bind to it with Handles clauses and other code in the assembly can reach it directly. Dispose
' releases the designer's component container first and then defers to the YWinForm base.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmRegVehicle
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base Dispose run even if disposing the component container
        ' throws, so the base form's own teardown is never skipped.
        Try
            ' Managed components are released only when disposing is True, meaning Dispose was
            ' called explicitly rather than during finalization. The Nothing check covers a form
            ' whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last so this form's components are released before the inherited
            ' window handle and controls are torn down.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, assigning a new control to one detaches every
    ''' Handles-clause handler from the old instance and attaches it to the new one. Replacing a
    ''' control at run time therefore keeps its event wiring.
    ''' </summary>
    Friend WithEvents txtCheJiaHao As System.Windows.Forms.TextBox
    Friend WithEvents txtOwnerAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtGongSi As System.Windows.Forms.TextBox
    Friend WithEvents txtOwner As System.Windows.Forms.TextBox
    Friend WithEvents txtTerminalID As System.Windows.Forms.TextBox
    Friend WithEvents lblHalfCostOil As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblServerCharge As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblFaDongJiHao As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblOwnerMobileTelephone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblCheJiaHao As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblSimNO As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblVehicleEnableState As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblEmptyCostOil As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblEndServerTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblOwnerID As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblOwnerAddress As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblVehicleType As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblGongSi As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblFullCostOil As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblQueryPWD As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblRegisterTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblOwner As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblVehicleNO As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents lblTerminalID As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents btnDelete As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents btnModify As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents DateTimePickerRegisterTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerEndServerTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBoxVehicleEnableState As System.Windows.Forms.CheckBox
    Friend WithEvents btnRegNew As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents CheckBoxDeleteFromDB As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxGroupName As System.Windows.Forms.ComboBox
    Friend WithEvents LabelGroupName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxVehicleType As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonPositionCurrentCar As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonExport As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelRegGroupName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelVehicleName As WindowsControlLibrary.MyControls.YLabel
    ''' <summary>
    ''' The Text of a MaskedTextBox depends on its TextMaskFormat setting and can include literal
    ''' and prompt characters. Code that parses numbers or phone values from these boxes must
    ''' account for that rather than assume raw digits.
    ''' </summary>
    Friend WithEvents txtQueryPWD As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtFullCostOil As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtHalfCostOil As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtEmptyCostOil As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtOwnerID As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtOwnerMobileTelephone As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtSimNO As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtServerCharge As System.Windows.Forms.MaskedTextBox
    ''' <summary>
    ''' The worker's DoWork handler runs on a thread-pool thread, so it must not touch any control
    ''' on this form. Results should reach the UI through ReportProgress or RunWorkerCompleted,
    ''' which are raised on the UI thread when the worker is started from it.
    ''' </summary>
    Friend WithEvents BackgroundWorkerFrmRegVehicle As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonExportExcel As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxGroup As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A single ToolTip instance can serve hints for any number of controls on the form through its
    ''' SetToolTip calls.
    ''' </summary>
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonShowOilOmSet As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents CheckBoxHasBaoXian As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxCarColor As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCarColor As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelCarModel As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxVsn As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxVehicleInfo As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ButtonDistanceTips As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ComboBoxCarModel As System.Windows.Forms.ComboBox
    Friend WithEvents txtFaDongJiHao As System.Windows.Forms.TextBox
    Friend WithEvents MaskedTextBoxSecondUserPhone As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents LabelEmail As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelSecondUserPhone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxSecondUserName As System.Windows.Forms.TextBox
    Friend WithEvents LabelSecondUserName As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents MaskedTextBoxFirstUserPhone As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelFirstUserPhone As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents TextBoxFirstUserName As System.Windows.Forms.TextBox
    Friend WithEvents LabelFirstUsername As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxSex As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelYZBM As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxSearchVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonComOilSet As WindowsControlLibrary.MyControls.YNButton
    ''' <summary>
    ''' Despite its name, this field is a plain TextBox, not a MaskedTextBox, so no input mask
    ''' applies and its Text is exactly what the user typed.
    ''' </summary>
    Friend WithEvents MaskedTextBoxYZBM As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDriverInfo As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TableLayoutPanel1 As WindowsControlLibrary.MyControls.YTableLayoutPanel
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    ''' <summary>
    ''' The columns declared below belong to this grid. Each one pairs with an entry control above,
    ''' so adding a field to the form normally means adding both a control and a column.
    ''' </summary>
    Friend WithEvents DataGridViewList As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents LabelMemo As System.Windows.Forms.Label
    Friend WithEvents TextBoxMemo As System.Windows.Forms.TextBox
    Friend WithEvents LabelLblValideDate As System.Windows.Forms.Label
    Friend WithEvents LabelValideDate As System.Windows.Forms.Label
    Friend WithEvents ColGroupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnVsn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVehicleName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTerminalID As System.Windows.Forms.DataGridViewTextBoxColumn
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
    ''' Unlike its neighbours, this is a check-box column, so its cells carry Boolean values rather
    ''' than text. A cell that was never set may hold no value at all, so readers should not cast it
    ''' blindly.
    ''' </summary>
    Friend WithEvents ColumnBaoXian As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnMemoInfo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnValideDate As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Although it carries a txt prefix, this field is a ComboBox. Its Text can come from typing or
    ''' from the item list, depending on its DropDownStyle.
    ''' </summary>
    Friend WithEvents txtVehicleNO As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' The two Booleans start as False when the form is constructed, so any reader that runs before
    ''' they are assigned sees False.
    ''' </summary>
    Private vehicleExist As Boolean
    Private mdyClick As Boolean
    ''' <summary>
    ''' This starts at 0, which is also the index of the first grid row. A value of 0 alone
    ''' therefore cannot tell "no row clicked yet" apart from "first row clicked".
    ''' </summary>
    Private clickedRow As Integer

    ''' <summary>
    ''' This field is Nothing until something assigns a Hashtable to it. Hashtable keys and values
    ''' are typed as Object, so every read needs a cast, and looking up a missing key returns
    ''' Nothing instead of throwing.
    ''' </summary>
    Private vehicleListValue As Hashtable

End Class
