Partial Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVehicleCtrl))
        Me.TableLayoutPanel1 = New WindowsControlLibrary.MyControls.YTableLayoutPanel()
        Me.TabControlCmdSelect = New WindowsControlLibrary.MyControls.YTabControl()
        Me.ClassMyTabPageCustomCmd = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxCmd = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonLedAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLongTimeWorkMode = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWorkSheetSet = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCorrectTime = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSendSms = New System.Windows.Forms.RadioButton()
        Me.RadioButtonGuaiDian = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTaxiMsg = New System.Windows.Forms.RadioButton()
        Me.RadioButtonComControl = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSetDistance = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLowSpeedAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDriveLongTime = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWeiYiAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonOilAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonChannelAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPhoneSet = New System.Windows.Forms.RadioButton()
        Me.RadioButtonListen = New System.Windows.Forms.RadioButton()
        Me.RadioButtonUpdate = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDistance = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTransMode = New System.Windows.Forms.RadioButton()
        Me.RadioButtonACCAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTTS = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMsg = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCompressMode = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPosition = New System.Windows.Forms.RadioButton()
        Me.RadioButtonReset = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSleep = New System.Windows.Forms.RadioButton()
        Me.RadioButtonStopAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCancelAlert = New System.Windows.Forms.RadioButton()
        Me.RadioButtonModifyIP = New System.Windows.Forms.RadioButton()
        Me.RadioButtonModifyID = New System.Windows.Forms.RadioButton()
        Me.RadioButtonModifyMsg = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCut = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSendMsg = New System.Windows.Forms.RadioButton()
        Me.RadioButtonOverSpeed = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSetInterval = New System.Windows.Forms.RadioButton()
        Me.RadioButtonParaQuery = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageCameraCmd = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxCameraCmdList = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBoxAutoTake = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonAutoTake4 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTake3 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTake2 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTake1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTake = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPhotoTest = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPhotoColor = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSaturation = New System.Windows.Forms.RadioButton()
        Me.RadioButtonContrast = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLight = New System.Windows.Forms.RadioButton()
        Me.LabelCamera = New WindowsControlLibrary.MyControls.YLabel()
        Me.RadioButtonReadPhoto = New System.Windows.Forms.RadioButton()
        Me.ComboBoxCamera = New System.Windows.Forms.ComboBox()
        Me.RadioButtonTakePhoto = New System.Windows.Forms.RadioButton()
        Me.TextBoxSearchVno = New System.Windows.Forms.TextBox()
        Me.TreeViewVehicleControl = New System.Windows.Forms.TreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControlCmdPara = New WindowsControlLibrary.MyControls.YTabControl()
        Me.ClassMyTabPageParaQuery = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxParaQuery = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxCurrentPort = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsPressed = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGprs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGsm = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGSMCenter = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNetTest = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOverSpeed = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLightStatus = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAPN = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCurrentIP = New System.Windows.Forms.CheckBox()
        Me.ClassMyTabPageSetInterval = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxInterval = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxEmergencyInterval = New System.Windows.Forms.MaskedTextBox()
        Me.LabelEmergencyInterval = New WindowsControlLibrary.MyControls.YLabel()
        Me.MaskedTextBoxDriverNotLoginInterval = New System.Windows.Forms.MaskedTextBox()
        Me.LabelDriverNotLoginInterval = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxMobileInterval = New System.Windows.Forms.ComboBox()
        Me.LabelMobileInteral = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelGPRS = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxBatch = New System.Windows.Forms.TextBox()
        Me.LabelGSM = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxBatch = New System.Windows.Forms.CheckBox()
        Me.LabelNet = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxNet = New System.Windows.Forms.MaskedTextBox()
        Me.LabelGPRSNOTE = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxGSM = New System.Windows.Forms.MaskedTextBox()
        Me.LabelGSMNOTE = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxGPRS = New System.Windows.Forms.MaskedTextBox()
        Me.ClassMyTabPageOverSpeed = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxOverspeed = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxContinueTime = New System.Windows.Forms.MaskedTextBox()
        Me.LabelOverSpeedContinueTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelOverSpeed = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxOverSpeed = New System.Windows.Forms.MaskedTextBox()
        Me.LabelOverSpeedNote = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageSendMsg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.TextBoxSendMsg = New System.Windows.Forms.TextBox()
        Me.ClassMyTabPageCut = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxCut = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonCutOff = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNotCutOff = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageModifyMsg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxModiMsg = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelNO3 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxNO5 = New System.Windows.Forms.TextBox()
        Me.LabelGroupNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxNO4 = New System.Windows.Forms.TextBox()
        Me.NumericUpDownGroupNum = New System.Windows.Forms.NumericUpDown()
        Me.LabelNO5 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelNO1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelNO4 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxNO1 = New System.Windows.Forms.TextBox()
        Me.TextBoxNO3 = New System.Windows.Forms.TextBox()
        Me.LabelNO2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxNO2 = New System.Windows.Forms.TextBox()
        Me.ClassMyTabPageModifyID = New WindowsControlLibrary.MyControls.YTabPage()
        Me.TextBoxNewID = New System.Windows.Forms.MaskedTextBox()
        Me.LabelNewIDNote = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelNewID = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageModifyIP = New WindowsControlLibrary.MyControls.YTabPage()
        Me.MaskedTextBoxModifyPort = New System.Windows.Forms.MaskedTextBox()
        Me.LabelModifyPort = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxModifyIP = New System.Windows.Forms.TextBox()
        Me.LabelModifyIPNote = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelModifyIP = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageCancelAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPageStopAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ComboBoxLongTimeStop = New System.Windows.Forms.ComboBox()
        Me.TextBoxStopTime = New System.Windows.Forms.MaskedTextBox()
        Me.LabelStopAlertMemo = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelStopTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageSleep = New WindowsControlLibrary.MyControls.YTabPage()
        Me.RadioButtonUnSleep = New System.Windows.Forms.RadioButton()
        Me.RadioButtonEnterSleep = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageListen = New WindowsControlLibrary.MyControls.YTabPage()
        Me.RadioButtonTalk = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBackUpCenter = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSetNo = New System.Windows.Forms.RadioButton()
        Me.RadioButtonQueryNo = New System.Windows.Forms.RadioButton()
        Me.MaskedTextBoxListenNo = New System.Windows.Forms.MaskedTextBox()
        Me.LabelListenNo = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageReset = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPageTakePhoto = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxTakePhoto = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonBad = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNormal = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBetter = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBest = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageReadPhoto = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxReadPhoto = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelPhotoNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxPhotoNum = New System.Windows.Forms.TextBox()
        Me.ClassMyTabPageLight = New WindowsControlLibrary.MyControls.YTabPage()
        Me.NumericUpDownLight = New System.Windows.Forms.NumericUpDown()
        Me.LabelLightValue = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageContrast = New WindowsControlLibrary.MyControls.YTabPage()
        Me.NumericUpDownContrast = New System.Windows.Forms.NumericUpDown()
        Me.LabelContrastValue = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageSaturation = New WindowsControlLibrary.MyControls.YTabPage()
        Me.NumericUpDownSaturation = New System.Windows.Forms.NumericUpDown()
        Me.LabelSaturationValue = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPagePhotoColor = New WindowsControlLibrary.MyControls.YTabPage()
        Me.NumericUpDownPhotoColor = New System.Windows.Forms.NumericUpDown()
        Me.LabelColorValue = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPagePhotoTest = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPagePosition = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPageCompressMode = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxCompress = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonNonPress = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPress = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageMsg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxTouChuan = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonOpenMsg = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCloseMsg = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageAutoTake = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxAutoPhoto = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBoxAutoTakeSel = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelAutoTakeInterval = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelAutoStartEnd = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelAutoTakeStart = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxAutoTakeInterval = New System.Windows.Forms.TextBox()
        Me.DateTimePickerAutoTakeEnd = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerAutoTakeStart = New System.Windows.Forms.DateTimePicker()
        Me.RadioButtonAutoTakeAsk = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTakeEnd = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAutoTakeStart = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageTTS = New WindowsControlLibrary.MyControls.YTabPage()
        Me.TextBoxTTS = New System.Windows.Forms.TextBox()
        Me.ClassMyTabPageACCAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxACCAlert = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonACCAlertClose = New System.Windows.Forms.RadioButton()
        Me.RadioButtonACCAlertOpen = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageTransMode = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxTransMode = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.LabelTransMode = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxTransMode = New System.Windows.Forms.ComboBox()
        Me.LabelDevModel = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownModeSelect = New System.Windows.Forms.NumericUpDown()
        Me.ClassMyTabPageDistance = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxDis = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxDisSet = New System.Windows.Forms.TextBox()
        Me.RadioButtonDisSet = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDisQuery = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDisClear = New System.Windows.Forms.RadioButton()
        Me.ClassMyTabPageUpdate = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ClassMyTabPagePhoneSet = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxPhoneNum = New System.Windows.Forms.TextBox()
        Me.Label1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxPhoneSet = New System.Windows.Forms.ComboBox()
        Me.LabelPhoneNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelStorePos = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownStorePos = New System.Windows.Forms.NumericUpDown()
        Me.ClassMyTabPageChannelAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ComboBoxChannelAlertMode = New System.Windows.Forms.ComboBox()
        Me.LabelChannelAlertMode = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownContinueTime = New System.Windows.Forms.NumericUpDown()
        Me.LabelContinueTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxHighAlertNum = New System.Windows.Forms.ComboBox()
        Me.LabelHighAlertNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxLowAlertNum = New System.Windows.Forms.ComboBox()
        Me.LabelLowAlertNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownChannelNum = New System.Windows.Forms.NumericUpDown()
        Me.LabelChannelNum = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageOilAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxOilAlert = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ComboBoxOprMode = New System.Windows.Forms.ComboBox()
        Me.LabelOprMode = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelOilAlertPercent = New WindowsControlLibrary.MyControls.YLabel()
        Me.NumericUpDownOilAlertValue = New System.Windows.Forms.NumericUpDown()
        Me.LabelOilAlertValue = New WindowsControlLibrary.MyControls.YLabel()
        Me.Label2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxOilContinueTime = New System.Windows.Forms.TextBox()
        Me.LabelOilContinueTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageWeiYiAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.TextBoxAreaAlert = New System.Windows.Forms.MaskedTextBox()
        Me.LabelWeiYiDemo = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelAreaAlert = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageDriveLongTime = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxDriveLongTime = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.GroupBox2 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonDriveLongTimeSet = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDriveLongTimeQuery = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDriveLongTimeCancel = New System.Windows.Forms.RadioButton()
        Me.MaskedTextBoxDriveLongTimeRest = New System.Windows.Forms.MaskedTextBox()
        Me.Label3 = New WindowsControlLibrary.MyControls.YLabel()
        Me.MaskedTextBoxDriveLongTime = New System.Windows.Forms.MaskedTextBox()
        Me.LabelDriveLongTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageLowSpeedAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.MaskedTextBoxLowSpeed = New System.Windows.Forms.MaskedTextBox()
        Me.ComboBoxLowSpeedAlert = New System.Windows.Forms.ComboBox()
        Me.Label4 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelLowSpeedAlert = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageSetDistance = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxSetDistance = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.MaskedTextBoxDistanceEmergency = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxDistanceSleep = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxDistanceDriverNotLogin = New System.Windows.Forms.MaskedTextBox()
        Me.LabelDistanceEmergency = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelDistanceSleep = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelDistanceDriveNotLogin = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelSetDistance = New WindowsControlLibrary.MyControls.YLabel()
        Me.MaskedTextBoxSetDistance = New System.Windows.Forms.MaskedTextBox()
        Me.ClassMyTabPageComControl = New WindowsControlLibrary.MyControls.YTabPage()
        Me.CheckBoxComCtrlCancel = New System.Windows.Forms.CheckBox()
        Me.ComboBoxComControl = New System.Windows.Forms.ComboBox()
        Me.LabelComControl = New WindowsControlLibrary.MyControls.YLabel()
        Me.ClassMyTabPageTaxiMsg = New WindowsControlLibrary.MyControls.YTabPage()
        Me.YLabelDstLat = New WindowsControlLibrary.MyControls.YLabel()
        Me.YLabelDstLng = New WindowsControlLibrary.MyControls.YLabel()
        Me.YLabelDepartLat = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxDstLat = New System.Windows.Forms.TextBox()
        Me.TextBoxDstLng = New System.Windows.Forms.TextBox()
        Me.TextBoxDepartLat = New System.Windows.Forms.TextBox()
        Me.TextBoxDepartLng = New System.Windows.Forms.TextBox()
        Me.YLabelDepartLng = New WindowsControlLibrary.MyControls.YLabel()
        Me.GroupBox3 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.ComboBoxTaxiMsgSex = New System.Windows.Forms.ComboBox()
        Me.LabelTaxiMsgName = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxTaxiUserName = New System.Windows.Forms.TextBox()
        Me.LabelTaxiMsgSex = New WindowsControlLibrary.MyControls.YLabel()
        Me.DateTimePickerTaxiMsg = New System.Windows.Forms.DateTimePicker()
        Me.LabelTaxiMsgEnd = New WindowsControlLibrary.MyControls.YLabel()
        Me.CheckBoxTaxiMsgYuYue = New System.Windows.Forms.CheckBox()
        Me.TextBoxTaxiMsgEnd = New System.Windows.Forms.TextBox()
        Me.TextBoxTaxiPhoneNo = New System.Windows.Forms.TextBox()
        Me.LabelTaxiMsgTel = New WindowsControlLibrary.MyControls.YLabel()
        Me.TextBoxTaxiMsgStart = New System.Windows.Forms.TextBox()
        Me.LabelTaxiMsgStart = New WindowsControlLibrary.MyControls.YLabel()
        Me.TabPageGuaiDian = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ComboBoxGuaiDian = New System.Windows.Forms.ComboBox()
        Me.LabelGuaiDian = New WindowsControlLibrary.MyControls.YLabel()
        Me.TabPageSendSms = New WindowsControlLibrary.MyControls.YTabPage()
        Me.TextBoxSMS = New System.Windows.Forms.TextBox()
        Me.TabPageCorrectTime = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ComboBoxCorrect = New System.Windows.Forms.ComboBox()
        Me.TabPageWorkSheetSet = New WindowsControlLibrary.MyControls.YTabPage()
        Me.UserControlWorkSheet = New WindowsControlLibrary.UserControlWorkSheet()
        Me.TabPageLongTimeWorkMode = New WindowsControlLibrary.MyControls.YTabPage()
        Me.UserControlLongTimeControl = New WindowsControlLibrary.UserControlLongTimeControl()
        Me.TabPageLedAlert = New WindowsControlLibrary.MyControls.YTabPage()
        Me.ButtonParaQuery = New WindowsControlLibrary.MyControls.YNButton()
        Me.CheckBoxTempControl = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControlCmdSelect.SuspendLayout()
        Me.ClassMyTabPageCustomCmd.SuspendLayout()
        Me.GroupBoxCmd.SuspendLayout()
        Me.ClassMyTabPageCameraCmd.SuspendLayout()
        Me.GroupBoxCameraCmdList.SuspendLayout()
        Me.GroupBoxAutoTake.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControlCmdPara.SuspendLayout()
        Me.ClassMyTabPageParaQuery.SuspendLayout()
        Me.GroupBoxParaQuery.SuspendLayout()
        Me.ClassMyTabPageSetInterval.SuspendLayout()
        Me.GroupBoxInterval.SuspendLayout()
        Me.ClassMyTabPageOverSpeed.SuspendLayout()
        Me.GroupBoxOverspeed.SuspendLayout()
        Me.ClassMyTabPageSendMsg.SuspendLayout()
        Me.ClassMyTabPageCut.SuspendLayout()
        Me.GroupBoxCut.SuspendLayout()
        Me.ClassMyTabPageModifyMsg.SuspendLayout()
        Me.GroupBoxModiMsg.SuspendLayout()
        CType(Me.NumericUpDownGroupNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageModifyID.SuspendLayout()
        Me.ClassMyTabPageModifyIP.SuspendLayout()
        Me.ClassMyTabPageStopAlert.SuspendLayout()
        Me.ClassMyTabPageSleep.SuspendLayout()
        Me.ClassMyTabPageListen.SuspendLayout()
        Me.ClassMyTabPageTakePhoto.SuspendLayout()
        Me.GroupBoxTakePhoto.SuspendLayout()
        Me.ClassMyTabPageReadPhoto.SuspendLayout()
        Me.GroupBoxReadPhoto.SuspendLayout()
        Me.ClassMyTabPageLight.SuspendLayout()
        CType(Me.NumericUpDownLight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageContrast.SuspendLayout()
        CType(Me.NumericUpDownContrast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageSaturation.SuspendLayout()
        CType(Me.NumericUpDownSaturation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPagePhotoColor.SuspendLayout()
        CType(Me.NumericUpDownPhotoColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageCompressMode.SuspendLayout()
        Me.GroupBoxCompress.SuspendLayout()
        Me.ClassMyTabPageMsg.SuspendLayout()
        Me.GroupBoxTouChuan.SuspendLayout()
        Me.ClassMyTabPageAutoTake.SuspendLayout()
        Me.GroupBoxAutoPhoto.SuspendLayout()
        Me.GroupBoxAutoTakeSel.SuspendLayout()
        Me.ClassMyTabPageTTS.SuspendLayout()
        Me.ClassMyTabPageACCAlert.SuspendLayout()
        Me.GroupBoxACCAlert.SuspendLayout()
        Me.ClassMyTabPageTransMode.SuspendLayout()
        Me.GroupBoxTransMode.SuspendLayout()
        CType(Me.NumericUpDownModeSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageDistance.SuspendLayout()
        Me.GroupBoxDis.SuspendLayout()
        Me.ClassMyTabPagePhoneSet.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDownStorePos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageChannelAlert.SuspendLayout()
        CType(Me.NumericUpDownContinueTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownChannelNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageOilAlert.SuspendLayout()
        Me.GroupBoxOilAlert.SuspendLayout()
        CType(Me.NumericUpDownOilAlertValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClassMyTabPageWeiYiAlert.SuspendLayout()
        Me.ClassMyTabPageDriveLongTime.SuspendLayout()
        Me.GroupBoxDriveLongTime.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ClassMyTabPageLowSpeedAlert.SuspendLayout()
        Me.ClassMyTabPageSetDistance.SuspendLayout()
        Me.GroupBoxSetDistance.SuspendLayout()
        Me.ClassMyTabPageComControl.SuspendLayout()
        Me.ClassMyTabPageTaxiMsg.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPageGuaiDian.SuspendLayout()
        Me.TabPageSendSms.SuspendLayout()
        Me.TabPageCorrectTime.SuspendLayout()
        Me.TabPageWorkSheetSet.SuspendLayout()
        Me.TabPageLongTimeWorkMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 480.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControlCmdSelect, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxSearchVno, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TreeViewVehicleControl, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.59!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 44.18!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 49.23!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(698, 455)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TabControlCmdSelect
        '
        Me.TabControlCmdSelect.Controls.Add(Me.ClassMyTabPageCustomCmd)
        Me.TabControlCmdSelect.Controls.Add(Me.ClassMyTabPageCameraCmd)
        Me.TabControlCmdSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlCmdSelect.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlCmdSelect.ForeColor = System.Drawing.Color.Black
        Me.TabControlCmdSelect.Location = New System.Drawing.Point(221, 3)
        Me.TabControlCmdSelect.Name = "TabControlCmdSelect"
        Me.TableLayoutPanel1.SetRowSpan(Me.TabControlCmdSelect, 2)
        Me.TabControlCmdSelect.SelectedIndex = 0
        Me.TabControlCmdSelect.Size = New System.Drawing.Size(474, 225)
        Me.TabControlCmdSelect.TabIndex = 0
        '
        'ClassMyTabPageCustomCmd
        '
        Me.ClassMyTabPageCustomCmd.Controls.Add(Me.GroupBoxCmd)
        Me.ClassMyTabPageCustomCmd.ForeColor = System.Drawing.Color.Black
        Me.ClassMyTabPageCustomCmd.Location = New System.Drawing.Point(1, 19)
        Me.ClassMyTabPageCustomCmd.Name = "ClassMyTabPageCustomCmd"
        Me.ClassMyTabPageCustomCmd.Padding = New System.Windows.Forms.Padding(3)
        Me.ClassMyTabPageCustomCmd.Size = New System.Drawing.Size(472, 205)
        Me.ClassMyTabPageCustomCmd.TabIndex = 0
        Me.ClassMyTabPageCustomCmd.Text = "常用命令"
        Me.ClassMyTabPageCustomCmd.UseVisualStyleBackColor = True
        '
        'GroupBoxCmd
        '
        Me.GroupBoxCmd.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCmd.BackgroundImage = CType(resources.GetObject("GroupBoxCmd.BackgroundImage"), System.Drawing.Image)
        Me.GroupBoxCmd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonLedAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonLongTimeWorkMode)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonWorkSheetSet)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonCorrectTime)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonSendSms)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonGuaiDian)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonTaxiMsg)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonComControl)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonSetDistance)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonLowSpeedAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonDriveLongTime)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonWeiYiAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonOilAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonChannelAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonPhoneSet)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonListen)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonUpdate)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonDistance)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonTransMode)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonACCAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonTTS)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonMsg)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonCompressMode)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonPosition)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonReset)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonSleep)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonStopAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonCancelAlert)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonModifyIP)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonModifyID)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonModifyMsg)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonCut)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonSendMsg)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonOverSpeed)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonSetInterval)
        Me.GroupBoxCmd.Controls.Add(Me.RadioButtonParaQuery)
        Me.GroupBoxCmd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCmd.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxCmd.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxCmd.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxCmd.Name = "GroupBoxCmd"
        Me.GroupBoxCmd.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxCmd.Size = New System.Drawing.Size(466, 199)
        Me.GroupBoxCmd.TabIndex = 1
        Me.GroupBoxCmd.TabStop = False
        Me.GroupBoxCmd.Text = "命令列表"
        '
        'RadioButtonLedAlert
        '
        Me.RadioButtonLedAlert.AutoSize = True
        Me.RadioButtonLedAlert.Location = New System.Drawing.Point(323, 180)
        Me.RadioButtonLedAlert.Name = "RadioButtonLedAlert"
        Me.RadioButtonLedAlert.Size = New System.Drawing.Size(65, 16)
        Me.RadioButtonLedAlert.TabIndex = 35
        Me.RadioButtonLedAlert.TabStop = True
        Me.RadioButtonLedAlert.Text = "LED报警"
        Me.RadioButtonLedAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonLongTimeWorkMode
        '
        Me.RadioButtonLongTimeWorkMode.AutoSize = True
        Me.RadioButtonLongTimeWorkMode.Location = New System.Drawing.Point(223, 182)
        Me.RadioButtonLongTimeWorkMode.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonLongTimeWorkMode.Name = "RadioButtonLongTimeWorkMode"
        Me.RadioButtonLongTimeWorkMode.Size = New System.Drawing.Size(107, 16)
        Me.RadioButtonLongTimeWorkMode.TabIndex = 34
        Me.RadioButtonLongTimeWorkMode.TabStop = True
        Me.RadioButtonLongTimeWorkMode.Text = "长待机工作模式"
        Me.RadioButtonLongTimeWorkMode.UseVisualStyleBackColor = True
        '
        'RadioButtonWorkSheetSet
        '
        Me.RadioButtonWorkSheetSet.AutoSize = True
        Me.RadioButtonWorkSheetSet.Location = New System.Drawing.Point(123, 182)
        Me.RadioButtonWorkSheetSet.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonWorkSheetSet.Name = "RadioButtonWorkSheetSet"
        Me.RadioButtonWorkSheetSet.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonWorkSheetSet.TabIndex = 33
        Me.RadioButtonWorkSheetSet.TabStop = True
        Me.RadioButtonWorkSheetSet.Text = "工作日设置"
        Me.RadioButtonWorkSheetSet.UseVisualStyleBackColor = True
        '
        'RadioButtonCorrectTime
        '
        Me.RadioButtonCorrectTime.AutoSize = True
        Me.RadioButtonCorrectTime.Location = New System.Drawing.Point(23, 185)
        Me.RadioButtonCorrectTime.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonCorrectTime.Name = "RadioButtonCorrectTime"
        Me.RadioButtonCorrectTime.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonCorrectTime.TabIndex = 32
        Me.RadioButtonCorrectTime.TabStop = True
        Me.RadioButtonCorrectTime.Text = "校时"
        Me.RadioButtonCorrectTime.UseVisualStyleBackColor = True
        '
        'RadioButtonSendSms
        '
        Me.RadioButtonSendSms.AutoSize = True
        Me.RadioButtonSendSms.Location = New System.Drawing.Point(323, 162)
        Me.RadioButtonSendSms.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonSendSms.Name = "RadioButtonSendSms"
        Me.RadioButtonSendSms.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonSendSms.TabIndex = 31
        Me.RadioButtonSendSms.TabStop = True
        Me.RadioButtonSendSms.Text = "发短信"
        Me.RadioButtonSendSms.UseVisualStyleBackColor = True
        '
        'RadioButtonGuaiDian
        '
        Me.RadioButtonGuaiDian.AutoSize = True
        Me.RadioButtonGuaiDian.Location = New System.Drawing.Point(223, 163)
        Me.RadioButtonGuaiDian.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonGuaiDian.Name = "RadioButtonGuaiDian"
        Me.RadioButtonGuaiDian.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonGuaiDian.TabIndex = 30
        Me.RadioButtonGuaiDian.TabStop = True
        Me.RadioButtonGuaiDian.Text = "拐点补传"
        Me.RadioButtonGuaiDian.UseVisualStyleBackColor = True
        '
        'RadioButtonTaxiMsg
        '
        Me.RadioButtonTaxiMsg.AutoSize = True
        Me.RadioButtonTaxiMsg.Location = New System.Drawing.Point(123, 163)
        Me.RadioButtonTaxiMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.RadioButtonTaxiMsg.Name = "RadioButtonTaxiMsg"
        Me.RadioButtonTaxiMsg.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonTaxiMsg.TabIndex = 29
        Me.RadioButtonTaxiMsg.TabStop = True
        Me.RadioButtonTaxiMsg.Text = "电召信息"
        Me.RadioButtonTaxiMsg.UseVisualStyleBackColor = True
        '
        'RadioButtonComControl
        '
        Me.RadioButtonComControl.AutoSize = True
        Me.RadioButtonComControl.Location = New System.Drawing.Point(23, 163)
        Me.RadioButtonComControl.Name = "RadioButtonComControl"
        Me.RadioButtonComControl.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonComControl.TabIndex = 28
        Me.RadioButtonComControl.TabStop = True
        Me.RadioButtonComControl.Text = "串口控制"
        Me.RadioButtonComControl.UseVisualStyleBackColor = True
        '
        'RadioButtonSetDistance
        '
        Me.RadioButtonSetDistance.AutoSize = True
        Me.RadioButtonSetDistance.Location = New System.Drawing.Point(323, 139)
        Me.RadioButtonSetDistance.Name = "RadioButtonSetDistance"
        Me.RadioButtonSetDistance.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonSetDistance.TabIndex = 27
        Me.RadioButtonSetDistance.TabStop = True
        Me.RadioButtonSetDistance.Text = "定距上报"
        Me.RadioButtonSetDistance.UseVisualStyleBackColor = True
        '
        'RadioButtonLowSpeedAlert
        '
        Me.RadioButtonLowSpeedAlert.AutoSize = True
        Me.RadioButtonLowSpeedAlert.Location = New System.Drawing.Point(223, 139)
        Me.RadioButtonLowSpeedAlert.Name = "RadioButtonLowSpeedAlert"
        Me.RadioButtonLowSpeedAlert.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonLowSpeedAlert.TabIndex = 26
        Me.RadioButtonLowSpeedAlert.TabStop = True
        Me.RadioButtonLowSpeedAlert.Text = "怠速报警"
        Me.RadioButtonLowSpeedAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonDriveLongTime
        '
        Me.RadioButtonDriveLongTime.AutoSize = True
        Me.RadioButtonDriveLongTime.Location = New System.Drawing.Point(123, 140)
        Me.RadioButtonDriveLongTime.Name = "RadioButtonDriveLongTime"
        Me.RadioButtonDriveLongTime.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonDriveLongTime.TabIndex = 25
        Me.RadioButtonDriveLongTime.TabStop = True
        Me.RadioButtonDriveLongTime.Text = "疲劳驾驶"
        Me.RadioButtonDriveLongTime.UseVisualStyleBackColor = True
        '
        'RadioButtonWeiYiAlert
        '
        Me.RadioButtonWeiYiAlert.AutoSize = True
        Me.RadioButtonWeiYiAlert.Location = New System.Drawing.Point(23, 140)
        Me.RadioButtonWeiYiAlert.Name = "RadioButtonWeiYiAlert"
        Me.RadioButtonWeiYiAlert.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonWeiYiAlert.TabIndex = 24
        Me.RadioButtonWeiYiAlert.TabStop = True
        Me.RadioButtonWeiYiAlert.Text = "位移报警"
        Me.RadioButtonWeiYiAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonOilAlert
        '
        Me.RadioButtonOilAlert.AutoSize = True
        Me.RadioButtonOilAlert.Location = New System.Drawing.Point(323, 120)
        Me.RadioButtonOilAlert.Name = "RadioButtonOilAlert"
        Me.RadioButtonOilAlert.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonOilAlert.TabIndex = 23
        Me.RadioButtonOilAlert.TabStop = True
        Me.RadioButtonOilAlert.Text = "耗油报警"
        Me.RadioButtonOilAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonChannelAlert
        '
        Me.RadioButtonChannelAlert.AutoSize = True
        Me.RadioButtonChannelAlert.Location = New System.Drawing.Point(223, 120)
        Me.RadioButtonChannelAlert.Name = "RadioButtonChannelAlert"
        Me.RadioButtonChannelAlert.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonChannelAlert.TabIndex = 22
        Me.RadioButtonChannelAlert.TabStop = True
        Me.RadioButtonChannelAlert.Text = "温湿度报警"
        Me.RadioButtonChannelAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonPhoneSet
        '
        Me.RadioButtonPhoneSet.AutoSize = True
        Me.RadioButtonPhoneSet.Location = New System.Drawing.Point(123, 119)
        Me.RadioButtonPhoneSet.Name = "RadioButtonPhoneSet"
        Me.RadioButtonPhoneSet.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonPhoneSet.TabIndex = 21
        Me.RadioButtonPhoneSet.TabStop = True
        Me.RadioButtonPhoneSet.Text = "打入打出设置"
        Me.RadioButtonPhoneSet.UseVisualStyleBackColor = True
        '
        'RadioButtonListen
        '
        Me.RadioButtonListen.AutoSize = True
        Me.RadioButtonListen.Location = New System.Drawing.Point(323, 59)
        Me.RadioButtonListen.Name = "RadioButtonListen"
        Me.RadioButtonListen.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonListen.TabIndex = 20
        Me.RadioButtonListen.TabStop = True
        Me.RadioButtonListen.Text = "监听"
        Me.RadioButtonListen.UseVisualStyleBackColor = True
        '
        'RadioButtonUpdate
        '
        Me.RadioButtonUpdate.AutoSize = True
        Me.RadioButtonUpdate.Location = New System.Drawing.Point(23, 120)
        Me.RadioButtonUpdate.Name = "RadioButtonUpdate"
        Me.RadioButtonUpdate.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonUpdate.TabIndex = 19
        Me.RadioButtonUpdate.TabStop = True
        Me.RadioButtonUpdate.Text = "远程升级"
        Me.RadioButtonUpdate.UseVisualStyleBackColor = True
        '
        'RadioButtonDistance
        '
        Me.RadioButtonDistance.AutoSize = True
        Me.RadioButtonDistance.Location = New System.Drawing.Point(323, 100)
        Me.RadioButtonDistance.Name = "RadioButtonDistance"
        Me.RadioButtonDistance.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonDistance.TabIndex = 18
        Me.RadioButtonDistance.TabStop = True
        Me.RadioButtonDistance.Text = "里程"
        Me.RadioButtonDistance.UseVisualStyleBackColor = True
        '
        'RadioButtonTransMode
        '
        Me.RadioButtonTransMode.AutoSize = True
        Me.RadioButtonTransMode.Location = New System.Drawing.Point(223, 100)
        Me.RadioButtonTransMode.Name = "RadioButtonTransMode"
        Me.RadioButtonTransMode.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonTransMode.TabIndex = 17
        Me.RadioButtonTransMode.TabStop = True
        Me.RadioButtonTransMode.Text = "传输模式"
        Me.RadioButtonTransMode.UseVisualStyleBackColor = True
        '
        'RadioButtonACCAlert
        '
        Me.RadioButtonACCAlert.AutoSize = True
        Me.RadioButtonACCAlert.Location = New System.Drawing.Point(123, 100)
        Me.RadioButtonACCAlert.Name = "RadioButtonACCAlert"
        Me.RadioButtonACCAlert.Size = New System.Drawing.Size(89, 16)
        Me.RadioButtonACCAlert.TabIndex = 16
        Me.RadioButtonACCAlert.TabStop = True
        Me.RadioButtonACCAlert.Text = "点/熄火报警"
        Me.RadioButtonACCAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonTTS
        '
        Me.RadioButtonTTS.AutoSize = True
        Me.RadioButtonTTS.Location = New System.Drawing.Point(23, 100)
        Me.RadioButtonTTS.Name = "RadioButtonTTS"
        Me.RadioButtonTTS.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonTTS.TabIndex = 15
        Me.RadioButtonTTS.TabStop = True
        Me.RadioButtonTTS.Text = "语音播报"
        Me.RadioButtonTTS.UseVisualStyleBackColor = True
        '
        'RadioButtonMsg
        '
        Me.RadioButtonMsg.AutoSize = True
        Me.RadioButtonMsg.Location = New System.Drawing.Point(323, 80)
        Me.RadioButtonMsg.Name = "RadioButtonMsg"
        Me.RadioButtonMsg.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonMsg.TabIndex = 14
        Me.RadioButtonMsg.Text = "短信透传"
        Me.RadioButtonMsg.UseVisualStyleBackColor = True
        '
        'RadioButtonCompressMode
        '
        Me.RadioButtonCompressMode.AutoSize = True
        Me.RadioButtonCompressMode.Location = New System.Drawing.Point(223, 80)
        Me.RadioButtonCompressMode.Name = "RadioButtonCompressMode"
        Me.RadioButtonCompressMode.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonCompressMode.TabIndex = 13
        Me.RadioButtonCompressMode.Text = "压缩方式"
        Me.RadioButtonCompressMode.UseVisualStyleBackColor = True
        '
        'RadioButtonPosition
        '
        Me.RadioButtonPosition.AutoSize = True
        Me.RadioButtonPosition.Location = New System.Drawing.Point(123, 80)
        Me.RadioButtonPosition.Name = "RadioButtonPosition"
        Me.RadioButtonPosition.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonPosition.TabIndex = 12
        Me.RadioButtonPosition.Text = "点名"
        Me.RadioButtonPosition.UseVisualStyleBackColor = True
        '
        'RadioButtonReset
        '
        Me.RadioButtonReset.AutoSize = True
        Me.RadioButtonReset.Location = New System.Drawing.Point(23, 80)
        Me.RadioButtonReset.Name = "RadioButtonReset"
        Me.RadioButtonReset.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonReset.TabIndex = 11
        Me.RadioButtonReset.Text = "复位"
        Me.RadioButtonReset.UseVisualStyleBackColor = True
        '
        'RadioButtonSleep
        '
        Me.RadioButtonSleep.AutoSize = True
        Me.RadioButtonSleep.Location = New System.Drawing.Point(223, 60)
        Me.RadioButtonSleep.Name = "RadioButtonSleep"
        Me.RadioButtonSleep.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonSleep.TabIndex = 9
        Me.RadioButtonSleep.Text = "睡眠"
        Me.RadioButtonSleep.UseVisualStyleBackColor = True
        '
        'RadioButtonStopAlert
        '
        Me.RadioButtonStopAlert.AutoSize = True
        Me.RadioButtonStopAlert.Location = New System.Drawing.Point(23, 60)
        Me.RadioButtonStopAlert.Name = "RadioButtonStopAlert"
        Me.RadioButtonStopAlert.Size = New System.Drawing.Size(95, 16)
        Me.RadioButtonStopAlert.TabIndex = 8
        Me.RadioButtonStopAlert.Text = "停车超时报警"
        Me.RadioButtonStopAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonCancelAlert
        '
        Me.RadioButtonCancelAlert.AutoSize = True
        Me.RadioButtonCancelAlert.Location = New System.Drawing.Point(323, 20)
        Me.RadioButtonCancelAlert.Name = "RadioButtonCancelAlert"
        Me.RadioButtonCancelAlert.Size = New System.Drawing.Size(71, 16)
        Me.RadioButtonCancelAlert.TabIndex = 7
        Me.RadioButtonCancelAlert.Text = "取消报警"
        Me.RadioButtonCancelAlert.UseVisualStyleBackColor = True
        '
        'RadioButtonModifyIP
        '
        Me.RadioButtonModifyIP.AutoSize = True
        Me.RadioButtonModifyIP.Location = New System.Drawing.Point(223, 40)
        Me.RadioButtonModifyIP.Name = "RadioButtonModifyIP"
        Me.RadioButtonModifyIP.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonModifyIP.TabIndex = 6
        Me.RadioButtonModifyIP.Text = "修改车台IP"
        Me.RadioButtonModifyIP.UseVisualStyleBackColor = True
        '
        'RadioButtonModifyID
        '
        Me.RadioButtonModifyID.AutoSize = True
        Me.RadioButtonModifyID.Location = New System.Drawing.Point(123, 40)
        Me.RadioButtonModifyID.Name = "RadioButtonModifyID"
        Me.RadioButtonModifyID.Size = New System.Drawing.Size(83, 16)
        Me.RadioButtonModifyID.TabIndex = 6
        Me.RadioButtonModifyID.Text = "修改车台ID"
        Me.RadioButtonModifyID.UseVisualStyleBackColor = True
        '
        'RadioButtonModifyMsg
        '
        Me.RadioButtonModifyMsg.AutoSize = True
        Me.RadioButtonModifyMsg.Location = New System.Drawing.Point(123, 60)
        Me.RadioButtonModifyMsg.Name = "RadioButtonModifyMsg"
        Me.RadioButtonModifyMsg.Size = New System.Drawing.Size(107, 16)
        Me.RadioButtonModifyMsg.TabIndex = 5
        Me.RadioButtonModifyMsg.Text = "修改固定短信息"
        Me.RadioButtonModifyMsg.UseVisualStyleBackColor = True
        '
        'RadioButtonCut
        '
        Me.RadioButtonCut.AutoSize = True
        Me.RadioButtonCut.Location = New System.Drawing.Point(23, 40)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()
    End Sub
End Class
