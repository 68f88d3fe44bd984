Partial Class FrmGisClientNew
    ''' <summary>
    ''' Creates the controls, then the managers, timers, lists and file names that Load and the
    ''' monitor grid use (FrmGisClientNew_Load expects them to exist).
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        iniManager = New ClassIniManager("pelnera")
        dataGridDispManager = New ClassDatagridDispRowManager
        monitorManager = New WindowsControlLibrary.ClassMonitorManager(My.Settings.appLoadOnTrue, My.Settings.appLoadOnFalse, My.Settings.appLoadOnStop)
        alertMsgList = New AlertMsgList
        autoTakeScreen = New Timers.Timer
        TimerForAlert = New Timers.Timer
        timerScroll = New Timers.Timer(500)
        ' The map list Load and the map menus keep at the provider's name; no designer of this version places it.
        ComboBoxItemMapSelect = New ComboBox
        pAlertPanel = New WindowsControlLibrary.MyControls.YPanel
        vArray = New Hashtable
        monitorTid = New Hashtable
        debugFormHash = New Hashtable
        viewList = New List(Of PublicClass.ViewList)
        searchPointsList = New List(Of ClassSearchPoint)
        lastPosFile = My.Application.Info.DirectoryPath & "\lastpos.txt"
        viewListFile = My.Application.Info.DirectoryPath & "\viewlist.txt"
    End Sub
End Class
