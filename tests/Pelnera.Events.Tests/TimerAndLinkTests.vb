Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports GMap.NET
Imports WindowsControlLibrary

''' <summary>
''' The monitor window's timers (flash, alert count, screenshots, scrolling notice), its address
''' link, its Excel export, the download sent from the vehicle chooser, and the track's print.
''' </summary>
Public Class TimerAndLinkTests

    ''' <summary>
    ''' The vehicle table is handed to the form before Show is called, so the window is already
    ''' holding the one test vehicle, keyed by its TerminalID, when it first appears.
    ''' </summary>
    Private Shared Function Open() As Pelnera.FrmGisClientNew
        Client.LoggedIn()
        Dim f As New Pelnera.FrmGisClientNew
        ' A synchronized Hashtable wrapper, so the table can be read and written from more than
        ' one thread.
        Dim vl As Hashtable = Hashtable.Synchronized(New Hashtable)
        Dim v = Client.Vehicle()
        vl.Add(v.TerminalID, v)
        f.VehicleList = vl
        f.Show()
        Return f
    End Function

    ''' <summary>A thread-pool timer of the form (System.Timers.Timer), made to fire at once.</summary>
    Private Shared Sub FireSoon(ByVal f As Pelnera.FrmGisClientNew, ByVal name As String)
        ' Looks up the form's non-public instance property with this name by reflection; a wrong
        ' name makes GetProperty return Nothing and GetValue then throws, and a property of
        ' another type fails the cast.
        Dim t = CType(GetType(Pelnera.FrmGisClientNew).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Timers.Timer)
        ' A 50 ms interval with Start makes Elapsed come almost at once on a thread-pool thread,
        ' instead of waiting the form's own interval.
        t.Interval = 50
        t.Start()
    End Sub

    ''' <summary>A listener of the test on 127.0.0.1 that keeps what it is sent.</summary>
    Private Class Listener
        ''' <summary>
        ''' Port 0 lets the system choose a free loopback port; Port reads it back once Start has
        ''' run.
        ''' </summary>
        Public ReadOnly Tcp As New TcpListener(IPAddress.Loopback, 0)
        ''' <summary>
        ''' Every read and write of this list happens under SyncLock on the list itself, since the
        ''' reader thread appends while the test reads.
        ''' </summary>
        Public ReadOnly Received As New List(Of Byte)
        ''' <summary>
        ''' Stays Nothing until a client has connected, so a test can wait on it to know the program
        ''' has opened its link.
        ''' </summary>
        Public Stream As NetworkStream
        Public Sub New()
            Tcp.Start()
            ' A background thread accepts exactly one client and then reads until the peer closes,
            ' so the test process can end without joining it.
            Dim reader As New Threading.Thread(
                Sub()
                    ' Stopping the listener or a closed stream ends the thread through this empty
                    ' Catch, as does any other error.
                    Try
                        Dim c = Tcp.AcceptTcpClient()
                        Stream = c.GetStream()
                        Dim buf(4095) As Byte
                        Do
                            Dim n = Stream.Read(buf, 0, buf.Length)
                            ' Read returns 0 only when the peer has closed its side.
                            If n = 0 Then Exit Do
                            SyncLock Received
                                ' Take(n) keeps only the bytes filled by this read; the rest of
                                ' buf holds bytes from earlier reads.
                                Received.AddRange(buf.Take(n))
                            End SyncLock
                        Loop
                    Catch ex As Exception
                    End Try
                End Sub) With {.IsBackground = True}
            reader.Start()
        End Sub
        Public ReadOnly Property Port As Integer
            Get
                Return CType(Tcp.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property
        Public Function Text() As String
            SyncLock Received
                ' Decodes the whole buffer each call, so the text grows with everything received
                ' so far.
                Return Encoding.Default.GetString(Received.ToArray())
            End SyncLock
        End Function
        ''' <summary>The first address request received, framed (5B ... 5D) as the answers are; Nothing when none came in time.</summary>
        Public Function AddressRequest() As ClassAddrReq
            ' A new packet manager is made on each call, and the whole received buffer is fed to
            ' it again on every poll.
            Dim frames As New ClassPacketManager
            Dim request As ClassAddrReq = Nothing
            ' Each complete frame replaces request, which stays set only when that frame parses as
            ' ClassAddrReq.
            AddHandler frames.RecEntireData, Sub(s, b, t)
                                                 request = New ClassAddrReq
                                                 If Not request.FromBytes(b) Then request = Nothing
                                             End Sub
            ' Polls until a frame has parsed or WaitFor gives up; in the second case request is
            ' still Nothing.
            Client.WaitFor(Function()
                               SyncLock Received
                                   frames.BatchRecData(Received.ToArray(), Nothing)
                               End SyncLock
                               Return request IsNot Nothing
                           End Function)
            Return request
        End Function
    End Class

    <Fact>
    Public Sub AVehicleShownFlashesItsMarkerAndEndsVisible()
        Dim f = Open()
        Try
            ' Puts T100 at longitude 116.4, latitude 39.9; DrawCarInvoke draws the vehicle's
            ' marker there, tagged A100.
            Dim sm As New ClassSendMsg With {.MyTerminalID = "T100", .MyRecLongtitude = 116.4, .MyRecLatitude = 39.9, .MyRecDate = Now}
            f.DrawCarInvoke(New Object() {Client.Vehicle(), sm})
            ' Single throws unless exactly one overlay holds a marker tagged A100; that marker's
            ' overlay is searched again on each poll.
            Dim marker = Pelnera.Functions.GetGMarkerIndex("A100", f.GMapMain.Overlays.Single(Function(o) o.Markers.Any(Function(m) CStr(m.Tag) = "A100")))
            f.SetFlash("A100")
            Assert.True(f.TimerFlash.Enabled)
            Dim hidden = False
            ' Records whether the marker was ever seen hidden while the flash timer ran; the wait
            ' ends once the timer has switched itself off.
            Assert.True(Client.WaitFor(Function()
                                           Dim m = Pelnera.Functions.GetGMarkerIndex("A100", marker.Overlay)
                                           If m IsNot Nothing AndAlso Not m.IsVisible Then hidden = True
                                           Return Not f.TimerFlash.Enabled
                                       End Function))
            Assert.True(hidden)
            Assert.True(Pelnera.Functions.GetGMarkerIndex("A100", marker.Overlay).IsVisible)
            ' PointLatLng takes latitude first, so (39.9, 116.4) is the message's position and
            ' shows that the map is centred on the car.
            Assert.Equal(New PointLatLng(39.9, 116.4), f.GMapMain.Position)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheAlertTimerShowsHowManyAlertsAreListed()
        Dim f = Open()
        Try
            Dim a As New ClassAlertMsg With {.Vno = "A100", .Vsn = 100, .AlertTime = Now, .MsgContent = "超速报警"}
            ' Rows are added through the threaded path, so the test waits for the grid before
            ' counting.
            f.AddAlertMsgByThread(New List(Of ClassAlertMsg) From {a})
            Assert.True(Client.WaitFor(Function() f.DataGridViewAlertMsg.Rows.Count > 0))
            Dim n = f.DataGridViewAlertMsg.Rows.Count
            FireSoon(f, "TimerForAlert")
            ' With one listed alert the expected text is "报警:1", because the count is the grid's
            ' row count taken after the rows arrived.
            Assert.True(Client.WaitFor(Function() f.ToolStripStatusLabelAlert.Text = "报警:" & n), f.ToolStripStatusLabelAlert.Text)
            Assert.Equal(Color.Red, f.ToolStripStatusLabelAlert.ForeColor)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheScreenTimerSavesAPictureOfTheMapInItsFolder()
        Dim dir = IO.Path.Combine(Application.StartupPath, "AutoScreen")
        ' The files already present are kept, so only the picture written by this test is found
        ' and deleted.
        Dim before = If(IO.Directory.Exists(dir), IO.Directory.GetFiles(dir), {})
        ' Set before the form opens, with the Finally block resetting it.
        Pelnera.My.Settings.appAutoTakeScreen = True
        Dim f = Open()
        Try
            FireSoon(f, "autoTakeScreen")
            Dim written As String = Nothing
            Assert.True(Client.WaitFor(Function()
                                           If Not IO.Directory.Exists(dir) Then Return False
                                           written = IO.Directory.GetFiles(dir, "*.png").Except(before).FirstOrDefault()
                                           Return written IsNot Nothing
                                       End Function))
            ' The pause gives the writer time to finish the file; Image.FromFile keeps the file
            ' locked until it is disposed, hence the Using.
            Threading.Thread.Sleep(200)
            Using img = Image.FromFile(written)
                Assert.Equal(f.GMapMain.Width, img.Width)
            End Using
        Finally
            Pelnera.My.Settings.appAutoTakeScreen = False
            f.Dispose()
            If IO.Directory.Exists(dir) Then
                For Each x In IO.Directory.GetFiles(dir).Except(before)
                    IO.File.Delete(x)
                Next
            End If
        End Try
    End Sub

    <Fact>
    Public Sub TheScreenIntervalTypedInTheSettingsWindowIsTheScreenTimers()
        Dim kept = Pelnera.My.Settings.appAutoTakeScreenInterval
        Dim config As New Pelnera.FrmSystemConfig
        Try
            config.Show()
            ' Only Close follows, so closing the window is what stores the typed value; no save
            ' button is clicked.
            config.MaskedTextBoxAutoTakeScreen.Text = "15"
            config.Close()
            Dim f = Open()
            Try
                Dim t = CType(GetType(Pelnera.FrmGisClientNew).GetProperty("autoTakeScreen", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Timers.Timer)
                ' The 15 typed counts as minutes: 15 × 60 × 1000 gives an interval of 900000 ms on
                ' the timer of a newly opened monitor window.
                Assert.Equal(15 * 60 * 1000.0, t.Interval)
            Finally
                f.Dispose()
            End Try
        Finally
            config.Dispose()
            Pelnera.My.Settings.appAutoTakeScreenInterval = kept
            Pelnera.My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyFilterCountStillLetsTheSettingsWindowSaveTheLaterSettings()
        Dim kept = Pelnera.My.Settings.appUserConfigVoltageHeader
        Dim config As New Pelnera.FrmSystemConfig
        Try
            config.Show()
            ' The filter count is left empty, and saving must still go on to store the voltage
            ' header set after it.
            config.MaskedTextBoxFilterCount.Text = ""
            config.UserControlUserConfigVoltage.UserConfigHeader = "电池电压"
            config.ButtonSaveConfig.PerformClick()
            Assert.Equal("电池电压", Pelnera.My.Settings.appUserConfigVoltageHeader)
        Finally
            config.Dispose()
            Pelnera.My.Settings.appUserConfigVoltageHeader = kept
            Pelnera.My.Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub TheNoticeScrollsOneLetterATick()
        ' Each tick moves the first letter to the end: ABCDEF becomes BCDEFA, then CDEFAB.
        Pelnera.My.Settings.appAdvStr = "ABCDEF"
        Dim f = Open()
        Try
            Assert.True(Client.WaitFor(Function() f.ToolStripDropDownButtonMessage.Text = "BCDEFA"), f.ToolStripDropDownButtonMessage.Text)
            Assert.True(Client.WaitFor(Function() f.ToolStripDropDownButtonMessage.Text = "CDEFAB"), f.ToolStripDropDownButtonMessage.Text)
        Finally
            Pelnera.My.Settings.appAdvStr = ""
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A report's row asks its place's address on the address link, marked as the report's (统计报表) with the column
    ''' it fills (FormMutiReport asks so; its chart doesn't open under Mono, so it is asked here as it asks).
    ''' </summary>
    <Fact>
    Public Sub AReportPointAsksItsAddressOnTheAddressLink()
        Dim server As New Listener
        ' The configured server port is read first, so the Finally block can write it back.
        Dim ini As New Pelnera.ClassIniManager("pelnera")
        Dim port = ini.ReadIniValue(Pelnera.ClassIniManager.EnumINI.serverPort)
        ' Written before the form opens, so its address link connects to this listener.
        ini.WriteIni(Pelnera.ClassIniManager.EnumINI.serverPort, CStr(server.Port))
        Dim f As Pelnera.FrmGisClientNew = Nothing
        Try
            f = Open()
            ' A non-Nothing Stream shows that the form has connected to the listener.
            Assert.True(Client.WaitFor(Function() server.Stream IsNot Nothing))
            ' Before any answer comes, the place is named by its coordinates with five decimals,
            ' longitude first: 116.2 gives "116.20000".
            Assert.Equal("116.20000,39.20000", f.GetAreaNameForReport(116.2, 39.2, EnumReportSrcAddr.结束地址))
            Dim request = server.AddressRequest()
            Assert.NotNull(request)
            Assert.Equal(EnumAddrReqCmdSrc.统计报表, request.CmdSrc)
            Assert.Equal(CInt(EnumReportSrcAddr.结束地址), request.IndexID)
            ' A Single comparison; the request carries the longitude as a float.
            Assert.Equal(116.2F, request.Lng)
        Finally
            ini.WriteIni(Pelnera.ClassIniManager.EnumINI.serverPort, port)
            If f IsNot Nothing Then f.Dispose()
            server.Tcp.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TheCommonMenuSavesTheListItWasOpenedOnAsAnExcelBook()
        Dim f = Open()
        Try
            Dim a As New ClassAlertMsg With {.Vno = "A100", .Vsn = 100, .AlertTime = Now, .MsgContent = "超速报警"}
            f.AddAlertMsgByThread(New List(Of ClassAlertMsg) From {a})
            Assert.True(Client.WaitFor(Function() f.DataGridViewAlertMsg.Rows.Count > 0))
            GisClientTests.ShowPageOf(f.DataGridViewAlertMsg)
            ' The menu key on the list (WM_CONTEXTMENU) opens the common menu on it.
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' &H7B with lParam -1 is the keyboard form of WM_CONTEXTMENU; WndProc is invoked by
            ' reflection because it is protected.
            wndProc.Invoke(f.DataGridViewAlertMsg, {Message.Create(f.DataGridViewAlertMsg.Handle, &H7B, f.DataGridViewAlertMsg.Handle, New IntPtr(-1))})
            Dim dir = AppDomain.CurrentDomain.BaseDirectory
            ' Excel files named after the grid that are already present are set aside, so only the
            ' new one is checked.
            Dim before = IO.Directory.GetFiles(dir, "DataGridViewAlertMsg*.xlsx")
            f.保存为EXCELToolStripMenuItem.PerformClick()
            f.ContextMenuStripCommon.Close()
            Dim written As String = Nothing
            Assert.True(Client.WaitFor(Function()
                                           written = IO.Directory.GetFiles(dir, "DataGridViewAlertMsg*.xlsx").Except(before).FirstOrDefault()
                                           Return written IsNot Nothing
                                       End Function, 30))
            Assert.True(Client.WaitForClosed(written))
            Using wb As New ClosedXML.Excel.XLWorkbook(written)
                Dim sheet = wb.Worksheet(1)
                ' Row 1 holds the grid's name as a title, row 2 the header starting with "序号", and
                ' row 3 the one alert.
                Assert.Equal("DataGridViewAlertMsg", sheet.Cell(1, 1).GetString())
                Assert.Equal("序号", sheet.Cell(2, 1).GetString())
                Dim row = sheet.Row(3).CellsUsed().Select(Function(c) c.GetString()).ToList()
                Assert.Contains("A100", row)
                Assert.Contains("超速报警", row)
            End Using
            IO.File.Delete(written)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheChooserSendsTheDownloadOfEachCheckedVehicleToTheCenter()
        Dim main = Client.LoggedIn()
        main.isHasLogin = True
        Pelnera.My.Settings.appUserName = "admin"
        Pelnera.My.Settings.appPassword = "admin123"
        Dim center As New Listener
        Dim f = Open()
        Try
            main.TcpClientMain.Connect("127.0.0.1", center.Port, False)
            Assert.True(Client.WaitFor(Function() main.TcpClientMain.IsConnected))
            ' The condition is never true, so this only waits out the time given, letting
            ' FrmMain's message loop take in the new connection.
            Client.WaitFor(Function() False, 1)
            GisClientTests.ShowPageOf(f.ButtonMsgDownload)
            f.ButtonMsgDownload.PerformClick()
            ' The chooser that the download button opened, reached through its default instance.
            Dim chooser As Pelnera.FrmPosition = Pelnera.My.Forms.FrmPosition
            Dim car As New TreeNode("A100") With {.Name = "T100", .Tag = ModuleGroupTree.GetCheckedNodeTypeStr(EnumCheckedNodeType.Vehicle)}
            chooser.TreeViewVehicleList.Nodes.Clear()
            chooser.TreeViewVehicleList.Nodes.Add(car)
            car.Checked = True
            chooser.ButtonDownLoad.PerformClick()
            ' The requested period is the chooser's start and end times in yyyy-MM-dd HH:mm:ss,
            ' and it ends the command with ";".
            Dim period = "," & chooser.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & chooser.EndTime.ToString("yyyy-MM-dd HH:mm:ss") & ";"
            ' The download names the vehicle as "100" after field 7, where the send-message path
            ' uses the node name T100.
            Assert.True(Client.WaitFor(Function() center.Text().Contains(",7,100" & period)), center.Text())
            Assert.Matches("crc,\d+,cmdmsgs,7,100,", center.Text())
            chooser.Dispose()
        Finally
            f.Dispose()
            main.TcpClientMain.CloseConnect(False)
            center.Tcp.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ThePrintButtonWritesThePictureOfTheTrackMapAndOpensIt()
        Client.LoggedIn()
        Dim f As New Pelnera.FrmTrack
        Try
            f.Show()
            Dim dir = My.Computer.FileSystem.SpecialDirectories.Temp
            ' Existing bitmaps in Temp are set aside, so Single below finds only the one the print
            ' wrote.
            Dim before = IO.Directory.GetFiles(dir, "*.bmp")
            ' With no picture viewer here, opening it fails and the handler says so in a message box.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each dlg In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x IsNot f).ToList()
                                       dlg.Close()
                                   Next
                               End Sub
            t.Start()
            f.ToolStripButtonPrintTrack.PerformClick()
            ' Disposing the timer stops it, so it closes nothing after the click has returned.
            t.Dispose()
            Dim written = IO.Directory.GetFiles(dir, "*.bmp").Except(before).Single()
            Using img As New Bitmap(written)
                Assert.Equal(Drawing.Imaging.ImageFormat.Bmp, img.RawFormat)
                ' The picture has the size of the track map control.
                Assert.Equal(f.GMapControlTrack.Size, img.Size)
            End Using
            IO.File.Delete(written)
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
