Partial Class FrmSystemConfig
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'Windows 窗体设计器所必需的

    Friend WithEvents TabPageVoiceBox As System.Windows.Forms.TabPage
    Friend WithEvents YGroupBoxVoiceBox As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents YLabelVoiceBoxFileSavePath As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents YnButtonOpenVoiceBoxWav As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents TextBoxVoiceBoxWavePath As System.Windows.Forms.TextBox
    Friend WithEvents YLabel2 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents CheckBoxIsOpenVoiceBox As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBoxDomain As System.Windows.Forms.TextBox
    Friend WithEvents YLabelDomain As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents MaskedTextBoxSearchMinRadius As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelSearchRadius As System.Windows.Forms.Label
    Friend WithEvents LabelSplitter As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxSearchMaxRadius As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxSearchMinVehicleCount As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelSearchMinVehicleCount As System.Windows.Forms.Label
End Class
