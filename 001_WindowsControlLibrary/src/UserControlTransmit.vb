' A Windows Forms user control for editing connection settings: the communication server's address
' and port, the database's address, port, user name and password, and the forwarding server's IP,
' two TCP ports, client ID and client password. On load, the boxes are filled from My.Settings.
' Each assignment raises that box's TextChanged handler, which copies the trimmed text or the
' parsed number into a backing field, and then every box is locked. The button first unlocks the
' boxes. Its next click packs the fields into a CommCfgFuJian, raises valueChanged and locks the
' boxes again. Each property setter writes both its field and its box, so setting a property from
' outside also updates the display.
Imports NetLibrary

Public Class UserControlTransmit

    ''' <summary>
    ''' Carries a new CommCfgFuJian snapshot built by SetValue, so it fires on the confirm click and
    ''' on any outside call to SetValue.
    ''' </summary>
    Public Event valueChanged(ByVal sender As Object, ByVal e As CommCfgFuJian)

    Public Sub New()


        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Delegates straight to CommonDll.ModulePublic.MD5_Calc and keeps no state of its own.
    ''' </summary>
    Public Function Md5(ByVal s As String) As String
        Return CommonDll.ModulePublic.MD5_Calc(s)
    End Function

    ''' <summary>
    ''' Most TextChanged handlers store the trimmed text through their property; the password and
    ''' port handlers set the backing field only. The setter writes it
    ''' back to the box, so leading and trailing spaces disappear as they are typed ("db1 " becomes
    ''' "db1"). The TextChanged this triggers finds nothing to trim and stops.
    ''' </summary>
    Private Sub TextBoxDBPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDBPass.TextChanged
        Try
            dbPassValue = Trim(TextBoxDBPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommAddr.TextChanged
        Try
            CommAddr = Trim(TextBoxCommAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            DBAddr = Trim(TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            ' The user name goes into the field without passing through the property, so the box
            ' is not rewritten. Typing " sa " leaves " sa " on screen while DBUsername returns
            ' "sa".
            dbUsernameValue = Trim(TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            ' The trimmed text is parsed into the backing field without rewriting the box. An empty
            ' or non-numeric box gives 0. The "99999"
            ' mask limits input to five digits.
            Integer.TryParse(Trim(TextBoxCommPort.Text), commPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            ' Integer.TryParse writes 0 into dbPortValue when it fails, so clearing the box or
            ' typing "abc" makes DBPort 0 rather than keeping the last good port.
            Integer.TryParse(Trim(TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ButtonModi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The edit state is kept only in the button caption: "修改" (modify) unlocks the boxes
            ' and "确定" (confirm) commits. A caption matching neither case does nothing, so
            ' changing either caption stops the toggle from working.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' The event is raised while the boxes are still unlocked and before the
                    ' caption change is visible. The fields were already updated on each
                    ' keystroke, so the last edit is included, and sender is the button.
                    SetValue(sender)
                    SetModiState(False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads the backing fields through the getters rather than the boxes, so the snapshot holds
    ''' trimmed or parsed values. A new object is built on each call, so subscribers never share an
    ''' instance with a later call.
    ''' </summary>
    Public Sub SetValue(ByVal sender As Object)
        Dim temp As New CommCfgFuJian
        temp.CommAddr = CommAddr
        temp.CommPort = CommPort
        temp.DBPass = DBPass
        temp.DBPort = DBPort
        temp.DBUsername = DBUsername
        temp.DBAddr = DBAddr
        temp.TransmitServerIP = TransmitserverIP
        temp.transmitServerTcp1 = TransmitServerTcp1
        temp.TransMitserverTcp2 = TransmitserverTcp2
        temp.ClientID = ClientID
        temp.ClientPass = ClientPass
        RaiseEvent valueChanged(sender, temp)
    End Sub

    ''' <summary>
    ''' Toggles all eleven input boxes together. The group box and ButtonModi stay enabled, so the
    ''' button can always switch the state back.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        TextBoxDBPort.Enabled = state
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxDBPass.Enabled = state
        TextBoxDBUsername.Enabled = state
        TextBoxTransmitServerIP.Enabled = state
        MaskedTextBoxTransmitServerTCP1.Enabled = state
        MaskedTextBoxTransmitServerTCP2.Enabled = state
        TextBoxClientID.Enabled = state
        TextBoxClientPass.Enabled = state
    End Sub

    ''' <summary>
    ''' Like the other backing fields, it stays Nothing (or 0 for the ports) until Load fills its
    ''' box or its setter is called.
    ''' </summary>
    Private clientPassValue As String
    Public Property ClientPass() As String
        Get
            ClientPass = clientPassValue
        End Get

        Set(ByVal value As String)
            clientPassValue = value
            ' Writing the box raises TextClientPass's TextChanged, which stores the trimmed text
            ' back into the field. Setting " k1 " therefore shows " k1 " but ClientPass then
            ' returns "k1".
            TextBoxClientPass.Text = value
        End Set
    End Property

    Private clientIDValue As String
    Public Property ClientID() As String
        Get
            ClientID = clientIDValue
        End Get

        Set(ByVal value As String)
            clientIDValue = value
            TextBoxClientID.Text = value
        End Set
    End Property

    Private transmitserverIPValue As String
    Public Property TransmitserverIP() As String
        Get
            TransmitserverIP = transmitserverIPValue
        End Get

        Set(ByVal value As String)
            transmitserverIPValue = value
            TextBoxTransmitServerIP.Text = value
        End Set
    End Property

    Private transmitserverTcp2Value As Integer
    Public Property TransmitserverTcp2() As Integer
        Get
            TransmitserverTcp2 = transmitserverTcp2Value
        End Get

        Set(ByVal value As Integer)
            transmitserverTcp2Value = value
            ' The Integer is converted to text implicitly, so 8080 becomes "8080". The masked
            ' box's TextChanged then parses it back into the same field.
            MaskedTextBoxTransmitServerTCP2.Text = value
        End Set
    End Property


    Private transmitServerTcp1Value As Integer
    Public Property TransmitServerTcp1() As Integer
        Get
            TransmitServerTcp1 = transmitServerTcp1Value
        End Get

        Set(ByVal value As Integer)
            transmitServerTcp1Value = value
            MaskedTextBoxTransmitServerTCP1.Text = value
        End Set
    End Property

    Private dbPassValue As String
    Public Property DBPass() As String
        Get
            DBPass = dbPassValue
        End Get

        Set(ByVal value As String)
            dbPassValue = value
            TextBoxDBPass.Text = value
        End Set
    End Property

    Private dbUsernameValue As String
    Public Property DBUsername() As String
        Get
            DBUsername = dbUsernameValue
        End Get

        Set(ByVal value As String)
            dbUsernameValue = value
            TextBoxDBUsername.Text = value
        End Set
    End Property

    Private dbPortValue As Integer
    Public Property DBPort() As Integer
        Get
            DBPort = dbPortValue
        End Get

        Set(ByVal value As Integer)
            dbPortValue = value
            TextBoxDBPort.Text = value
        End Set
    End Property

    Private dbAddrValue As String
    Public Property DBAddr() As String
        Get
            DBAddr = dbAddrValue
        End Get

        Set(ByVal value As String)
            dbAddrValue = value
            TextBoxDBAddr.Text = value
        End Set
    End Property

    Private commPortValue As Integer
    Public Property CommPort() As Integer
        Get
            CommPort = commPortValue
        End Get

        Set(ByVal value As Integer)
            commPortValue = value
            TextBoxCommPort.Text = value
        End Set
    End Property

    Private commAddrValue As String
    Public Property CommAddr() As String
        Get
            CommAddr = commAddrValue
        End Get

        Set(ByVal value As String)
            commAddrValue = value
            TextBoxCommAddr.Text = value
        End Set
    End Property


    ''' <summary>
    ''' The settings go into the boxes, not the properties. Each fill therefore reaches the fields
    ''' only through the TextChanged handlers, which must stay attached for the fields to load. The
    ''' boxes are locked last so the user starts in view mode.
    ''' </summary>
    Private Sub UserControlComm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxDBAddr.Text = My.Settings.appDbAddr
        TextBoxDBPass.Text = My.Settings.appDbPass
        TextBoxDBPort.Text = My.Settings.appDbPort
        TextBoxDBUsername.Text = My.Settings.appDbUsername

        TextBoxCommAddr.Text = My.Settings.appCommAddr
        TextBoxCommPort.Text = My.Settings.appCommPort

        TextBoxTransmitServerIP.Text = My.Settings.appTransMitServerIP
        MaskedTextBoxTransmitServerTCP1.Text = My.Settings.appTransMitServerPort
        MaskedTextBoxTransmitServerTCP2.Text = My.Settings.appTransMitServerPort2
        TextBoxClientPass.Text = My.Settings.appClientPass
        TextBoxClientID.Text = My.Settings.appClientID

        SetModiState(False)
    End Sub

    Private Sub TextBoxTransmitServerIP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTransmitServerIP.TextChanged
        Try
            TransmitserverIP = Trim(TextBoxTransmitServerIP.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MaskedTextBoxTransmitServerTCP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTransmitServerTCP1.TextChanged
        Try
            ' Parsed into the field without going through the property, so the masked box is never
            ' rewritten while typing. Text that does not parse, such as an empty box, gives 0.
            Integer.TryParse(Trim(MaskedTextBoxTransmitServerTCP1.Text), transmitServerTcp1Value)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MaskedTextBoxTransmitServerTCP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTransmitServerTCP2.TextChanged
        Try
            Integer.TryParse(Trim(MaskedTextBoxTransmitServerTCP2.Text), transmitserverTcp2Value)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxClientID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxClientID.TextChanged
        Try
            ' This one goes through the property, so the setter writes the trimmed ID back into
            ' the box as it is typed.
            ClientID = Trim(TextBoxClientID.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxClientPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxClientPass.TextChanged
        Try
            ' Only the field is set, so spaces stay visible in the box while ClientPass and the
            ' snapshot get the trimmed value.
            clientPassValue = Trim(TextBoxClientPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The control handles its own event with an empty body. Outside subscribers to valueChanged
    ''' still receive every raise.
    ''' </summary>
    Private Sub UserControlTransmit_valueChanged(ByVal sender As Object, ByVal e As CommCfgFuJian) Handles Me.valueChanged

    End Sub

    Private HeaderTextValue As String
    ''' <summary>
    ''' 标题 用于显示正在配置通讯服务器或数据库或转发服务器及工作站
    ''' </summary>
    Property HeaderText() As String
        Set(ByVal value As String)
            HeaderTextValue = value
            GroupBoxMain.Text = value
        End Set
        Get
            HeaderText = HeaderTextValue
        End Get
    End Property
End Class
