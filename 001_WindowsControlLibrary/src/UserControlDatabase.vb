''' <summary>
''' Edits four database connection settings in text boxes and hands them to listeners as a dbCfg
''' through the valueChanged event. On load the boxes are filled from the application settings and
''' locked. Each box's TextChanged handler copies its trimmed text into a private backing field,
''' while the public properties write both the field and the box. The button is a two-state toggle:
''' the first press unlocks the boxes, and the second locks them and calls SetValue, which packs the
''' current values into a new dbCfg and raises the event.
''' </summary>
Public Class UserControlDatabase

    Public Event valueChanged(sender As Object, e As dbCfg)
    ''' <summary>
    ''' The trimmed text is kept in the backing field only; the box keeps what was typed, so
    ''' spaces inside the password can be entered.
    ''' </summary>
    Private Sub TextBoxDBPass_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBPass.TextChanged
        Try
            dbPassValue = Trim(TextBoxDBPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            ' Unlike the other boxes, the address goes through the DBAddr property, so the box is
            ' rewritten with the trimmed text; that raises TextChanged once more, and the second
            ' pass finds nothing to trim.
            DBAddr = Trim(TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBUsername_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            dbUsernameValue = Trim(TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            ' The text is parsed into the backing field without rewriting the box; an empty or
            ' non-numeric box gives 0 instead of an error box while typing.
            Integer.TryParse(Trim(TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ButtonModi_Click(sender As Object, e As EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The toggle state is the button caption itself, so a caption matching neither case
            ' makes the click do nothing.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' The button, not the control, becomes the event's sender.
                    SetValue(sender)
                    SetModiState(False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads through the properties, so listeners get the trimmed values the handlers stored; a
    ''' fresh dbCfg per call keeps a listener's copy unchanged by later edits.
    ''' </summary>
    Public Sub SetValue(sender As Object)
        Dim cfg As New dbCfg
        cfg.DBPass = DBPass
        cfg.DBPort = DBPort
        cfg.DBUsername = DBUsername
        cfg.DBAddr = DBAddr

        RaiseEvent valueChanged(sender, cfg)
    End Sub

    Public Sub SetModiState(state As Boolean)
        TextBoxDBPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxDBPass.Enabled = state
        TextBoxDBUsername.Enabled = state
    End Sub

    Public Property DBPass As String
        Get
            Return dbPassValue
        End Get
        Set(value As String)
            dbPassValue = value
            ' Setting the box raises TextChanged, which stores the trimmed text back into the
            ' field, so DBPass = " x " ends with the field holding "x".
            TextBoxDBPass.Text = value
        End Set
    End Property

    Public Property DBUsername As String
        Get
            Return dbUsernameValue
        End Get
        Set(value As String)
            dbUsernameValue = value
            TextBoxDBUsername.Text = value
        End Set
    End Property

    Public Property DBPort As Integer
        Get
            Return dbPortValue
        End Get
        Set(value As Integer)
            dbPortValue = value
            ' The port handler parses this text back into the field, e.g. 3306 becomes "3306" and
            ' then 3306 again.
            TextBoxDBPort.Text = CStr(value)
        End Set
    End Property

    Public Property DBAddr As String
        Get
            Return dbAddrValue
        End Get
        Set(value As String)
            dbAddrValue = value
            TextBoxDBAddr.Text = value
        End Set
    End Property

    ''' <summary>
    ''' These stay Nothing, or 0 for the port, until text reaches the boxes and their handlers run.
    ''' </summary>
    Dim dbPassValue As String
    Dim dbUsernameValue As String
    Dim dbPortValue As Integer
    Dim dbAddrValue As String

    ''' <summary>
    ''' Filling the boxes directly lets the TextChanged handlers set the backing fields; the boxes
    ''' are then locked until the button is pressed.
    ''' </summary>
    Private Sub UserControlComm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxDBAddr.Text = My.Settings.appDbAddr
        TextBoxDBPass.Text = My.Settings.appDbPass
        TextBoxDBPort.Text = CStr(My.Settings.appDbPort)
        TextBoxDBUsername.Text = My.Settings.appDbUsername
        SetModiState(False)
    End Sub

    Private Sub UserControlComm_valueChanged(sender As Object, e As dbCfg) Handles Me.valueChanged

    End Sub
End Class

''' <summary>
''' Carrier for the four values sent with valueChanged; its strings start as Nothing and its port as
''' 0 until SetValue fills them.
''' </summary>
Public Class dbCfg

    Public Property DBAddr As String
        Get
            Return dbAddrValue
        End Get
        Set(value As String)
            dbAddrValue = value
        End Set
    End Property

    Public Property DBUsername As String
        Get
            Return dbUserNameValue
        End Get
        Set(value As String)
            dbUserNameValue = value
        End Set
    End Property

    Public Property DBPort As Integer
        Get
            Return dbPortValue
        End Get
        Set(value As Integer)
            dbPortValue = value
        End Set
    End Property

    Public Property DBPass As String
        Get
            Return dbPassValue
        End Get
        Set(value As String)
            dbPassValue = value
        End Set
    End Property

    Dim dbAddrValue As String
    Dim dbUserNameValue As String
    Dim dbPortValue As Integer
    Dim dbPassValue As String
End Class
