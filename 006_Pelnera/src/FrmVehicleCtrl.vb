' Holds the designer-side field declarations for a form derived from YWinForm: child controls such
' as masked and plain text boxes, radio buttons, tab pages, a combo box, a check box and a panel,
' plus two plain fields. Every control is declared Friend WithEvents, so handlers elsewhere in the
' partial class can bind with Handles clauses and other code in the assembly can reach them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new control to this field detaches Handles-bound handlers from
    ''' the old control and attaches them to the new one; the same holds for each control field
    ''' below.
    ''' </summary>
    Friend WithEvents MaskedTextBoxDriverNotLoginInterval As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelDriverNotLoginInterval As WindowsControlLibrary.MyControls.YLabel
    ''' <summary>
    ''' A MaskedTextBox rejects typed characters that its Mask does not allow.
    ''' </summary>
    Friend WithEvents TextBoxAreaAlert As System.Windows.Forms.MaskedTextBox
    Friend WithEvents RadioButtonSendSms As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxSMS As System.Windows.Forms.TextBox
    Friend WithEvents TabPageSendSms As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents RadioButtonCorrectTime As System.Windows.Forms.RadioButton
    Friend WithEvents TabPageCorrectTime As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents ComboBoxCorrect As System.Windows.Forms.ComboBox
    Friend WithEvents TabPageWorkSheetSet As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents UserControlWorkSheet As WindowsControlLibrary.UserControlWorkSheet
    Friend WithEvents RadioButtonWorkSheetSet As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPageLongTimeWorkMode As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents UserControlLongTimeControl As WindowsControlLibrary.UserControlLongTimeControl
    Friend WithEvents RadioButtonLongTimeWorkMode As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLedAlert As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPageLedAlert As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents RadioButtonTalk As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These plain TextBoxes accept any text, so code that reads them as numbers has to parse and
    ''' check the values itself.
    ''' </summary>
    Friend WithEvents TextBoxDstLat As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDstLng As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDepartLat As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDepartLng As System.Windows.Forms.TextBox
    Friend WithEvents YLabelDepartLng As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabelDstLat As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabelDstLng As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YLabelDepartLat As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents CheckBoxTempControl As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' 延时时间标记的是按下按钮时到抬起按钮时的时间秒数，不够5秒的按照5秒发送，超过5秒的按照大于5秒发送
    ''' </summary>
    ''' <remarks></remarks>
    Dim delayTime As Integer

    ''' <summary>
    ''' Stays Nothing until assigned; when passed to Parse or ToString, an IFormatProvider sets
    ''' culture rules such as the decimal separator.
    ''' </summary>
    Dim provider As System.IFormatProvider

End Class
