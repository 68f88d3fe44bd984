' Runs a dispatcher's taxi-call window that joins a telephone voice box, an address-tip service
' and several HTTP endpoints. An incoming-call event from the box fills in the caller's number,
' answers the line and plays a greeting, and recording on that channel starts once playback ends.
' When the line goes idle, the recording is stopped and uploaded on a pool thread, and the
' server's call record is then linked to the uploaded file name. The dispatcher searches an
' address, gets back sorted tips, and sends the call through the vehicle-control form to the
' nearby vehicles handed to SetDistanceButtons. That step draws the taxi message number later used
' for cancelling and for tying the recording to the call. Query tabs load call logs and
' accepted-order reports into DataTables bound to grids, and updates from other threads reach the
' controls through BeginInvoke wrappers.
Imports System.ComponentModel
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary

''' <summary>
''' Many members treat the text in TextBoxPhoneNum, together with the taxiMsgNo field, as the
''' identity of the call in progress.
''' </summary>
Public Class FormTaxiCall
    ''' <summary>
    ''' Shared client for every URL endpoint this form calls: log query, recording lookup, recording
    ''' upload, record update and accepted-order report. Each reply is checked against
    ''' EnumWsResult.上传成功 before GResult is read as data. It is also used from the thread-pool
    ''' upload in BatchUploadVoiceFile.
    ''' </summary>
    Private mvcCall As New ClassMVCCall(Of WindowsControlLibrary.WeixinOpenResult)(isWriteLog, "", Nothing, "")

    ''' <summary>
    ''' Running call counter handed out by GetCallIndex; its values stay between 1 and 32766.
    ''' </summary>
    Private _callIndex As Int16
    ''' <summary>
    ''' Recording file name pattern: {0} is the recording time as yyyyMMddHHmmss and {1} is the
    ''' caller's number, so a call from 123 gives the 14-digit timestamp followed by -123.wav.
    ''' </summary>
    Private Const recordFileNameFormat As String = "{0}-{1}.wav"

    ''' <summary>
    ''' Vehicle table assigned from vehiclelist in FormTaxiCall_Load. DataGridLogDataAdd resolves
    ''' terminal ids to plates through it, and the plate-query combo is built from it.
    ''' </summary>
    Private srcVehicleHashValue As Hashtable
    Public Property srcVehicleHash() As Hashtable
        Get
            Return srcVehicleHashValue
        End Get
        Set(ByVal value As Hashtable)
            srcVehicleHashValue = value
        End Set
    End Property


    Private userInfoValue As ClassUserInfo
    Public Property userInfo() As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(ByVal value As ClassUserInfo)
            userInfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Address-tip client created in FormTaxiCall_Load with appGaodeKey. Its answers arrive through
    ''' the recGaoDeTips event rather than as return values, which is why BatchAddrSearch never
    ''' fills the combo itself.
    ''' </summary>
    Private WithEvents gaodeAddrManagerAsync As GaoDe.ClassGaoDeTipsApi

    ''' <summary>
    ''' Releases the voice box whenever the form closes, whether or not it was opened on load.
    ''' </summary>
    Private Sub FormTaxiCall_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        TryCloseDevice()
    End Sub
    ''' <summary>
    ''' Binding the query type names and selecting the first one lets
    ''' ComboBoxQueryLogType_SelectedIndexChanged arrange the filter inputs. The grid tables get
    ''' their columns here, and the tip client, vehicle table and block lists are set up before the
    ''' dispatcher can search or receive calls.
    ''' </summary>
    Private Sub FormTaxiCall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The device opens only when appIsOpenVoiceBox is set; otherwise the channels are
        ' registered to this window only when YnButtonReopenVoiceBox is pressed.
        If My.Settings.appIsOpenVoiceBox Then
            TryOpenDevice()
        End If
        DateTimePickerInComingDate.Value = Now
        With ComboBoxQueryLogType
            ' The combo lists the enum member names as plain strings. ButtonQuery_Click and the
            ' selection handler turn the selected name back into the enum with Enum.TryParse.
            .DataSource = [Enum].GetNames(GetType(EnumTaxiMsgRecordQueryType))
        End With
        ComboBoxQueryLogType.SelectedIndex = 0
        InitLogDataTable()

        gaodeAddrManagerAsync = New NetLibrary.GaoDe.ClassGaoDeTipsApi(appGaodeKey)
        srcVehicleHash = vehiclelist
        ' A Nothing result from either query is replaced by an empty list, so IsContainsBlackPhone
        ' and IsContainsDeniedVehicle can loop without a null check.
        blackPhoneList = FormCallPhoneBlack.QueryBlackPhoneList()
        If blackPhoneList Is Nothing Then blackPhoneList = New List(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack)
        vehicleDeniedList = FormVehicleDenied.QueryDeniedVehicleList()
        If vehicleDeniedList Is Nothing Then vehicleDeniedList = New List(Of WindowsControlLibrary.ClassVehicleDenied)
    End Sub

    ''' <summary>
    ''' Vehicles barred from dispatch. SetDistanceButtons drops any nearby vehicle whose plate
    ''' matches an entry's vehicleNo exactly.
    ''' </summary>
    Private vehicleDeniedListValue As New List(Of WindowsControlLibrary.ClassVehicleDenied)
    Public Property vehicleDeniedList() As List(Of WindowsControlLibrary.ClassVehicleDenied)
        Get
            Return vehicleDeniedListValue
        End Get
        Set(ByVal value As List(Of WindowsControlLibrary.ClassVehicleDenied))
            vehicleDeniedListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Blocked caller numbers. An incoming call whose number matches an entry's tel exactly is
    ''' refused in WndProc before it touches the form.
    ''' </summary>
    Private blackPhoneListValue As New List(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack)
    Public Property blackPhoneList() As List(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack)
        Get
            Return blackPhoneListValue
        End Get
        Set(ByVal value As List(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack))
            blackPhoneListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Backs YDataGridViewLog; rows come from ButtonQuery_Click through DataGridLogDataAdd.
    ''' </summary>
    Private dgvLogDatatable As New DataTable
    ''' <summary>
    ''' Backs YDataGridViewAckReport; filled by YnButtonAckReport_Click.
    ''' </summary>
    Private dgvAckReportTable As New DataTable
    ''' <summary>
    ''' Called once, from FormTaxiCall_Load. Clear removes rows only and columns are added rather
    ''' than replaced, so the column names must stay unique within each table. The column names are
    ''' also the keys that DataGridLogDataAdd and the report handler write to.
    ''' </summary>
    Public Sub InitLogDataTable()
        With dgvLogDatatable
            .Clear()
            .Columns.Add(NewDataTableCol("叫车电话", "叫车电话", 20, False))
            .Columns.Add(NewDataTableCol("叫车日期", "叫车日期", 20, False))
            .Columns.Add(NewDataTableCol("接单车牌号", "接单车牌号", 40, False))
            .Columns.Add(NewDataTableCol("接单日期", "接单日期", 40, False))
            .Columns.Add(NewDataTableCol("乘车地点", "乘车地点", 40, False))
            .Columns.Add(NewDataTableCol("已发送车辆", "已发送车辆", 20, False))
            .Columns.Add(NewDataTableCol("出租信息编号", "出租信息编号", 20, False))
            .Columns.Add(NewDataTableCol("语音文件目录", "语音文件目录", 40, False))
        End With

        ' Unbinding first and then binding the table makes the grid build its columns from the
        ' table. The width lines look columns up by the names added above, so renaming one side
        ' alone breaks the lookup.
        With YDataGridViewLog
            .DataSource = Nothing
            .DataSource = dgvLogDatatable
            .Columns("叫车电话").Width = 80
            .Columns("叫车日期").Width = 120
            .Columns("接单车牌号").Width = 100
            .Columns("接单日期").Width = 120
            .Columns("乘车地点").Width = 300
            .Columns("已发送车辆").Width = 300
            .Columns("出租信息编号").Width = 100
            .Columns("语音文件目录").Width = 120
        End With

        ' The report table follows the same pattern; its four names are the keys
        ' YnButtonAckReport_Click fills.
        With dgvAckReportTable
            .Clear()
            .Columns.Add(NewDataTableCol("序号", "序号", 10, False))
            .Columns.Add(NewDataTableCol("接单车牌号", "接单车牌号", 40, False))
            .Columns.Add(NewDataTableCol("接单数量", "接单数量", 40, False))
            .Columns.Add(NewDataTableCol("报表日期", "报表日期", 60, False))
        End With

        With YDataGridViewAckReport
            .DataSource = Nothing
            .DataSource = dgvAckReportTable
            .Columns("序号").Width = 40
            .Columns("接单车牌号").Width = 100
            .Columns("接单数量").Width = 80
            .Columns("报表日期").Width = 120
        End With
    End Sub

    '传入电话号码
    Public Delegate Sub DelegateAddLog(ByVal log As String)
    ''' <summary>
    ''' Has the one-string signature that SetIncomingCallPhone needs, which is why that method
    ''' marshals through it.
    ''' </summary>
    Public Delegate Sub DelegateAddSendOverCars(ByVal sendOverCar As String)
    ''' <summary>
    ''' Callable from any thread. When the text box belongs to another thread, the update is queued
    ''' with BeginInvoke and this returns without waiting.
    ''' </summary>
    Public Sub SetIncomingCallPhone(ByVal phone As String)
        With TextBoxPhoneNum
            If .InvokeRequired Then
                .BeginInvoke(New DelegateAddSendOverCars(AddressOf SetIncomingCallPhoneInvoke), phone)
            Else
                SetIncomingCallPhoneInvoke(phone)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs on the UI thread. The incoming date records the moment the number is shown, not the
    ''' moment the device raised the event.
    ''' </summary>
    Private Sub SetIncomingCallPhoneInvoke(ByVal phone As String)
        TextBoxPhoneNum.Text = phone
        DateTimePickerInComingDate.Value = Now
    End Sub

    ''' <summary>
    ''' Prepares the shared FrmVehicleCtrl for one dispatch and shows it modally, returning its
    ''' DialogResult. The radio button is checked and the tab shown first, then the pickup and
    ''' destination data, phone, taxi message number and car count are set. The vehicle tree is
    ''' cleared before the plates in vl are checked, so only this call's vehicles stay selected. Any
    ''' exception is logged and reported as Abort, which callers treat as not sent.
    ''' </summary>
    Public Function CallSubFunction(ByVal tabName As String, _
                             ByVal rd As RadioButton, _
                             ByVal vl As List(Of String), _
                             ByVal departAddr As String, ByVal departLng As Decimal, ByVal departLat As Decimal, _
                             ByVal dstLng As Decimal, ByVal dstLat As Decimal, _
                             ByVal callPhone As String, ByVal taxiMsgNo As String, ByVal useCarNum As Integer) As DialogResult
        Try
            With FrmVehicleCtrl
                rd.Checked = True
                .ShowTab(tabName)
                .SetDepartAddr(departAddr, departLng, departLat, dstLng, dstLat, callPhone, taxiMsgNo, useCarNum)
                .TreeViewVehicleCtrlUncheckAll()
                .TreeViewVehicleCtrlSel(vl)
                Return ShowVehicleControl(FrmVehicleCtrl)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "CallSubFunction2")
        End Try
        Return DialogResult.Abort
    End Function
    '显示车辆控制窗口
    Private Function ShowVehicleControl(ByVal f As FrmVehicleCtrl) As DialogResult
        ' Both branches open the form modally with this form as owner; a form that is already
        ' visible is brought to the front first. The result is read from the form after the dialog
        ' closes, and Abort stands for a failure to show it.
        Try
            With f
                If .Visible Then
                    .BringToFront()
                    .ShowDialog(Me)
                Else
                    .ShowDialog(Me)
                End If
                Return f.DialogResult
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ShowVehicleControl")
        End Try
        Return DialogResult.Abort
    End Function
    ''' <summary>
    ''' Linear search by exact plate match. Returns the first matching entry, or Nothing when the
    ''' plate is not barred or the list is empty.
    ''' </summary>
    Public Function IsContainsDeniedVehicle(ByVal vno As String) As WindowsControlLibrary.ClassVehicleDenied
        For Each tmp In vehicleDeniedList
            If tmp.vehicleNo = vno Then Return tmp
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Vehicles near the current pickup point, as set by SetDistanceButtons after barred plates are
    ''' removed.
    ''' </summary>
    Private nearbyVehicleList As New List(Of WindowsControlLibrary.ClassMonitor)
    ''' <summary>
    ''' Pickup text and coordinates for the next dispatch. SetDistanceButtons sets the text and both
    ''' coordinates, and a double-clicked log row replaces the text.
    ''' </summary>
    Private departAddr As String = ""
    Private departLng As Decimal = 0
    Private departLat As Decimal = 0
    Private dstLng As Decimal = 0
    Private dstLat As Decimal = 0
    ''' <summary>
    ''' o is read by position and late-bound: item 0 must be the list of ClassMonitor vehicles, item
    ''' 1 the pickup address, and items 2 and 3 its longitude and latitude. Barred vehicles are
    ''' filtered out, and the send list is refilled with the distinct plates, each checked. By
    ''' default a call therefore goes to every remaining vehicle. A malformed o is only logged.
    ''' </summary>
    Public Sub SetDistanceButtons(ByVal o As Object)
        Try
            nearbyVehicleList = o(0)
            '过滤目的地标注，对注销车辆要特殊处理
            Dim vl As New List(Of WindowsControlLibrary.ClassMonitor)
            ' A vehicle is kept only when IsContainsDeniedVehicle finds no entry for its plate;
            ' with vehicles A, B and C and B barred, the list becomes A, C.
            For Each vd In nearbyVehicleList
                Dim v = IsContainsDeniedVehicle(vd.Vno)
                If v Is Nothing Then vl.Add(vd)
            Next
            nearbyVehicleList = vl
            departAddr = o(1)
            departLng = o(2)
            departLat = o(3)
            '同时初始车辆列表
            With CheckedListBoxSendList
                .Items.Clear()
                ' Distinct collapses repeated plates, so a vehicle reported twice appears once in
                ' the send list.
                .Items.AddRange(nearbyVehicleList.Select(Function(v) v.Vno).Distinct.ToArray)
                For index = 0 To .Items.Count - 1
                    .SetItemChecked(index, True)
                Next
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "SetDistanceButtons")
        End Try
    End Sub

    ''' <summary>
    ''' Callable from any thread. The plate and phone are packed into a string array so that a
    ''' single Object argument can carry both through BeginInvoke.
    ''' </summary>
    Public Sub AddSendOverCars(ByVal sendOverCar As String, ByVal callPhone As String)
        With CheckedListBoxSendOverCars
            If .InvokeRequired Then
                ' The array is wrapped in an Object() so BeginInvoke passes it as the one argument
                ' rather than spreading its elements over the parameter list.
                .BeginInvoke(New Action(Of Object)(AddressOf AddSendOverCarsInvoke), New Object() {New String() {sendOverCar, callPhone}})
            Else
                AddSendOverCarsInvoke(New String() {sendOverCar, callPhone})
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same marshalling as AddSendOverCars, for vehicles that accepted the call.
    ''' </summary>
    Public Sub AddAcceptCars(ByVal acceptCar As String, ByVal callPhone As String)
        With CheckedListBoxAcceptCars
            If .InvokeRequired Then
                .BeginInvoke(New Action(Of Object)(AddressOf AddAcceptCarsInvoke), New Object() {New String() {acceptCar, callPhone}})
            Else
                AddAcceptCarsInvoke(New String() {acceptCar, callPhone})
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds the plate only while the phone box still shows the call it belongs to, so reports for
    ''' an earlier caller are dropped; each plate is listed at most once.
    ''' </summary>
    Private Sub AddSendOverCarsInvoke(ByVal o As Object)
        Dim sendOverCar As String = o(0)
        Dim callPhone As String = o(1)
        With CheckedListBoxSendOverCars
            If TextBoxPhoneNum.Text = callPhone And Not .Items.Contains(sendOverCar) Then
                .Items.Add(sendOverCar)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same rule as AddSendOverCarsInvoke: a different phone, or a plate already listed, leaves the
    ''' list unchanged.
    ''' </summary>
    Private Sub AddAcceptCarsInvoke(ByVal o As Object)
        Dim acceptCar As String = o(0)
        Dim callPhone As String = o(1)
        With CheckedListBoxAcceptCars
            If TextBoxPhoneNum.Text = callPhone And Not .Items.Contains(acceptCar) Then
                .Items.Add(acceptCar)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Drops everything up to and including the last occurrence of appServiceAddr. With
    ''' appServiceAddr "City", "City Main St" becomes " Main St": Mid is 1-based, so ind + length +
    ''' 1 is the first character after the match. Text without it, or an empty appServiceAddr (which
    ''' LastIndexOf finds at the last character), leaves it unchanged.
    ''' </summary>
    Public Function CompactStartPos(ByVal startPos As String) As String
        Dim ind = If(My.Settings.appServiceAddr.Length = 0, -1, startPos.LastIndexOf(My.Settings.appServiceAddr))
        If ind <> -1 Then
            startPos = Mid(startPos, ind + My.Settings.appServiceAddr.Length + 1)
        End If
        Return startPos
    End Function
    '叫车
    Private taxiMsgNo As String = "" '出租信息编号
    ''' <summary>
    ''' Starts a new dispatch: the result lists are cleared, a fresh number is drawn into taxiMsgNo,
    ''' and the checked plates go to CallSubFunction with the pickup point as both origin and
    ''' destination. taxiMsgNo stays in the field so YnButtonCancelCall and the recording upload
    ''' refer to this call. Only an OK result from the vehicle-control form is logged as sent.
    ''' </summary>
    Private Sub YnButtonSendCall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonSendCall.Click
        Try
            CheckedListBoxAcceptCars.Items.Clear()
            CheckedListBoxSendOverCars.Items.Clear()
            ' The number is replaced before the form is shown, so even a cancelled dispatch leaves
            ' the new number in taxiMsgNo.
            taxiMsgNo = NetLibrary.ModuleRandom.GetRandomHHmmss()
            Dim ckl As New List(Of String)
            For Each s As String In CheckedListBoxSendList.CheckedItems
                ckl.Add(s)
            Next
            Dim rst As DialogResult
            ' CompactStartPos trims appServiceAddr off the pickup text, the phone is trimmed of
            ' spaces, and the car count comes from NumericUpDownCarNum.
            rst = CallSubFunction("ClassMyTabPageTaxiMsg", FrmVehicleCtrl.RadioButtonTaxiMsg, ckl, CompactStartPos(departAddr), departLng, departLat, departLng, departLat, Trim(TextBoxPhoneNum.Text), taxiMsgNo, NumericUpDownCarNum.Value)
            If rst = DialogResult.OK Then
                AddLog(String.Format("电话{0}叫车编号{1}的信息已发送", TextBoxPhoneNum.Text, taxiMsgNo))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub
    Private Sub YnButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonSearch.Click
        BatchAddrSearch()
    End Sub
    ''' <summary>
    ''' Starts a new address lookup. The vehicle lists are emptied because they belong to the
    ''' previous pickup point, and the query is prefixed with appServiceAddr and a space. Tips
    ''' arrive later through recGaoDeTips. A blank address sends no query but still clears the
    ''' lists.
    ''' </summary>
    Public Sub BatchAddrSearch()
        Try
            CheckedListBoxAcceptCars.Items.Clear()
            CheckedListBoxSendOverCars.Items.Clear()
            CheckedListBoxSendList.Items.Clear()
            Dim startPos As String = Trim(ComboBoxAddr.Text)
            If startPos.Length > 0 Then
                gaodeAddrManagerAsync.GetGaoDeTips(My.Settings.appServiceAddr & " " & startPos, My.Settings.appServiceAddr)
            End If
            ' Clearing the binding makes DoAddrManagerInvokeAdd start a fresh list for this
            ' search's tips instead of appending to the previous ones.
            ComboBoxAddr.DataSource = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Settings.appTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Enter runs the same search as the button; any error is only logged.
    ''' </summary>
    Private Sub ComboBoxAddr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxAddr.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then BatchAddrSearch() '查找
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ToolStripTextBoxSearch_KeyUp")
        End Try
    End Sub

    ''' <summary>
    ''' Passes the chosen tip object to FrmGisClientNew.BatchGaoDeSearch. Rebinding the list in
    ''' DoAddrManagerInvokeAdd can change the selection and reach this handler too.
    ''' </summary>
    Private Sub ComboBoxAddr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxAddr.SelectedIndexChanged
        FrmGisClientNew.BatchGaoDeSearch(ComboBoxAddr.SelectedItem)
    End Sub
    Public Delegate Sub DelegateInvoke(ByVal gdTips As List(Of GaoDe.ClassGaoDeTip))
    ''' <summary>
    ''' Entry point for tips from any thread; off the UI thread, the merge is queued with
    ''' BeginInvoke.
    ''' </summary>
    Public Sub DoAddAddrManagerInvoke(ByVal gdTips As List(Of GaoDe.ClassGaoDeTip))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateInvoke(AddressOf DoAddrManagerInvokeAdd), gdTips)
        Else
            DoAddrManagerInvokeAdd(gdTips)
        End If
    End Sub
    ''' <summary>
    ''' Merges a batch of tips into the combo's current list rather than replacing it, so several
    ''' replies for one search accumulate until BatchAddrSearch clears the binding. The list is
    ''' sorted ordinally by name. The binding is dropped before the same list is bound again, so the
    ''' combo shows the new contents and order. A Nothing batch is ignored.
    ''' </summary>
    Public Sub DoAddrManagerInvokeAdd(ByVal gdTips As List(Of GaoDe.ClassGaoDeTip))
        Try
            If gdTips Is Nothing Then Exit Sub
            With ComboBoxAddr
                Dim bl = CType(.DataSource, List(Of GaoDe.ClassGaoDeTip))
                If bl Is Nothing Then bl = New List(Of GaoDe.ClassGaoDeTip)
                bl.AddRange(gdTips)
                .DataSource = Nothing
                bl.Sort(Function(a As GaoDe.ClassGaoDeTip, b As GaoDe.ClassGaoDeTip) String.CompareOrdinal(a.name, b.name))
                .DataSource = bl
                .DisplayMember = "name"
                .Refresh()
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "gaodeAddrManager_DoAddrManagerInvokeAdd")
        End Try
    End Sub
    ''' <summary>
    ''' Callable from any thread, including BatchUploadVoiceFile on the thread pool; the append is
    ''' queued to the UI thread when needed.
    ''' </summary>
    Public Sub AddLog(ByVal log As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateAddLog(AddressOf AddLogInvoke), log)
        Else
            AddLogInvoke(log)
        End If
    End Sub
    ''' <summary>
    ''' Each entry ends with a line break, and the box scrolls so the newest entry stays visible.
    ''' </summary>
    Private Sub AddLogInvoke(ByVal log As String)
        RichTextBoxLogs.AppendText(log & vbCrLf)
        RichTextBoxLogs.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Exports the grid of the selected tab, naming the file by the current time to the minute
    ''' followed by the grid's Tag. The call-detail tab exports nothing.
    ''' </summary>
    Private Sub ToolStripMenuItemExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExportToExcel.Click
        Select Case YTabControlLogDetails.SelectedTab.Name
            Case "TabPageCallDetailLog"
                Exit Sub
            Case "TabPageCallLog"
                ExportDataGridViewToExcel(YDataGridViewLog, Now.ToString("yyyyMMddHHmm") & YDataGridViewLog.Tag, Now.ToString("yyyyMMddHHmm") & YDataGridViewLog.Tag)
            Case "TabPageAckReport"
                ExportDataGridViewToExcel(YDataGridViewAckReport, Now.ToString("yyyyMMddHHmm") & YDataGridViewAckReport.Tag, Now.ToString("yyyyMMddHHmm") & YDataGridViewAckReport.Tag)
        End Select
    End Sub

    ''' <summary>
    ''' Saves the log box as Unicode plain text when the dialog is confirmed; any other result
    ''' leaves nothing saved.
    ''' </summary>
    Private Sub ToolStripMenuItemSaveTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSaveTxt.Click
        With SaveFileDialog1
            Select Case .ShowDialog(Me)
                Case DialogResult.Yes, DialogResult.OK
                    RichTextBoxLogs.SaveFile(.FileName, RichTextBoxStreamType.UnicodePlainText)
            End Select
        End With
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

    End Sub

    ''' <summary>
    ''' Plays whatever voiceRecordFile holds, set either by a stopped recording in WndProc or by a
    ''' double-clicked log row. An empty path does nothing, and a playback error is shown together
    ''' with the path.
    ''' </summary>
    Private Sub YnButtonPlayRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonPlayRecord.Click
        Try
            If voiceRecordFile.Length > 0 Then
                My.Computer.Audio.Play(voiceRecordFile)
            End If
        Catch ex As Exception
            MsgBox(String.Format("播放录音文件{0}失败，原因", voiceRecordFile) & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
        End Try
    End Sub
    ''' <summary>
    ''' Path of the latest recorded or fetched recording. It starts empty, so the play button does
    ''' nothing until one is set.
    ''' </summary>
    Private voiceRecordFileValue As String = ""
    Public Property voiceRecordFile() As String
        Get
            Return voiceRecordFileValue
        End Get
        Set(ByVal value As String)
            voiceRecordFileValue = value
        End Set
    End Property

    ''' <summary>
    ''' Closes and reopens the voice box, which also registers the channels with this window again.
    ''' </summary>
    Private Sub YnButtonReopenVoiceBox_Click(sender As System.Object, e As EventArgs) Handles YnButtonReopenVoiceBox.Click
        Try
            TryCloseDevice()
            TryOpenDevice()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the whole log text to the clipboard and clears the selection afterwards.
    ''' </summary>
    Private Sub ToolStripMenuItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCopy.Click
        RichTextBoxLogs.SelectAll()
        RichTextBoxLogs.Copy()
        RichTextBoxLogs.DeselectAll()
        MsgBox("已复制")
    End Sub

    ''' <summary>
    ''' Opens the root of the recording cache, because GetRecordDir with an empty phone gives the
    ''' recordFile folder itself.
    ''' </summary>
    Private Sub YnButtonOpenVoiceDir_Click(sender As System.Object, e As EventArgs) Handles YnButtonOpenVoiceDir.Click
        System.Diagnostics.Process.Start("Explorer.exe", GetRecordDir(""))
    End Sub

    ''' <summary>
    ''' Fetches call logs for the chosen date range. The query type decides which filter is filled:
    ''' a phone query sends the trimmed text as callPhone, and a plate query sends the selected
    ''' vehicle's terminal id as ackTid. The other filter is sent empty. A plate query with no
    ''' vehicle selected stops with a message. Both dates go out as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private Sub ButtonQuery_Click(sender As System.Object, e As EventArgs) Handles ButtonQuery.Click
        Try
            Dim querytype As EnumTaxiMsgRecordQueryType = EnumTaxiMsgRecordQueryType.叫车电话

            ' If the selected text is not an enum name, nothing is queried and no message is
            ' shown.
            If [Enum].TryParse(ComboBoxQueryLogType.SelectedItem, querytype) Then
                Dim url As String = String.Format("{0}/ws/wxopen/GetTaxiMsgList", serverUrl)
                Dim startDate As Date = UserControlDateTimePickerCallLog.StartTime
                Dim endDate As Date = UserControlDateTimePickerCallLog.EndTime
                Dim com As String = Trim(TextBoxQueryLogContent.Text)
                Dim callPhone As String = ""
                Dim ackTid As String = ""
                Select Case querytype
                    Case EnumTaxiMsgRecordQueryType.叫车电话
                        callPhone = Trim(TextBoxQueryLogContent.Text)
                    Case EnumTaxiMsgRecordQueryType.接单车牌号
                        If ComboBoxVnoList.SelectedItem IsNot Nothing Then
                            ' The cast requires the items bound in
                            ' ComboBoxQueryLogType_SelectedIndexChanged to be ClassVehicleInfo
                            ' objects.
                            Dim obj = CType(ComboBoxVnoList.SelectedItem, WindowsControlLibrary.ClassVehicleInfo)
                            ackTid = obj.TerminalID
                        Else
                            MsgBox("必须选择一个车辆")
                            Exit Sub
                        End If
                End Select
                Dim KeyValueList As New List(Of KeyValuePair(Of String, String))
                Dim posMobileNoIMSI As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("ackTid", ackTid)
                KeyValueList.Add(posMobileNoIMSI)
                Dim posComment As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("callPhone", callPhone)
                KeyValueList.Add(posComment)
                Dim posStartDate As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("startDate", startDate.ToString("yyyy-MM-dd HH:mm:ss"))
                KeyValueList.Add(posStartDate)
                Dim posEndDate As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("endDate", endDate.ToString("yyyy-MM-dd HH:mm:ss"))
                KeyValueList.Add(posEndDate)

                Dim kid As Boolean = False
                Dim errmsg As String = ""
                ' Any code other than EnumWsResult.上传成功 shows GResult as the error text. On
                ' success, GResult holds compressed JSON for a list of ClassTaxiMsg.
                Dim ut As WindowsControlLibrary.WeixinOpenResult = mvcCall.GetMvcCallData(url, KeyValueList, kid, errmsg)
                If ut.ErrorCode <> WindowsControlLibrary.EnumWsResult.上传成功 Then
                    MsgBox(ut.GResult)
                    Exit Sub
                Else
                    '处理数据
                    taxiMsgLogList = jsHelper.JsonDeserializerUzip(Of List(Of WindowsControlLibrary.ClassTaxiMsg))(ut.GResult)
                    ' A Nothing result leaves the grid as it was; otherwise the rows are cleared
                    ' and rebuilt in the order the server sent them.
                    If taxiMsgLogList IsNot Nothing Then
                        With dgvLogDatatable
                            .Rows.Clear()
                            For Each log In taxiMsgLogList

                                DataGridLogDataAdd(log)
                            Next
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ButtonQuery_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Turns one server record into a grid row. The accepting terminal id is mapped to a plate
    ''' through srcVehicleHash, and the plate is left empty when no vehicle matches. The sent plates
    ''' are joined with commas, so {A1, B2} becomes A1,B2. A failing record is logged and skipped,
    ''' so the other rows still load.
    ''' </summary>
    Public Sub DataGridLogDataAdd(tm As WindowsControlLibrary.ClassTaxiMsg)
        Try
            Dim newrow As DataRow
            newrow = dgvLogDatatable.NewRow

            newrow.Item("叫车电话") = tm.Phone
            newrow.Item("叫车日期") = tm.SendDate
            Dim vno As String = ""
            Dim vinfo = ModuleOther.GetVehicleInfoByTId(tm.AckTid, srcVehicleHash)
            If vinfo IsNot Nothing Then vno = vinfo.VehicleNO
            newrow.Item("接单车牌号") = vno
            newrow.Item("接单日期") = tm.ackDate
            newrow.Item("乘车地点") = tm.StartPos
            newrow.Item("已发送车辆") = String.Join(",", tm.VnoList)
            newrow.Item("出租信息编号") = tm.TaxiMsgNo
            newrow.Item("语音文件目录") = tm.voiceFileDir
            dgvLogDatatable.Rows.Add(newrow)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DataGridLogDataAdd")
        End Try
    End Sub

    ''' <summary>
    ''' Shows exactly one filter input for the chosen query type, docked to fill the space. Choosing
    ''' the plate query rebinds the vehicle combo from srcVehicleHash each time and displays
    ''' VehicleNO.
    ''' </summary>
    Private Sub ComboBoxQueryLogType_SelectedIndexChanged(sender As System.Object, e As EventArgs) Handles ComboBoxQueryLogType.SelectedIndexChanged
        Dim querytype As EnumTaxiMsgRecordQueryType = EnumTaxiMsgRecordQueryType.叫车电话
        If [Enum].TryParse(ComboBoxQueryLogType.SelectedItem, querytype) Then
            Select Case querytype
                Case EnumTaxiMsgRecordQueryType.叫车电话
                    With ComboBoxVnoList
                        .Enabled = False
                        .Visible = False
                        .Dock = DockStyle.None
                    End With
                    With TextBoxQueryLogContent
                        .Enabled = True
                        .Visible = True
                        .Dock = DockStyle.Fill
                    End With
                Case EnumTaxiMsgRecordQueryType.接单车牌号
                    With TextBoxQueryLogContent
                        .Enabled = False
                        .Visible = False
                        .Dock = DockStyle.None
                    End With
                    With ComboBoxVnoList
                        .Enabled = True
                        .Visible = True
                        .Dock = DockStyle.Fill
                        .DataSource = ModuleGroupTree.ConvertHashtableToList(srcVehicleHash)
                        .DisplayMember = "VehicleNO"
                    End With
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reloads a logged call into the form so it can be cancelled or replayed. The row's taxi
    ''' message number becomes taxiMsgNo, the phone and call date are restored, and the pickup text
    ''' is trimmed by CompactStartPos and searched again. Header cells, with index -1, are ignored.
    ''' </summary>
    Private Sub YDataGridViewLog_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles YDataGridViewLog.CellDoubleClick
        Try
            If (e.RowIndex = -1) Or (e.ColumnIndex = -1) Then Exit Sub
            Dim dt As DataGridViewRow = YDataGridViewLog.Rows(e.RowIndex)
            If dt Is Nothing Then Exit Sub
            taxiMsgNo = dt.Cells("出租信息编号").Value
            Dim phone As String = dt.Cells("叫车电话").Value
            TextBoxPhoneNum.Text = phone
            DateTimePickerInComingDate.Value = dt.Cells("叫车日期").Value
            Dim startPos As String = dt.Cells("乘车地点").Value
            ComboBoxAddr.Text = CompactStartPos(startPos)
            departAddr = CompactStartPos(startPos)
            BatchAddrSearch()
            ' The recording part has its own handler, so a failure there is logged without undoing
            ' the fields already restored.
            Try
                Dim voiceFileDir As String = dt.Cells("语音文件目录").Value
                ' An empty cell means the call has no recording; otherwise it holds a file name
                ' under the caller's cache folder.
                If voiceFileDir.Length = 0 Then
                    MsgBox("此项无语音")
                Else
                    ' Recordings are cached per caller under recordFile\<phone>\ next to the
                    ' executable. A file already there is used without contacting the server.
                    Dim recordDir As String = Application.StartupPath & "\recordFile\" & phone & "\"
                    If Not My.Computer.FileSystem.DirectoryExists(recordDir) Then
                        My.Computer.FileSystem.CreateDirectory(recordDir)
                    End If
                    If My.Computer.FileSystem.FileExists(recordDir & voiceFileDir) Then
                        voiceRecordFile = recordDir & voiceFileDir
                    Else
                        Dim kid As Boolean = False
                        Dim errmsg As String = ""
                        ' The server is asked for the file by name with type receipt, matching
                        ' what BatchUploadVoiceFile uploaded, and it replies with JSON that holds
                        ' a download url.
                        Dim url As String = String.Format("{0}/ws/wxopen/GetSaveImage", serverUrl)

                        Dim KeyValueList As New List(Of KeyValuePair(Of String, String))
                        Dim posMobileNoIMSI = New KeyValuePair(Of String, String)("fileName", voiceFileDir)
                        KeyValueList.Add(posMobileNoIMSI)
                        Dim posCreateDate = New KeyValuePair(Of String, String)("fileType", "receipt")

                        KeyValueList.Add(posCreateDate)
                        Dim ut As WindowsControlLibrary.WeixinOpenResult = mvcCall.GetMvcCallData(url, KeyValueList, kid, errmsg)
                        If ut.ErrorCode <> WindowsControlLibrary.EnumWsResult.上传成功 Then
                            MsgBox(ut.GResult)
                            Exit Sub
                        Else
                            Dim urlMsg As New ClassUrlResult
                            urlMsg = jsHelper.JsonDeserializer(Of ClassUrlResult)(ut.GResult, urlMsg)
                            If urlMsg IsNot Nothing Then
                                Dim Client As New System.Net.WebClient()
                                ' The download is saved under the last path segment of the url,
                                ' while voiceRecordFile is set from the row's file name.
                                Dim localFn As String = recordDir & My.Computer.FileSystem.GetName(urlMsg.url)
                                Try
                                    ' A download failure only shows a message, and voiceRecordFile
                                    ' keeps its previous value.
                                    Client.DownloadFile(urlMsg.url, localFn)
                                    voiceRecordFile = recordDir & voiceFileDir
                                Catch
                                    MsgBox("下载语音文件失败")

                                End Try
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "YDataGridViewLog_CellDoubleClick1")
            End Try
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "YDataGridViewLog_CellDoubleClick")
        End Try
    End Sub

    ''' <summary>
    ''' Passes the index of each added row to DisplayDatagridViewRowHeader.
    ''' </summary>
    Private Sub YDataGridViewLog_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles YDataGridViewLog.RowsAdded
        DisplayDatagridViewRowHeader(YDataGridViewLog, e.RowIndex, "YDataGridViewLog_RowsAdded")
    End Sub

    ''' <summary>
    ''' Shared JSON helper for every reply decoded here, including from the pool thread in
    ''' BatchUploadVoiceFile.
    ''' </summary>
    Private jsHelper As New CommonDll.ClassJSONHelper
    ''' <summary>
    ''' Result of the latest call-log query, replaced by each ButtonQuery_Click.
    ''' </summary>
    Private taxiMsgLogList As New List(Of WindowsControlLibrary.ClassTaxiMsg)


    ''' <summary>
    ''' Exact match on tel; returns the first blocked entry or Nothing. The number from the device
    ''' must match the stored text character for character.
    ''' </summary>
    Public Function IsContainsBlackPhone(ByVal phone As String) As WindowsControlLibrary.ClassTaxiCallPhoneBlack
        For Each tmp In blackPhoneList
            If tmp.tel = phone Then Return tmp
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Channel of the latest voice-box event, -1 until any event arrives; YnButtonClosePhone sends
    ''' its control call to this channel.
    ''' </summary>
    Private currentChannel As Short = -1
    ''' <summary>
    ''' Holds one ClassVoiceRecordFile per channel, keyed by the Short channel id and reused across
    ''' calls on that channel. Synchronized wraps the table for access from more than one thread.
    ''' </summary>
    Private recordHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Receives the voice box's events, which TryOpenDevice routed to this window's handle. The
    ''' base handler runs first, so normal window messages are unaffected; only message &amp;HBD0
    ''' carries event data, read from LParam as TBriEvent_Data. For each call, the incoming number
    ''' answers, greets and notes the caller, the end of the greeting starts recording, and the line
    ''' going idle stops and uploads it. Any non-empty strValue is written to the trace log and to
    ''' the log box.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
            Select Case m.Msg
                Case &HBD0
                    Dim EventData As WindowsControlLibrary.BriSdkLib.TBriEvent_Data = System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, GetType(WindowsControlLibrary.BriSdkLib.TBriEvent_Data))
                    ' The device numbers channels from 0 and the messages show them from 1, so
                    ' channel 0 appears as 通道1.
                    Dim index As Integer = EventData.uChannelID + 1
                    Dim ch As Short = EventData.uChannelID
                    ' Every event updates currentChannel, not only call events.
                    currentChannel = EventData.uChannelID
                    Dim buf As Byte() = EventData.szData '数据 比如电话号码 按键等 设备产生的Event Data
                    Dim strValue As String = ""
                    Select Case EventData.lEventType
                        Case &H1
                            strValue = "通道" & index.ToString() & "：电话机摘机"
                        Case &H2
                            strValue = "通道" & index.ToString() & "：电话机挂机"
                            ' The control call used to answer with 1 is sent here with 0, and
                            ' again on remote hang-up and line idle.
                            WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(ch, &H2, 0)
                        Case &H3
                            '产生一个已接来电 一般紧接着 QNE_PHONE_INCOMING
                        Case &H4
                            ' szData holds the caller number as bytes; GetStringFromArrRightsZero
                            ' turns it into text.
                            Dim callPhone As String = GetStringFromArrRightsZero(buf)
                            '产生一个来电
                            strValue = "通道" & index.ToString() & "：接收到来电号码 " & callPhone
                            ' A blocked number is logged with its reason, and the channel gets
                            ' QNV_General(ch, 30, 0, 0). Exit Sub then skips the form update, the
                            ' answering, the recording entry and the strValue log.
                            Dim b = IsContainsBlackPhone(callPhone)
                            If b IsNot Nothing Then
                                AddLog(String.Format("收到禁用电话{0},禁用原因:{1}", b.tel, b.reason))
                                WindowsControlLibrary.BriSdkLib.QNV_General(ch, 30, 0, 0)
                                Exit Sub
                            End If
                            ' From here the call is accepted: the number is shown and the line is
                            ' answered.
                            SetIncomingCallPhone(callPhone)
                            '设置摘机
                            Dim ret As Integer = WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(ch, &H2, 1)
                            ' The greeting plays only when answering returned a positive value and
                            ' appVoiceBoxWavPath exists. The first QNV_PlayFile call returns a
                            ' handle, and the second call runs only for a handle of 0 or more.
                            If ret > 0 Then
                                If My.Computer.FileSystem.FileExists(My.Settings.appVoiceBoxWavPath) Then
                                    '播放文件
                                    Dim vfpHande As Integer = WindowsControlLibrary.BriSdkLib.QNV_PlayFile(ch, 1, 0, 1, My.Settings.appVoiceBoxWavPath)
                                    If vfpHande >= 0 Then
                                        ret = WindowsControlLibrary.BriSdkLib.QNV_PlayFile(ch, 8, vfpHande, 0, "")
                                    End If
                                End If
                            End If
                            ' The channel's record is reused if one exists; either way it gets the
                            ' caller, a fresh call index and the channel. Its file name is
                            ' assigned only when the greeting finishes.
                            Dim voiceRecord = CType(recordHash(ch), ClassVoiceRecordFile)
                            If voiceRecord IsNot Nothing Then
                                voiceRecord.callPhone = callPhone
                                voiceRecord.callIndex = GetCallIndex()
                                voiceRecord.callChannel = ch
                                recordHash(ch) = voiceRecord
                            Else
                                voiceRecord = New ClassVoiceRecordFile
                                With voiceRecord
                                    .callPhone = callPhone
                                    .callIndex = GetCallIndex()
                                    .callChannel = ch
                                End With
                                recordHash.Add(ch, voiceRecord)
                            End If
                        Case &H5
                            strValue = "通道" & index.ToString() & "：停止呼入，产生一个未接电话 "
                        Case &HF
                            strValue = "通道" & index.ToString() & "：接收到按键 " & GetStringFromArrRightsZero(buf)
                        Case &H11
                            strValue = "通道" & index.ToString() & "：远程挂机 "
                            WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(ch, &H2, 0)
                        Case &H1B
                            strValue = "通道" & index.ToString() & ":线路断开,进入空闲状态 "
                            WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(ch, &H2, 0)
                            '断开线路后，停止开始录音盒
                            Dim voiceRecord = CType(recordHash(ch), ClassVoiceRecordFile)
                            ' Only a recording marked as started is stopped, so a line drop before
                            ' the greeting ends, or a second idle event, uploads nothing.
                            If voiceRecord IsNot Nothing AndAlso voiceRecord.recordStatus = EnumVoiceRecordStatus.开始录音 Then
                                ' The handle returned when recording started identifies the
                                ' recording to stop. The status then changes, so this block runs
                                ' once per recording.
                                Dim Ret As Long = WindowsControlLibrary.BriSdkLib.QNV_RecordFile(ch, 9, voiceRecord.recordFileHandle, 0, "")
                                voiceRecord.recordStatus = EnumVoiceRecordStatus.结束录音
                                strValue = String.Format("停止文件录音 Ret:{0},recordFileName:{1}", Ret, voiceRecord.recordFileName)

                                '上传录音文件
                                voiceRecordFile = voiceRecord.recordFileName
                                ' The upload takes the phone text and taxiMsgNo as they are at
                                ' this moment, tying the recording to the call the form currently
                                ' shows. The work goes to the thread pool so the file read and
                                ' HTTP calls do not hold up message handling.
                                Dim obj As Object = New String() {TextBoxPhoneNum.Text, taxiMsgNo, voiceRecordFile}
                                System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf BatchUploadVoiceFile), obj)

                            End If
                        Case &H24
                            '空闲 不处理
                        Case &H12
                            strValue = "通道" & index.ToString() & "：接收到忙音,线路已经断开 "
                        Case &H13
                            strValue = "通道" & index.ToString() & "：检测到拨号音 "
                        Case &H14
                            strValue = "通道" & index.ToString() & "：电话机拨号 " & GetStringFromArrRightsZero(buf)
                        Case &H15
                            strValue = "通道" & index.ToString() & "：拨号后接收到回铃音 "
                        Case &HC7
                            ' Only result 3 of this event is reported; other results produce no
                            ' log.
                            If EventData.lResult = 3 Then
                                strValue = "通道" & index.ToString() & "：设备可能被移除 "
                                MsgBox("语音盒被移除")
                            End If
                        Case &H7
                            strValue = "通道" & index.ToString() & "播放文件结束 "


                            ' The end of the greeting starts the recording. A channel without a
                            ' record gets a new one whose callPhone is empty. The folder
                            ' recordFile\<phone> is created if needed, the file name is built from
                            ' the current time and the phone, and the status is set to started
                            ' before the handle is known.
                            Dim voiceRecord = CType(recordHash(ch), ClassVoiceRecordFile)
                            If voiceRecord Is Nothing Then
                                voiceRecord = New ClassVoiceRecordFile
                                With voiceRecord
                                    If Not My.Computer.FileSystem.DirectoryExists(GetRecordDir(.callPhone)) Then
                                        My.Computer.FileSystem.CreateDirectory(GetRecordDir(.callPhone))
                                    End If
                                    .recordDate = Now
                                    .recordFileName = GetRecordDir(.callPhone) & "\" & String.Format(recordFileNameFormat, .recordDate.ToString("yyyyMMddHHmmss"), .callPhone)
                                    .recordStatus = EnumVoiceRecordStatus.开始录音
                                End With
                                recordHash.Add(ch, voiceRecord)
                            Else
                                With voiceRecord
                                    If Not My.Computer.FileSystem.DirectoryExists(GetRecordDir(.callPhone)) Then
                                        My.Computer.FileSystem.CreateDirectory(GetRecordDir(.callPhone))
                                    End If
                                    .recordDate = Now
                                    .recordFileName = GetRecordDir(.callPhone) & "\" & String.Format(recordFileNameFormat, .recordDate.ToString("yyyyMMddHHmmss"), .callPhone)
                                    .recordStatus = EnumVoiceRecordStatus.开始录音
                                End With
                                recordHash(ch) = voiceRecord
                            End If
                            '开始录音 
                            voiceRecord.recordFileHandle = WindowsControlLibrary.BriSdkLib.QNV_RecordFile(ch, 1, 0, 3, voiceRecord.recordFileName)
                            ' A handle of 0 or less is logged as a failed start. These two
                            ' messages show the raw channel id, not the 1-based index.
                            If voiceRecord.recordFileHandle <= 0 Then
                                strValue = "通道" & ch.ToString() & "文件开始录音失败 "
                            Else
                                strValue = "通道" & ch.ToString() & "文件开始录音成功 "
                            End If

                        Case &HE
                            strValue = "通道" & index.ToString() & "检测到静音，可以挂机释放线路 "
                        Case &H64
                            '启动成功
                        Case &H65
                            '同步结束
                        Case &H6E
                            '对端断掉
                        Case &HC2
                            '收到DTMF
                            strValue = "通道" & index.ToString() & "收到DTMF " & GetStringFromArrRightsZero(buf)
                        ' Unlisted event types are logged with their numeric type and the 1-based
                        ' channel.
                        Case Else
                            strValue = String.Format("未处理的通道:{0},eventType:{1}", ch + 1, EventData.lEventType)
                    End Select
                    ' Event types that leave strValue empty, such as &H3, &H24, &H64, &H65 and
                    ' &H6E, are not logged at all.
                    If strValue.Length > 0 Then
                        ClassMyLog.WriteEntry(String.Format("strValue:{0},EventData:{1}", strValue, ""))
                        AddLog(strValue)
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DefWndProc")
        End Try
    End Sub
    ''' <summary>
    ''' Payload posted to the SaveImage endpoint by BatchUploadVoiceFile: the recording's bytes in
    ''' imgBase64, the fileType tag, the bare file name and the user's center serial number.
    ''' </summary>
    Private Structure ImgStru
        Private imgBase64Value As Byte()
        Private fileTypeValue As String
        Private fileNameValue As String
        Private centersnValue As Integer
        Public Property imgBase64() As Byte()
            Get
                Return imgBase64Value
            End Get
            Set(ByVal value As Byte())
                imgBase64Value = value
            End Set
        End Property
        Public Property fileType() As String
            Get
                Return fileTypeValue
            End Get
            Set(ByVal value As String)
                fileTypeValue = value
            End Set
        End Property
        Public Property fileName() As String
            Get
                Return fileNameValue
            End Get
            Set(ByVal value As String)
                fileNameValue = value
            End Set
        End Property
        Public Property centersn() As Integer
            Get
                Return centersnValue
            End Get
            Set(ByVal value As Integer)
                centersnValue = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Runs on a thread-pool thread from WndProc, with a string array of phone, taxi message number
    ''' and recording path. The file is read whole and posted with type receipt. On success, the
    ''' taxi message on the server is updated with the bare file name, which is what a
    ''' double-clicked log row later asks for. A missing file ends the work silently, and each
    ''' outcome goes through AddLog, which marshals to the UI thread.
    ''' </summary>
    Public Sub BatchUploadVoiceFile(ByVal o As Object)
        Try
            Dim phone As String = o(0)
            Dim taxiMsgNo As String = o(1)
            Dim voiceRecordFile As String = o(2)
            Dim kid As Boolean = False
            Dim errmsg As String = ""
            Dim url As String = String.Format("{0}/ws/wxopen/SaveImage", serverUrl)
            If Not My.Computer.FileSystem.FileExists(voiceRecordFile) Then Exit Sub

            Dim fn = My.Computer.FileSystem.GetName(voiceRecordFile)
            ' userInfo is read here for CenterSN. If it is Nothing, the exception is caught and
            ' only written to the trace log.
            Dim ims As New ImgStru With {.imgBase64 = My.Computer.FileSystem.ReadAllBytes(voiceRecordFile), .fileType = "receipt", .fileName = fn, .centersn = userInfo.CenterSN}
            Dim ut As WindowsControlLibrary.WeixinOpenResult = mvcCall.GetMvcCallDataNoList(url, ims, kid, errmsg)
            If ut.ErrorCode = WindowsControlLibrary.EnumWsResult.上传成功 Then
                AddLog(String.Format("电话{0}叫车编号{1}的录音上传成功", phone, taxiMsgNo))
                Dim urlMsg As New ClassUrlResult
                urlMsg = jsHelper.JsonDeserializer(Of ClassUrlResult)(ut.GResult, urlMsg)
                ' The upload reply must parse as a ClassUrlResult before the record is updated;
                ' only its presence is checked, not its contents.
                If urlMsg IsNot Nothing Then
                    url = String.Format("{0}/ws/wxopen/UpdateTaxiMsgVoiceFileDir", serverUrl)
                    Dim KeyValueList As New List(Of KeyValuePair(Of String, String))
                    Dim posTaxiMsgNo = New KeyValuePair(Of String, String)("taxiMsgNo", taxiMsgNo)
                    KeyValueList.Add(posTaxiMsgNo)
                    ' Only the file name is stored, not the local path, because the folder is
                    ' derived from the phone when the file is fetched.
                    Dim posVoiceFileDir = New KeyValuePair(Of String, String)("voiceFileDir", fn)
                    KeyValueList.Add(posVoiceFileDir)
                    Dim posCallPhone = New KeyValuePair(Of String, String)("callPhone", Trim(phone))
                    KeyValueList.Add(posCallPhone)
                    ut = mvcCall.GetMvcCallData(url, KeyValueList, kid, errmsg)
                    If ut.ErrorCode <> WindowsControlLibrary.EnumWsResult.上传成功 Then
                        Dim mm = String.Format("电话{0}叫车编号{1}的记录更新失败，原因:{2}", phone, taxiMsgNo, ut.GResult)
                        AddLog(mm)
                    Else
                        AddLog(String.Format("电话{0}叫车编号{1}的记录更新成功", phone, taxiMsgNo))
                    End If
                End If
            Else
                AddLog(String.Format("电话{0}叫车编号{1}的录音上传失败", phone, taxiMsgNo))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "BatchUploadVoiceFile" & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sets the phone and date directly, without marshalling, so it must be called on the UI
    ''' thread. Unlike SetIncomingCallPhone, it also repaints the form at once.
    ''' </summary>
    Public Sub SetCallPhone(ByVal callPhone As String)
        TextBoxPhoneNum.Text = callPhone
        DateTimePickerInComingDate.Value = Now
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Opens the voice box and prepares each channel: it sets the line working state and a
    ''' parameter, then registers this window's handle as the target of the channel's events, which
    ''' is how WndProc receives them. If opening fails, or QNV_DevInfo(0, &amp;H7) is not positive,
    ''' a message is shown and no channel is registered.
    ''' </summary>
    Public Sub TryOpenDevice()
        Try
            If WindowsControlLibrary.BriSdkLib.QNV_OpenDevice(0, 0, "") <= 0 Or WindowsControlLibrary.BriSdkLib.QNV_DevInfo(0, &H7) <= 0 Then
                MsgBox("打开语音盒失败")
                Exit Sub
            End If
            ' The channel count comes from QNV_DevInfo(-1, &H7), and the loop runs from 0 up to
            ' that value inclusive.
            Dim nDevCnt As Int16 = WindowsControlLibrary.BriSdkLib.QNV_DevInfo(-1, &H7)
            For i As Int16 = 0 To nDevCnt
                WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(i, &H4, 1) '设置线路的工作状态为telehone

                WindowsControlLibrary.BriSdkLib.QNV_SetParam(i, &H1, 3)
                Dim myParam As String = "" '如果需要多通道绑定同一个窗口 可以附加自定义数据 比如界面控件编号

                ' myParam is empty, so the custom-data pointer carries an empty ANSI string
                ' allocated in unmanaged memory.
                WindowsControlLibrary.BriSdkLib.QNV_Event(i, &H1E, Me.Handle, Me.Handle, System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(myParam), 0)

            Next
            AddLog("打开设备成功")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "TryOpenDevice")
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Cache folder for one caller under the executable's folder, without a trailing separator;
    ''' callers add their own backslash.
    ''' </summary>
    Public Function GetRecordDir(ByVal phone As String) As String
        Return Application.StartupPath & "\recordFile\" & phone
    End Function
    ''' <summary>
    ''' Returns 1 on the first call and counts up. Once the counter reaches Int16.MaxValue - 1
    ''' (32766) it restarts, so after 32765 comes 32766 and then 1, and the value never overflows
    ''' Int16.
    ''' </summary>
    Public Function GetCallIndex() As Int16
        If _callIndex >= Int16.MaxValue - 1 Then _callIndex = 0
        _callIndex += 1
        Return _callIndex
    End Function
    ''' <summary>
    ''' Calls QNV_CloseDevice(&amp;HFF, 0); a failure is logged, never shown. Runs on form closing
    ''' and before reopening.
    ''' </summary>
    Public Sub TryCloseDevice()
        Try
            WindowsControlLibrary.BriSdkLib.QNV_CloseDevice(&HFF, 0)
            ClassMyLog.WriteEntry("关闭设备成功")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "TryCloseDevice")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the blocked-number form as an owned, modeless window.
    ''' </summary>
    Private Sub YnButtonCallPhoneBlack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YnButtonCallPhoneBlack.Click
        Try
            With FormCallPhoneBlack
                .Show(Me)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fires when a tip reply arrives. A Nothing result is dropped; otherwise the tips go to
    ''' DoAddAddrManagerInvoke, which moves to the UI thread if needed.
    ''' </summary>
    Private Sub gaodeAddrManagerAsync_recGaoDeTips(o As Object, GaoDeTipsResult As GaoDe.ClassGaoDeTipsResult, recStr As String) Handles gaodeAddrManagerAsync.recGaoDeTips
        If GaoDeTipsResult IsNot Nothing Then
            DoAddAddrManagerInvoke(GaoDeTipsResult.tips)
        End If
    End Sub

    Private Sub YDataGridViewLog_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles YDataGridViewLog.CellContentClick

    End Sub

    ''' <summary>
    ''' Sends a cancel for the current call through FrmMain as phone,number text, so phone 123 with
    ''' message ABC sends 123,ABC. Both parts are required: the phone from the text box, and
    ''' taxiMsgNo from the last dispatch or a double-clicked log row.
    ''' </summary>
    Private Sub YnButtonCancelCall_Click(sender As System.Object, e As EventArgs) Handles YnButtonCancelCall.Click
        Try
            Dim callPhone As String = Trim(TextBoxPhoneNum.Text)
            Dim ackTaxiMsgNo As String = Trim(taxiMsgNo)
            If callPhone.Length = 0 Then
                MsgBox("叫车电话不能为空")
                Exit Sub
            End If
            If ackTaxiMsgNo.Length = 0 Then
                MsgBox("请在叫车记录中选择一行")
                Exit Sub
            End If
            FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.cmdtmsgCancel, String.Format("{0},{1}", callPhone, ackTaxiMsgNo))
            AddLog(String.Format("叫车电话{0}的消息{1}取消叫车命令已发出", callPhone, ackTaxiMsgNo))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects numbers shorter than 7 characters after trimming, so 12345 with spaces around it is
    ''' refused. An accepted number is passed as typed, spaces included, with the reason text 快捷添加.
    ''' </summary>
    Private Sub YnButtonAddBlackPhone_Click(sender As System.Object, e As EventArgs) Handles YnButtonAddBlackPhone.Click
        Try
            Dim phone As String = TextBoxPhoneNum.Text
            If Trim(phone).Length < 7 Then
                MsgBox("电话长度过短", MsgBoxStyle.Critical)
                Exit Sub
            End If
            FormCallPhoneBlack.CreateBlackPhone(phone, "快捷添加")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the accepted-order report for the center and date range. The reply is compressed
    ''' JSON of ClassTaxiMsgReportDaily rows, which replace the grid's rows only when decoding
    ''' yields a list.
    ''' </summary>
    Private Sub YnButtonAckReport_Click(sender As System.Object, e As EventArgs) Handles YnButtonAckReport.Click
        Try
            Dim url As String = String.Format("{0}/ws/wxopen/TaxiAckReportQuery", serverUrl)
            Dim startDate As Date = UserControlDateTimePickerAckReport.StartTime
            Dim endDate As Date = UserControlDateTimePickerAckReport.EndTime

            Dim KeyValueList As New List(Of KeyValuePair(Of String, String))
            ' The center serial number comes from publicModule.UserInfo here, not from this form's
            ' userInfo property.
            Dim posCenterSN As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("centersn", publicModule.UserInfo.CenterSN)
            KeyValueList.Add(posCenterSN)

            Dim posStartDate As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("startDate", startDate.ToString("yyyy-MM-dd HH:mm:ss"))
            KeyValueList.Add(posStartDate)
            Dim posEndDate As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)("endDate", endDate.ToString("yyyy-MM-dd HH:mm:ss"))
            KeyValueList.Add(posEndDate)
            Dim kid As Boolean = False
            Dim errmsg As String = ""
            Dim ut As WindowsControlLibrary.WeixinOpenResult = mvcCall.GetMvcCallData(url, KeyValueList, kid, errmsg)
            If ut.ErrorCode <> WindowsControlLibrary.EnumWsResult.上传成功 Then
                MsgBox(ut.GResult)
                Exit Sub
            Else
                Dim ackList As New List(Of WindowsControlLibrary.ClassTaxiMsgReportDaily)
                ackList = jsHelper.JsonDeserializerUzip(Of List(Of WindowsControlLibrary.ClassTaxiMsgReportDaily))(ut.GResult)
                If ackList IsNot Nothing Then
                    With dgvAckReportTable
                        .Rows.Clear()
                        For Each log In ackList
                            Dim newrow = .NewRow
                            newrow.Item("序号") = log.sn
                            newrow.Item("接单车牌号") = log.ackVno
                            newrow.Item("接单数量") = log.ackCount
                            newrow.Item("报表日期") = log.reportDate
                            .Rows.Add(newrow)
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the barred-vehicle form as an owned, modeless window.
    ''' </summary>
    Private Sub YnButtonCarBlack_Click(sender As System.Object, e As EventArgs) Handles YnButtonCarBlack.Click
        Try
            With FormVehicleDenied
                .Show(Me)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid to DisplayDatagridViewHeader after each data binding.
    ''' </summary>
    Private Sub YDataGridViewLog_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles YDataGridViewLog.DataBindingComplete
        DisplayDatagridViewHeader(YDataGridViewLog)
    End Sub

    ''' <summary>
    ''' Sends the control call used on line drops, with 0, to the last channel that raised an event.
    ''' Before any event arrives, nothing is sent.
    ''' </summary>
    Private Sub YnButtonClosePhone_Click(sender As System.Object, e As EventArgs) Handles YnButtonClosePhone.Click
        Try
            If currentChannel <> -1 Then
                WindowsControlLibrary.BriSdkLib.QNV_SetDevCtrl(currentChannel, &H2, 0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
