' Edits one set of connection settings (communication, database, remote and local server, client
' credentials and a connection code) and hands them out as a CommCfgHeNan. Each setting sits in a
' private backing field paired with an input box. Property setters write both the field and the
' box, while each box's TextChanged handler copies its trimmed text back into the field, parsing
' numbers with Integer.TryParse. On load the boxes are filled from My.Settings, which fills the
' fields through those handlers, and then the boxes are locked. The modify button unlocks them;
' pressing it again snapshots the fields, raises valueChanged and relocks.
Imports NetLibrary
Public Class UserControlTransmitHeNan

    '定义一个委托
    Public Delegate Sub valueChangedEventHandler(ByVal sender As System.Object, ByVal e As CommCfgHeNan)
    '事件定义
    Public Event valueChanged As valueChangedEventHandler

    ''' <summary>
    ''' Passes the string straight to MD5_Calc and returns its result unchanged, with no trimming or
    ''' null check here.
    ''' </summary>
    Function Md5(ByVal s As String) As String
        Return MD5_Calc(s)
    End Function

    Private Sub TextBoxDBPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBPass.TextChanged
        Try
            ' Only the backing field takes the trimmed text; the box is not rewritten while
            ' typing, so spaces inside the password can be entered.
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

    ''' <summary>
    ''' Same route as the communication address: through DBAddr, so the box is rewritten with its
    ''' trimmed text.
    ''' </summary>
    Private Sub TextBoxDBAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            DBAddr = Trim(TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the field directly, as the password handler does, so the box keeps any surrounding
    ''' spaces while the field holds the trimmed name.
    ''' </summary>
    Private Sub TextBoxDBUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            dbUsernameValue = Trim(TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)

        End Try

    End Sub

    Private Sub TextBoxCommPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            ' The text is parsed into the backing field without rewriting the box; an empty or
            ' blank port box gives 0 instead of an error box. The five-digit mask lets any value
            ' from 0 to 99999 through.
            Integer.TryParse(Trim(TextBoxCommPort.Text), commPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)

        End Try

    End Sub


    ''' <summary>
    ''' TryParse sets its output to 0 when parsing fails, so text such as "abc" replaces the
    ''' previous dbPortValue with 0 rather than keeping it.
    ''' </summary>
    Private Sub TextBoxDBPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBPort.TextChanged

        Try
            Integer.TryParse(Trim(TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' The caption doubles as the mode flag: "修改" means locked and "确定" means editing. The first
    ''' click unlocks the boxes; the second publishes the current values before relocking. A click
    ''' while the caption holds any other text does nothing.
    ''' </summary>
    Private Sub ButtonModi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' Called from the click handler, sender is ButtonModi, so subscribers receive
                    ' the button as the event's sender.
                    SetValue(sender)
                    SetModiState(False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads each value through the property getters, which return the backing fields rather than
    ''' the boxes, so what is sent is whatever the TextChanged handlers last stored. A fresh
    ''' CommCfgHeNan is built on every call, and this method never changes one sent earlier.
    ''' </summary>
    Sub SetValue(ByVal sender As Object)
        Dim s As New CommCfgHeNan
        s.CommAddr = CommAddr
        s.CommPort = CommPort
        s.DBPass = DBPass
        s.DBPort = DBPort
        s.DBUsername = DBUsername
        s.DBAddr = DBAddr
        s.RemoteServerIP = RemoteserverIP
        s.RemoteServerPort = RemoteServerPort
        s.localServerPort = LocalServerPort
        s.ConnCode = ConnCode
        s.ClientID = ClientID
        s.ClientPass = ClientPass
        RaiseEvent valueChanged(sender, s)
    End Sub

    ''' <summary>
    ''' Switches all twelve editable boxes together; ButtonModi is left out so it can always switch
    ''' the mode back.
    ''' </summary>
    Sub SetModiState(ByVal state As Boolean)
        TextBoxDBPort.Enabled = state
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxDBPass.Enabled = state
        TextBoxDBUsername.Enabled = state
        TextBoxRemoteServerIP.Enabled = state
        MaskedTextBoxRemoteServerTCP1.Enabled = state
        MaskedTextBoxLocalServerPort.Enabled = state
        TextBoxClientID.Enabled = state
        TextBoxClientPass.Enabled = state
        MaskedTextBoxConnCode.Enabled = state
    End Sub
    Private connCodeValue As Int32
    Public Property ConnCode() As Int32
        Get
            Return connCodeValue
        End Get
        Set(ByVal value As Int32)
            connCodeValue = value
            ' Assigning an Int32 to Text converts it to its decimal string, e.g. 12345678 becomes
            ' "12345678", which the TextChanged handler then parses back into the same field.
            MaskedTextBoxConnCode.Text = value
        End Set
    End Property

    Private clientPassValue As String
    Public Property ClientPass() As String
        Get
            Return clientPassValue
        End Get
        Set(ByVal value As String)
            clientPassValue = value
            TextBoxClientPass.Text = value
        End Set
    End Property

    Private clientIDValue As String
    Public Property ClientID() As String
        Get
            Return clientIDValue
        End Get
        Set(ByVal value As String)
            clientIDValue = value
            TextBoxClientID.Text = value
        End Set
    End Property

    Private remoteServerIPValue As String
    Public Property RemoteserverIP() As String
        Get
            Return remoteServerIPValue
        End Get
        Set(ByVal value As String)
            remoteServerIPValue = value
            TextBoxRemoteServerIP.Text = value
        End Set
    End Property

    Private localServerPortValue As Int32
    Public Property LocalServerPort() As Int32
        Get
            Return localServerPortValue
        End Get
        Set(ByVal value As Int32)
            localServerPortValue = value
            MaskedTextBoxLocalServerPort.Text = value
        End Set
    End Property

    Private RemoteServerPortValue As Int32
    Public Property RemoteServerPort() As Int32
        Get
            Return RemoteServerPortValue
        End Get
        Set(ByVal value As Int32)
            RemoteServerPortValue = value
            MaskedTextBoxRemoteServerTCP1.Text = value
        End Set
    End Property

    Private dbPassValue As String
    ''' <summary>
    ''' Setting this writes the raw value to the field and then to the box. When that changes the
    ''' box text, the TextChanged handler overwrites the field with the trimmed text, so DBPass = "
    ''' pw " reads back as "pw".
    ''' </summary>
    Public Property DBPass() As String
        Get
            Return dbPassValue
        End Get
        Set(ByVal value As String)
            dbPassValue = value
            TextBoxDBPass.Text = value
        End Set
    End Property

    Private dbUsernameValue As String
    Public Property DBUsername() As String
        Get
            Return dbUsernameValue
        End Get
        Set(ByVal value As String)
            dbUsernameValue = value
            TextBoxDBUsername.Text = value
        End Set
    End Property

    Private dbPortValue As Int32
    Public Property DBPort() As Int32
        Get
            Return dbPortValue
        End Get
        Set(ByVal value As Int32)
            dbPortValue = value
            TextBoxDBPort.Text = value
        End Set
    End Property

    Private dbAddrValue As String
    Public Property DBAddr() As String
        Get
            Return dbAddrValue
        End Get
        Set(ByVal value As String)
            dbAddrValue = value
            TextBoxDBAddr.Text = value
        End Set
    End Property

    Private commPortValue As Int32
    Public Property CommPort() As Int32
        Get
            Return commPortValue
        End Get
        Set(ByVal value As Int32)
            commPortValue = value
            TextBoxCommPort.Text = value
        End Set
    End Property

    Private commAddrValue As String
    Public Property CommAddr() As String
        Get
            Return commAddrValue
        End Get
        Set(ByVal value As String)
            commAddrValue = value
            TextBoxCommAddr.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Filling the boxes is what loads the fields: each Text assignment raises that box's
    ''' TextChanged handler, which stores the trimmed or parsed value. The property setters are not
    ''' used here.
    ''' </summary>
    Private Sub UserControlComm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxDBAddr.Text = My.Settings.appDbAddr
        TextBoxDBPass.Text = My.Settings.appDbPass
        TextBoxDBPort.Text = My.Settings.appDbPort
        TextBoxDBUsername.Text = My.Settings.appDbUsername

        TextBoxCommAddr.Text = My.Settings.appCommAddr
        TextBoxCommPort.Text = My.Settings.appCommPort

        TextBoxRemoteServerIP.Text = My.Settings.appRemoteServerIP
        MaskedTextBoxRemoteServerTCP1.Text = My.Settings.appRemoteServerPort
        MaskedTextBoxLocalServerPort.Text = My.Settings.appLocalServerPort

        ' Settings keys do not match the property names one to one: the client password comes from
        ' appLocalUserPwd, the client ID from appLocalUserId and the connection code from
        ' appConnectCode.
        TextBoxClientPass.Text = My.Settings.appLocalUserPwd
        TextBoxClientID.Text = My.Settings.appLocalUserId

        MaskedTextBoxConnCode.Text = My.Settings.appConnectCode
        ' Locking comes last, so the loaded values are already in the fields while the boxes stay
        ' disabled until the modify button is pressed.
        SetModiState(False)


    End Sub

    ''' <summary>
    ''' Routed through RemoteserverIP, so as with the other addresses the box is rewritten with its
    ''' trimmed text.
    ''' </summary>
    Private Sub TextBoxTransmitServerIP_TextChanged(sender As Object, e As EventArgs) Handles TextBoxRemoteServerIP.TextChanged
        Try
            RemoteserverIP = Trim(TextBoxRemoteServerIP.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes RemoteServerPortValue directly instead of going through the property, so the masked
    ''' box is never rewritten while typing. Text that will not parse leaves the port at 0.
    ''' </summary>
    Private Sub MaskedTextBoxTransmitServerTCP1_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxRemoteServerTCP1.TextChanged
        Try
            Integer.TryParse(Trim(MaskedTextBoxRemoteServerTCP1.Text), RemoteServerPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the remote port: the local port field is parsed in place, and unparsable text gives
    ''' 0.
    ''' </summary>
    Private Sub MaskedTextBoxTransmitServerTCP2_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxLocalServerPort.TextChanged
        Try
            Integer.TryParse(Trim(MaskedTextBoxLocalServerPort.Text), localServerPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' ClientID goes through its property and so trims the box itself, unlike the client password
    ''' handler below.
    ''' </summary>
    Private Sub TextBoxClientID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxClientID.TextChanged
        Try
            ClientID = Trim(TextBoxClientID.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Only the field is trimmed; the box keeps the password exactly as typed, matching the
    ''' database password handler.
    ''' </summary>
    Private Sub TextBoxClientPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxClientPass.TextChanged
        Try
            clientPassValue = Trim(TextBoxClientPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MaskedTextBoxConnCode_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxConnCode.TextChanged
        Try
            ' The eight-digit mask caps the code at 99999999, well inside Int32's 2147483647. An
            ' empty box gives 0, as with the ports.
            Integer.TryParse(Trim(MaskedTextBoxConnCode.Text), connCodeValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub UserControlTransmitHeNan_valueChanged(sender As Object, e As CommCfgHeNan) Handles Me.valueChanged

    End Sub
End Class
