Imports System.IO.Ports
Imports System.Reflection
Imports System.Windows.Forms
Imports WindowsControlLibrary
Imports WindowsControlLibrary.TerminalWorkSheet

''' <summary>
''' What the user controls offer, driven as a user would: the sound picker, the threshold panel, the
''' work sheet editor, the serial port panel, the vehicle picker and the manual point dialog.
''' </summary>
Public Class UserControlJobsTests

    ''' <summary>
    ''' Searches every level under host and returns the first control with this name. With no match,
    ''' indexing the empty result throws; a control of another type fails the cast.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(host As Control, name As String) As T
        Return DirectCast(host.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function Cells(row As DataGridViewRow) As String
        ' FormattedValue gives each cell's text as shown, joined with "|", e.g.
        ' 3|有效|08:20|GPS不开|GPS定位成功|600.
        Return String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(x) CStr(x.FormattedValue)))
    End Function

    ''' <summary>Clicks the button and returns the titles of the message boxes it opened (each closed at once).</summary>
    Private Shared Function BoxesShownBy(host As Form, b As Button) As List(Of String)
        Dim boxes As New List(Of String)
        ' A Windows Forms timer ticks through the message loop that a modal box runs. So the tick
        ' can close the box while PerformClick is still blocked inside it.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ' ToList takes a snapshot first, because Close changes
                                   ' OpenForms during the loop. The host form is left out.
                                   For Each o In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot host).ToList()
                                       boxes.Add(o.Text)
                                       o.Close()
                                   Next
                               End Sub
            t.Start()
            ' Returns only once the click handler has finished, including any box it showed.
            b.PerformClick()
        End Using
        Return boxes
    End Function

    <Fact>
    Public Sub SoundPlayer_ShowsTheSavedPicks_ReportsAUserPick_AndPlaysTheSoundsWav()
        ' ButtonPlay looks for Resources\<name>.wav under the program's base directory, so the
        ' file is written there.
        Dim wav = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "overspeed.wav")
        Directory.CreateDirectory(Path.GetDirectoryName(wav))
        Using w As New BinaryWriter(File.Create(wav))
            ' 0.1 s of 8 kHz 8-bit mono silence
            w.Write("RIFF".ToCharArray()) : w.Write(36 + 800) : w.Write("WAVEfmt ".ToCharArray()) : w.Write(16)
            ' The fmt chunk: format 1 (PCM), 1 channel, 8000 samples/s, 8000 bytes/s (8000 × 1
            ' channel × 1 byte), block align 1, 8 bits per sample.
            w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            ' 800 data bytes at 8000 bytes/s is 0.1 s. An unsigned 8-bit sample of 128 is the
            ' midpoint, i.e. silence. The RIFF size, 36 + 800, counts everything after that field.
            w.Write("data".ToCharArray()) : w.Write(800) : w.Write(Enumerable.Repeat(CByte(128), 800).ToArray())
        End Using
        Try
            Using f As New Form, c As New UserControlSoundPlayer
                f.Controls.Add(c)
                ' FrmSystemConfig sets the saved picks in its Load.
                AddHandler f.Load, Sub()
                                       c.SetAlertSound(EnumALertSoundType.overspeed)
                                       c.SetAlertType(EnumGBAlarm.紧急报警)
                                   End Sub
                ' Starts from values other than the ones expected later, so the assertions show
                ' that the events really fired.
                Dim sound As EnumALertSoundType = EnumALertSoundType.无
                Dim type As EnumGBAlarm = EnumGBAlarm.AllandAngleAlarm
                AddHandler c.AlertSoundSelected, Sub(s, a) sound = a
                AddHandler c.AlertTypeSelected, Sub(s, a) type = a
                ' Show runs the Load handler, which applies the saved picks.
                f.Show()
                Dim soundBox = Find(Of ComboBox)(c, "ComboBoxAlertSound")
                Dim typeBox = Find(Of ComboBox)(c, "ComboBoxAlertType")
                Assert.Equal("overspeed", soundBox.SelectedItem)
                Assert.Equal("紧急报警", typeBox.SelectedItem)

                ' SelectionChangeCommitted is raised only by a user's pick, not by setting
                ' SelectedItem in code. The protected OnSelectionChangeCommitted is therefore
                ' called through reflection, as a user's pick would call it.
                Dim commit = GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance)
                soundBox.SelectedItem = "powerCutOff"
                commit.Invoke(soundBox, {EventArgs.Empty})
                typeBox.SelectedItem = "超速报警"
                commit.Invoke(typeBox, {EventArgs.Empty})
                Assert.Equal(EnumALertSoundType.powerCutOff, sound)
                Assert.Equal(EnumGBAlarm.超速报警, type)

                ' Resources\<name>.wav beside the program: found through the code's backslash path
                ' (MONO_IOMAP) and played in the background, with no audio device here.
                soundBox.SelectedItem = "overspeed"
                ' overspeed.wav exists, so playing it opens no message box.
                Assert.Empty(BoxesShownBy(f, Find(Of Button)(c, "ButtonPlay")))
                soundBox.SelectedItem = "moving"
                ' No moving.wav exists, so exactly one box appears.
                Assert.Single(BoxesShownBy(f, Find(Of Button)(c, "ButtonPlay")))
            End Using
        Finally
            File.Delete(wav)
        End Try
    End Sub

    <Fact>
    Public Sub OilSpeedGate_GivesTheTypedNumbers_AndTenForAnEmptyBox()
        Using f As New Form, c As New UserControlOilSpeedGate
            f.Controls.Add(c)
            f.Show()
            Find(Of MaskedTextBox)(c, "MaskedTextBoxOverspeedGate").Text = "85"
            Find(Of MaskedTextBox)(c, "MaskedTextBoxOilAddGate").Text = "7"
            Assert.Equal(85, CInt(c.OverSpeedGate))
            Assert.Equal(7, CInt(c.OilAddGate))
            Dim low = Find(Of MaskedTextBox)(c, "MaskedTextBoxLowSpeedGate")
            low.Text = ""
            ' An empty box gives 10, and 10 is written back into the box.
            Assert.Equal(10, CInt(c.LowSpeedGate))
            Assert.Equal("10", low.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WorkSheet_UpdatesAPointOfTheDay_AndShowsADayFromTheTerminal()
        Using f As New Form, c As New UserControlWorkSheet
            f.Controls.Add(c)
            f.Show()
            Dim grid = Find(Of DataGridView)(c, "DataGridViewWorkSheetList")
            ' Index 1 is day 2, as SelectedWorkDay shows below.
            Find(Of ComboBox)(c, "ComboBoxWorkDay").SelectedIndex = 1
            Find(Of ComboBox)(c, "ComboBoxWorkDayPoint").SelectedIndex = 3
            Find(Of ComboBox)(c, "ComboBoxIsWorkSheetEnabled").SelectedItem = "有效"
            Find(Of ComboBox)(c, "ComboBoxGpsWorkState").SelectedItem = "GPS不开"
            Find(Of ComboBox)(c, "ComboBoxPowerOffMod").SelectedItem = "GPS定位成功"
            Find(Of ComboBox)(c, "ComboBoxStartTime").SelectedItem = "08:20"
            Find(Of MaskedTextBox)(c, "MaskedTextBoxWorkTime").Text = "600"
            ' Writes the picked settings into row 3 of the grid and into the day's data.
            Find(Of Button)(c, "ButtonUpdateData").PerformClick()
            Assert.Equal(2, c.SelectedWorkDay)
            Assert.Equal("3|有效|08:20|GPS不开|GPS定位成功|600", Cells(grid.Rows(3)))
            ' Point 3 of day 2 is bytes 15..19: flag (GPS state 2 << 3, power-off mode 1 << 5), 08, 20, 600.
            Assert.Equal("3008200258", c.GetWorkDayData()(1).ToBytesString().Substring(30, 10))

            ' frmMain hands on a day that the terminal sent (360 bytes, 5 per point).
            Dim b = Enumerable.Repeat(CByte(&HFF), 360).ToArray()
            ' Point 0's five bytes: flag 08, then 07 and 20, read as written in hex to give 07:20,
            ' then 0 and 120, giving work time 120. Every other byte stays FF.
            Array.Copy(New Byte() {&H8, &H7, &H20, 0, 120}, b, 5)
            ' WorkDayIndex 3 selects combo index 2 below, so the day index here counts from one.
            Dim ws As New ClassTerminalWorkSheet With {.WorkDayIndex = 3}
            ' A buffer of exactly 360 bytes is accepted.
            Assert.True(ws.FromBytesString(b))
            c.SetWorkDayData(ws)
            Assert.Equal(2, Find(Of ComboBox)(c, "ComboBoxWorkDay").SelectedIndex)
            Assert.Equal("0|有效|07:20|常关|定时|120", Cells(grid.Rows(0)))
            Assert.Equal("07:20", Find(Of ComboBox)(c, "ComboBoxStartTime").SelectedItem)
            Assert.Equal("120", Find(Of MaskedTextBox)(c, "MaskedTextBoxWorkTime").Text)
            ' Checking RadioButtonSet switches SetMode to setting the 8 work-day types.
            Find(Of RadioButton)(c, "RadioButtonSet").Checked = True
            Assert.Equal(EnumCmdCorrectTimeMode2.设置8种类型工作日的工作时间点, c.SetMode)
        End Using
    End Sub

    <Fact>
    Public Sub WorkSheet_KeepsItsOwnCopyOfADayFromTheTerminal()
        Dim b = Enumerable.Repeat(CByte(&HFF), 360).ToArray()
        Array.Copy(New Byte() {&H8, &H7, &H20, 0, 120}, b, 5)
        Dim ws As New ClassTerminalWorkSheet
        Assert.True(ws.FromBytesString(b))
        Dim day = ws.ToBytesString()
        ' The caller reuses its buffer, then hands on a wrong-sized one.
        b(1) = &H9
        ' Changing b after the load leaves the sheet unchanged, so FromBytesString kept a copy of
        ' its own.
        Assert.Equal(day, ws.ToBytesString())
        ' New Byte(361) has 362 elements. It is rejected, and the earlier day data is kept.
        Assert.False(ws.FromBytesString(New Byte(361) {}))
        Assert.Equal(day, ws.ToBytesString())
    End Sub

    <Fact>
    Public Sub ComList_BuildsThePortWithThePickedSettings_AndReportsAFailedOpen()
        Using f As New Form, c As New UserControlComList
            f.Controls.Add(c)
            Dim errors As New List(Of String)
            AddHandler c.RecError, Sub(s, m) errors.Add(m)
            f.Show()
            ' The defaults before any pick are no parity, one stop bit and 8 data bits.
            Assert.Equal(Parity.None, c.PortParity)
            Assert.Equal(StopBits.One, c.PortStopBits)
            Assert.Equal(8, c.DataBits)
            Find(Of ComboBox)(c, "ComboBoxCrcBit").SelectedItem = Parity.Even
            Find(Of ComboBox)(c, "ComboBoxStopBit").SelectedItem = StopBits.Two
            ' Baud rate and data bits are set through Text, as if typed in.
            Find(Of ComboBox)(c, "ComboBoxBaudrate").Text = "19200"
            Find(Of ComboBox)(c, "ComboBoxDataBits").Text = "7"
            ' /dev/null takes no serial settings, so the open fails (no serial device here).
            c.PortName = "/dev/null"
            ' The click builds the port from the picks and tries to open it. The failed open
            ' raises RecError once and leaves the button reading 打开.
            Find(Of Button)(c, "ButtonOC").PerformClick()
            With c.Port()
                ' Port() still returns the built port after the failed open, carrying every picked
                ' setting.
                Assert.Equal({"/dev/null", "19200", "Even", "Two", "7"}, { .PortName, CStr(.BaudRate), .Parity.ToString(), .StopBits.ToString(), CStr(.DataBits)})
                Assert.False(.IsOpen)
            End With
            Assert.Single(errors)
            Assert.Equal("打开", Find(Of Button)(c, "ButtonOC").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Position_ReportsTheTickedVehicles_AndTheOneFound()
        ' Group 1 is the top group (belongto -1); group 2 sits under it.
        Dim groups As New List(Of ClassGroup) From {
            New ClassGroup With {.groupID = 1, .GroupName = "车队", .belongto = -1},
            New ClassGroup With {.groupID = 2, .GroupName = "一组", .belongto = 1}}
        Dim vehicles As New List(Of ClassVehicleInfo) From {
            New ClassVehicleInfo With {.TerminalID = "T1", .VehicleNO = "浙A1", .groupName = "车队", .GroupID = 1, .vehiclesn = 11},
            New ClassVehicleInfo With {.TerminalID = "T2", .VehicleNO = "浙A2", .groupName = "一组", .GroupID = 2, .vehiclesn = 12},
            New ClassVehicleInfo With {.TerminalID = "T3", .VehicleNO = "浙A3", .groupName = "一组", .GroupID = 2, .vehiclesn = 13}}
        Using f As New Form, c As New UserControlPosition
            ' The lists are handed over before the control joins the form and is shown.
            c.SetGroupList(groups, vehicles)
            f.Controls.Add(c)
            Dim picked As List(Of ClassPositionTree) = Nothing
            Dim found As ClassPositionTree = Nothing
            AddHandler c.UserSelectVehicle, Sub(s, l) picked = l
            AddHandler c.UserSelectChange, Sub(s, p) found = p
            f.Show()
            Dim tv = Find(Of TreeView)(c, "TreeViewPosition")
            ' 0 of the 3 vehicles are checked at the start.
            Assert.Equal("所有分组(0/3)", tv.Nodes(0).Text)
            ' Node key "2" is group ID 2. Checking it checks T2 and T3 and raises
            ' UserSelectVehicle with both.
            tv.Nodes.Find("2", True)(0).Checked = True
            Assert.Equal({"T2/浙A2/12", "T3/浙A3/13"}, picked.Select(Function(p) p.Tid & "/" & p.Vno & "/" & p.Vsn))
            Assert.Equal(2, c.GetCheckedCount)

            Find(Of TextBox)(c, "TextBoxSearchVno").Text = "A3"
            ' Typing part of a plate finds the matching vehicle and reports it through
            ' UserSelectChange.
            Assert.Equal("T3", found.Tid)

            Find(Of CheckBox)(c, "CheckBoxSelectAll").Checked = True
            Find(Of Button)(c, "ButtonOk").PerformClick()
            ' With select-all checked, OK reports all three vehicles, whatever their order.
            Assert.Equal({"T1", "T2", "T3"}, picked.Select(Function(p) p.Tid).OrderBy(Function(t) t))
            Find(Of CheckBox)(c, "CheckBoxSelectAll").Checked = False
            Find(Of Button)(c, "ButtonOk").PerformClick()
            ' After select-all is cleared, OK reports an empty list, not Nothing.
            Assert.Empty(picked)
        End Using
    End Sub

    <Fact>
    Public Sub ManualPoint_ReportsTheTypedPoint_AndANewDialogOpensWithIt()
        Using f As New Form, c As New UserControlmanulInputPointDialog
            f.Controls.Add(c)
            f.Show()
            Find(Of TextBox)(c, "TextBoxPtName").Text = " 仓库 "
            Find(Of TextBox)(c, "TextBoxLng").Text = "120.25"
            Find(Of TextBox)(c, "TextBoxLat").Text = "30.5"
            Dim got As UserControlmanulInputPointDialog.ManulInput = Nothing
            AddHandler c.valueChanged, Sub(s, e) got = e
            Find(Of Button)(c, "OK_Button").PerformClick()
            ' The spaces typed around the name are trimmed.
            Assert.Equal("仓库", got.ptname)
            Assert.Equal(120.25F, got.Lng)
            Assert.Equal(30.5F, got.Lat)
            Assert.True(got.BtnOk)
            Find(Of Button)(c, "Cancel_Button").PerformClick()
            ' Cancel raises valueChanged again, this time with BtnOk False.
            Assert.False(got.BtnOk)
        End Using
        Using f As New Form, c As New UserControlmanulInputPointDialog
            f.Controls.Add(c)
            f.Show()
            ' A new dialog opens with the last point typed, so that value outlives the first
            ' instance.
            Assert.Equal("仓库", Find(Of TextBox)(c, "TextBoxPtName").Text)
            Assert.Equal("120.25", Find(Of TextBox)(c, "TextBoxLng").Text)
        End Using
    End Sub
End Class
