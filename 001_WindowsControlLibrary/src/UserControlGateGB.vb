' A settings panel that edits gateway connection values (communication server address and port,
' local listen port, data server address, forwarding server IP and port, and database server
' address, port, user name and password), and keeps each one saved in My.Settings. Each box's
' TextChanged handler trims the text and assigns it to the matching property. The setter stores
' the value, writes it to My.Settings and saves, then writes the value back into the box. The Load
' handler lays out the visible rows, fills the boxes from My.Settings and locks them. The button
' unlocks the boxes, and on confirm it raises ValueChanged with a GateCfgGB built from the current
' property values.
Imports CommonDll

Public Class UserControlGateGB

    ''' <summary>
    ''' 配置参数改变时引发此事件。
    ''' </summary>
    Public Event ValueChanged(sender As Object, e As GateCfgGB)

    ''' <summary>
    ''' 保存网关配置参数出错时引发此事件。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event ValueChangedError(sender As Object, e As String)


    ''' <summary>
    ''' Fires on every keystroke, so the setting is saved as the user types, not only when the
    ''' button confirms.
    ''' </summary>
    Private Sub TextBoxCommAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxCommAddr.TextChanged
        AppCommAddr = Trim(TextBoxCommAddr.Text)
    End Sub

    ''' <summary>
    ''' Holds the value exactly as the setter received it, while My.Settings always gets the trimmed
    ''' form.
    ''' </summary>
    Private appCommAddrValue As String
    ''' <summary>
    ''' 通讯服务器地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppCommAddr As String
        Get
            Return appCommAddrValue
        End Get
        Set(value As String)
            ' Field first, then settings, then the box: writing the box last raises TextChanged
            ' again and re-enters this setter with the trimmed text. For example, setting "  a "
            ' stores "  a ", saves "a" and shows "  a ". The re-entry then stores "a" and shows
            ' "a", and it stops once the box text no longer changes.
            appCommAddrValue = value
            Try
                My.Settings.appCommAddr = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                ' A failed save does not stop the setter: the field is already updated and the box
                ' is still refreshed below.
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxCommAddr.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' The trimmed text is converted to Integer when assigned, so empty, non-numeric or
    ''' out-of-range text throws. The empty Catch then leaves the property and the saved setting at
    ''' their previous value while the box keeps showing what was typed.
    ''' </summary>
    Private Sub TextBoxCommPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            AppCommPort = Trim(TextBoxCommPort.Text)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The last port that converted successfully, not necessarily what the box currently shows.
    ''' </summary>
    Private appCommPortValue As Integer
    ''' <summary>
    ''' 通讯服务器端口
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppCommPort As Integer
        Get
            Return appCommPortValue
        End Get
        Set(value As Integer)
            appCommPortValue = value
            Try
                ' Trim on an Integer yields its decimal string, so for example 8080 is passed to
                ' the setting as "8080".
                My.Settings.appCommPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' Writing the number back normalises the box: typed "080" becomes 80 and the box then
            ' shows "80", which re-enters this setter once more with the same value.
            TextBoxCommPort.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' Same conversion rule as the communication port handler: text that does not convert to
    ''' Integer is silently ignored.
    ''' </summary>
    Private Sub TextBoxLocalPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLocalPort.TextChanged
        Try
            AppLocalListenPort = Trim(TextBoxLocalPort.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private appLocalListenPortValue As Integer
    ''' <summary>
    ''' 本地监听端口（网络发出）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppLocalListenPort As Integer
        Get
            Return appLocalListenPortValue
        End Get
        Set(value As Integer)
            appLocalListenPortValue = value
            Try
                My.Settings.appLocalListenPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxLocalPort.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' No Try block here, because a String target cannot fail conversion; save errors are already
    ''' handled inside the setter.
    ''' </summary>
    Private Sub TextBoxDBAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBAddr.TextChanged
        AppDbAddr = Trim(TextBoxDBAddr.Text)
    End Sub

    Private appDbAddrValue As String
    ''' <summary>
    ''' 数据服务器地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppDbAddr As String
        Get
            Return appDbAddrValue
        End Get
        Set(value As String)
            appDbAddrValue = value
            Try
                My.Settings.appDbAddr = (Trim(value))
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxDBAddr.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' Same trim-and-save path as the other address boxes.
    ''' </summary>
    Private Sub TextBoxTransMitServerIP_TextChanged(sender As Object, e As EventArgs) Handles TextBoxTransMitServerIP.TextChanged
        AppTransMitServerIP = Trim(TextBoxTransMitServerIP.Text)
    End Sub

    Private appTransMitServerIPValue As String
    ''' <summary>
    ''' 转发服务器IP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppTransMitServerIP As String
        Get
            Return appTransMitServerIPValue
        End Get
        Set(value As String)
            appTransMitServerIPValue = value
            Try
                My.Settings.appTransMitServerIP = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxTransMitServerIP.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' Non-numeric or empty text is ignored by the empty Catch, so the forwarding port keeps its
    ''' last valid value.
    ''' </summary>
    Private Sub TextBoxTransMitServerPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxTransMitServerPort.TextChanged
        Try
            AppTransMitServerPort = Trim(TextBoxTransMitServerPort.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private appTransMitServerPortValue As Integer
    ''' <summary>
    ''' 转发服务器PORT
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AppTransMitServerPort As Integer
        Get
            Return appTransMitServerPortValue
        End Get
        Set(value As Integer)
            appTransMitServerPortValue = value
            Try
                My.Settings.appTransMitServerPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxTransMitServerPort.Text = (value)
        End Set
    End Property

    ''' <summary>
    ''' The button caption doubles as its state: the first caption unlocks the boxes, the second
    ''' sends the values and locks them again.
    ''' </summary>
    Private Sub ButtonModi_Click(sender As Object, e As EventArgs) Handles ButtonModi.Click
        With ButtonModi
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"

                    ' Only raises ValueChanged; the individual settings were already saved as each
                    ' box changed.
                    SetValue(sender)


                    SetModiState(False)

            End Select
        End With
    End Sub

    ''' <summary>
    ''' 设置配置文本框的编辑状态
    ''' </summary>
    ''' <param name="state"></param>
    ''' <remarks></remarks>
    Sub SetModiState(state As Boolean)
        ' All ten edit boxes are switched together, including the database rows that may be
        ' hidden.
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxLocalPort.Enabled = state
        TextBoxTransMitServerIP.Enabled = state
        TextBoxTransMitServerPort.Enabled = state


        MaskedTextBoxDatabaseServerPort.Enabled = state
        TextBoxDatabasePass.Enabled = state
        TextBoxDatabaseServerAddr.Enabled = state
        TextBoxDatabaseUsername.Enabled = state
    End Sub

    ''' <summary>
    ''' The row counter is shared across all layout calls, so rows are stacked in the order of these
    ''' calls.
    ''' </summary>
    Private Sub UserControlGate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myTop As Integer = 0
        ' A label that is not visible does not advance the counter, so the next row takes its
        ' place and hidden groups leave no gap.
        LocationLabelAndTextBox(LabelCommAddr, TextBoxCommAddr, myTop)

        LocationLabelAndTextBox(LabelCommPort, TextBoxCommPort, myTop)

        LocationLabelAndTextBox(LabelLocalPort, TextBoxLocalPort, myTop)

        LocationLabelAndTextBox(LabelDBAddr, TextBoxDBAddr, myTop)

        LocationLabelAndTextBox(LabelTransMitServerIP, TextBoxTransMitServerIP, myTop)

        LocationLabelAndTextBox(LabelTransMitServerPort, TextBoxTransMitServerPort, myTop)

        LocationLabelAndTextBox(LabelDataBaseServer, TextBoxDatabaseServerAddr, myTop)
        LocationLabelAndTextBox(LabelDatabaseServerPort, MaskedTextBoxDatabaseServerPort, myTop)
        LocationLabelAndTextBox(LabelDatabaseUserName, TextBoxDatabaseUsername, myTop)
        LocationLabelAndTextBox(LabelDatabasePass, TextBoxDatabasePass, myTop)

        ' The button sits one row below the last counted row, aligned to the group box's right
        ' edge: with 10 counted rows its top is 20 + 10 * 26 = 280.
        With ButtonModi
            .Left = GroupBoxCfg.Right - .Width - 10
            .Top = 20 + myTop * 26
        End With

        ' Assigning each box raises its TextChanged handler, which runs the setter and saves the
        ' loaded value back to My.Settings. This is also how the properties and backing fields get
        ' their initial values.
        TextBoxCommAddr.Text = My.Settings.appCommAddr

        TextBoxTransMitServerIP.Text = My.Settings.appTransMitServerIP
        TextBoxTransMitServerPort.Text = My.Settings.appTransMitServerPort

        TextBoxCommPort.Text = My.Settings.appCommPort
        TextBoxLocalPort.Text = My.Settings.appLocalListenPort
        TextBoxDBAddr.Text = My.Settings.appDbAddr


        MaskedTextBoxDatabaseServerPort.Text = My.Settings.appDatabaseServerPort
        TextBoxDatabasePass.Text = My.Settings.appDatabaseServerPass
        TextBoxDatabaseServerAddr.Text = My.Settings.appDatabaseServerAddr
        TextBoxDatabaseUsername.Text = My.Settings.appDatabaseServerUsername

        ' Boxes start read-only until the button is pressed.
        SetModiState(False)
    End Sub

    ''' <summary>
    ''' Places one label/box pair on row i and advances i by ref for the caller's next row.
    ''' </summary>
    Sub LocationLabelAndTextBox(lbl As Label, txtBox As TextBox, ByRef i As Integer)

        Try
            With lbl
                .Left = 5
                ' Each row is 26 pixels tall with a 20-pixel top margin: row 2 puts the label at
                ' 72 and the box at 69 and left 105, raised 3 pixels to line up with the label
                ' text.
                .Top = 20 + i * 26
                txtBox.Left = .Location.X + 100
                txtBox.Top = .Top - 3
                ' Only a visible label consumes a row; a hidden pair is positioned on the same row
                ' as the next visible one.
                If Not .Visible = False Then
                    i += 1
                End If
            End With
        Catch ex As Exception
            ' Layout errors are logged instead of thrown, so the Load handler continues with the
            ' remaining rows.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LocationLabelAndTextBox")
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as the TextBox overload, for the masked database port box.
    ''' </summary>
    Sub LocationLabelAndTextBox(lbl As Label, txtBox As MaskedTextBox, ByRef i As Integer)

        Try
            With lbl
                .Left = 5
                .Top = 20 + i * 26
                txtBox.Left = .Location.X + 100
                txtBox.Top = .Top - 3
                If Not .Visible = False Then
                    i += 1
                End If
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "LocationLabelAndTextBox")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the properties (the backing fields), not the boxes, so text that failed to convert is
    ''' not included; the database fields are copied even when their rows are hidden.
    ''' </summary>
    Sub SetValue(sender As Object)

        Dim GCG As New GateCfgGB

        GCG.AppCommAddr = AppCommAddr
        GCG.AppCommPort = AppCommPort

        GCG.AppDbAddr = AppDbAddr

        GCG.AppLocalListenPort = AppLocalListenPort

        GCG.AppTransMitServerIP = AppTransMitServerIP
        GCG.AppTransMitServerPort = AppTransMitServerPort

        GCG.AppDatabaseServerAddr = AppDatabaseServerAddr
        GCG.AppDatabaseServerPass = AppDatabaseServerPass
        GCG.AppDatabaseServerPort = AppDatabaseServerPort
        GCG.AppDatabaseServerUsername = APPDatabaseServerUsername

        ' Handlers get the button as sender and a new GateCfgGB instance on each confirm.
        RaiseEvent ValueChanged(sender, GCG)

    End Sub


    Private Sub UserControlGate_ValueChanged(sender As Object, e As GateCfgGB) Handles Me.ValueChanged

    End Sub

    ''' <summary>
    ''' The getter returns the last assigned value, not the controls' actual visibility, so it reads
    ''' False until something sets it.
    ''' </summary>
    Private databaseServerVisibleValue As Boolean
    ''' <summary>
    ''' Shows or hides all four database server rows together; set it before Load so the layout
    ''' closes the gap.
    ''' </summary>
    Property DatabaseServerVisible As Boolean
        Get
            Return databaseServerVisibleValue
        End Get
        Set(value As Boolean)
            databaseServerVisibleValue = value
            LabelDataBaseServer.Visible = value
            TextBoxDatabaseServerAddr.Visible = value
            LabelDatabaseServerPort.Visible = value
            MaskedTextBoxDatabaseServerPort.Visible = value
            LabelDatabaseUserName.Visible = value
            TextBoxDatabaseUsername.Visible = value
            LabelDatabasePass.Visible = value
            TextBoxDatabasePass.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Toggles only the data server address row.
    ''' </summary>
    Private dbServerVisibleValue As Boolean
    Property DBServerVisible As Boolean
        Get
            Return dbServerVisibleValue
        End Get
        Set(value As Boolean)
            dbServerVisibleValue = value
            LabelDBAddr.Visible = value
            TextBoxDBAddr.Visible = value
        End Set
    End Property

    Private commServerVisibleValue As Boolean
    ''' <summary>
    ''' Toggles both the communication address and port rows as one group.
    ''' </summary>
    Property CommServerVisible As Boolean
        Get
            Return commServerVisibleValue
        End Get
        Set(value As Boolean)
            commServerVisibleValue = value
            LabelCommAddr.Visible = value
            TextBoxCommPort.Visible = value
            LabelCommPort.Visible = value
            TextBoxCommAddr.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Set this and the port flag before Load, because the layout reads label visibility only once.
    ''' </summary>
    Private transMitServerIpVisibleValue As Boolean
    Property TransMitServerIpVisible As Boolean
        Get
            Return transMitServerIpVisibleValue
        End Get
        Set(value As Boolean)
            transMitServerIpVisibleValue = value
            LabelTransMitServerIP.Visible = value
            TextBoxTransMitServerIP.Visible = value
        End Set
    End Property

    Private transMitServerPortVisibleValue As Boolean
    Property TransMitServerPortVisible As Boolean
        Get
            Return transMitServerPortVisibleValue
        End Get
        Set(value As Boolean)
            transMitServerPortVisibleValue = value
            LabelTransMitServerPort.Visible = value
            TextBoxTransMitServerPort.Visible = value
        End Set
    End Property

    Private TransMitServerIplabelValue As String
    ''' <summary>
    ''' Lets the host rename the forwarding server IP row; the getter returns the stored text, not
    ''' the label's current text.
    ''' </summary>
    Property TransMitServerIpLabel As String
        Get
            Return TransMitServerIplabelValue
        End Get
        Set(value As String)
            TransMitServerIplabelValue = value
            LabelTransMitServerIP.Text = value
        End Set
    End Property

    Private TransMitServerPortLabelValue As String
    Property TransMitServerPortLabel As String
        Get
            Return TransMitServerPortLabelValue
        End Get
        Set(value As String)
            TransMitServerPortLabelValue = value
            LabelTransMitServerPort.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Same trim-and-save path as the other address boxes.
    ''' </summary>
    Private Sub TextBoxDatabaseServerAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDatabaseServerAddr.TextChanged
        Try
            AppDatabaseServerAddr = Trim(TextBoxDatabaseServerAddr.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 数据库服务器地址
    ''' </summary>
    Public Property AppDatabaseServerAddr As String
        Get
            Return AppDatabaseServerAddrValue
        End Get
        Set(value As String)
            ' As in the other string setters, the box write re-enters this setter once with the
            ' trimmed text.
            AppDatabaseServerAddrValue = value
            Try

                My.Settings.appDatabaseServerAddr = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            TextBoxDatabaseServerAddr.Text = (value)
        End Set
    End Property
    ''' <summary>
    ''' Declared after its property; it is still the field that the getter and setter use.
    ''' </summary>
    Private AppDatabaseServerAddrValue As String

    ''' <summary>
    ''' The masked box's text is converted to Integer, so partial or empty input that does not
    ''' convert is ignored and the last valid port is kept.
    ''' </summary>
    Private Sub MaskedTextBoxDatabaseServerPort_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxDatabaseServerPort.TextChanged
        Try
            AppDatabaseServerPort = Trim(MaskedTextBoxDatabaseServerPort.Text)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Input rejected by the mask also re-reads the box, so the property follows whatever text the
    ''' mask kept.
    ''' </summary>
    Private Sub MaskedTextBoxDatabaseServerPort_MaskInputRejected(sender As Object, e As MaskInputRejectedEventArgs) Handles MaskedTextBoxDatabaseServerPort.MaskInputRejected
        Try
            AppDatabaseServerPort = Trim(MaskedTextBoxDatabaseServerPort.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 数据库端口
    ''' </summary>
    Public Property AppDatabaseServerPort As Integer
        Get
            Return AppDatabaseServerPortValue
        End Get
        Set(value As Integer)
            AppDatabaseServerPortValue = value
            Try

                ' The Integer is passed to the setting as its decimal string, as with the other
                ' ports.
                My.Settings.appDatabaseServerPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' Writing the number back reformats the masked box, for example "01433" becomes
            ' "1433".
            MaskedTextBoxDatabaseServerPort.Text = (value)
        End Set
    End Property
    Private AppDatabaseServerPortValue As Integer

    ''' <summary>
    ''' Trimmed user name flows into the setter, which rewrites the box only when the trimmed text
    ''' differs.
    ''' </summary>
    Private Sub TextBoxDatabaseUsername_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDatabaseUsername.TextChanged
        Try
            APPDatabaseServerUsername = Trim(TextBoxDatabaseUsername.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 数据库用户名
    ''' </summary>
    Public Property APPDatabaseServerUsername As String
        Get
            Return AppDatabaseServerUsernameValue
        End Get
        Set(value As String)
            ' Holds the value as given, while the saved setting is trimmed.
            AppDatabaseServerUsernameValue = value
            Try

                My.Settings.appDatabaseServerUsername = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' A box that differs only by outer spaces is left as typed, so inner spaces can be entered.
            If Trim(TextBoxDatabaseUsername.Text) <> Trim(value) Then TextBoxDatabaseUsername.Text = (value)
        End Set
    End Property
    Private AppDatabaseServerUsernameValue As String

    ''' <summary>
    ''' Every keystroke saves the password to My.Settings, trimmed, in the same way as the user
    ''' name.
    ''' </summary>
    Private Sub TextBoxDatabasePass_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDatabasePass.TextChanged
        Try
            AppDatabaseServerPass = Trim(TextBoxDatabasePass.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 数据库密码
    ''' </summary>
    Public Property AppDatabaseServerPass As String
        Get
            Return AppDatabaseServerPassValue
        End Get
        Set(value As String)
            ' The field keeps the untrimmed value if a caller assigns one directly; only text
            ' typed into the box arrives already trimmed.
            AppDatabaseServerPassValue = value
            Try

                My.Settings.appDatabaseServerPass = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' A box that differs only by outer spaces is left as typed, so inner spaces can be entered.
            If Trim(TextBoxDatabasePass.Text) <> Trim(value) Then TextBoxDatabasePass.Text = (value)
        End Set
    End Property
    Private AppDatabaseServerPassValue As String

    Private Sub GroupBoxCfg_Enter(sender As Object, e As EventArgs) Handles GroupBoxCfg.Enter

    End Sub
End Class
