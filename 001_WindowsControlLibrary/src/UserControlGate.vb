''' <summary>
''' 网关PC机配置
''' </summary>
Public Class UserControlGate

    ''' <summary>
    ''' Raised by SetValue with a GateCfg built from the current text boxes. It fires only when
    ''' every numeric field converts, so handlers receive a fully filled object.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As GateCfg)
    ''' <summary>
    ''' Carries the conversion exception's message when the confirm click cannot turn a port field
    ''' into an Integer.
    ''' </summary>
    Public Event ValueChangedError(ByVal sender As Object, ByVal e As String)

    Public Property AppCommAddr() As String
        Get
            Return Me.TextBoxCommAddr.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxCommAddr.Text = value
        End Set
    End Property

    Public Property LabelTextAppCommAddr() As String
        Get
            Return LabelCommAddr.Text
        End Get
        Set(ByVal value As String)
            LabelCommAddr.Text = value
        End Set
    End Property

    Public Property AppCommPort() As Integer
        Get
            ' The Text string is implicitly converted to Integer. "abc" or an empty box throws
            ' InvalidCastException, and "99999999999" throws OverflowException. ButtonModi_Click
            ' catches both.
            Return Me.TextBoxCommPort.Text
        End Get
        Set(ByVal value As Integer)
            ' The setter stores the integer's string form, so 8080 shows as "8080".
            Me.TextBoxCommPort.Text = value
        End Set
    End Property

    Public Property LabelAppCommPort() As String
        Get
            Return LabelCommPort.Text
        End Get
        Set(ByVal value As String)
            LabelCommPort.Text = value
        End Set
    End Property

    Public Property AppLocalListenPort() As Integer
        Get
            ' This uses the same implicit String-to-Integer conversion as AppCommPort, with the
            ' same exceptions on bad text.
            Return Me.TextBoxLocalPort.Text
        End Get
        Set(ByVal value As Integer)
            Me.TextBoxLocalPort.Text = value
        End Set
    End Property

    Public Property LabelAppLocalListenPort() As String
        Get
            Return LabelLocalPort.Text
        End Get
        Set(ByVal value As String)
            LabelLocalPort.Text = value
        End Set
    End Property

    Public Property AppDbAddr() As String
        Get
            Return Me.TextBoxDBAddr.Text
        End Get
        Set(ByVal value As String)
            TextBoxDBAddr.Text = value
        End Set
    End Property

    Public Property AppTransMitServerIP() As String
        Get
            Return Me.TextBoxTransMitServerIP.Text
        End Get
        Set(ByVal value As String)
            TextBoxTransMitServerIP.Text = value
        End Set
    End Property

    Public Property AppTransMitServerPort() As Integer
        Get
            ' This also relies on implicit conversion, so a hidden but non-numeric transmit port
            ' box still makes SetValue fail.
            Return Me.TextBoxTransMitServerPort.Text
        End Get
        Set(ByVal value As Integer)
            TextBoxTransMitServerPort.Text = value
        End Set
    End Property

    Public Property LabelAppTransMitServerIP() As String
        Get
            Return LabelTransMitServerIP.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerIP.Text = value
        End Set
    End Property

    Public Property LabelAppTransMitServerPort() As String
        Get
            Return LabelTransMitServerPort.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerPort.Text = value
        End Set
    End Property

    Private Sub ButtonModi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonModi.Click

        ' The button caption doubles as the edit state. "修改" switches to editing, and "确定" commits
        ' the values and switches back.
        Select Case Me.ButtonModi.Text
            Case "修改"
                Me.ButtonModi.Text = "确定"
                SetModiState(True)

            Case "确定"
                Try
                    ' If a conversion fails here, no ValueChanged is raised. The caption stays
                    ' "确定" and the boxes stay enabled, so the user can correct the input and click
                    ' again.
                    SetValue(sender)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    ' Only cast and overflow failures are reported through the event. Any other
                    ' exception leaves this handler uncaught.
                    RaiseEvent ValueChangedError(sender, ex.Message)
                    Return
                End Try
                Me.ButtonModi.Text = "修改"
                SetModiState(False)
        End Select
    End Sub

    ''' <summary>
    ''' This enables or disables all ten text boxes together, including the four database fields. It
    ''' does not touch the button caption, so a caller using it directly must keep the two in step.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxLocalPort.Enabled = state
        TextBoxTransMitServerIP.Enabled = state
        TextBoxTransMitServerPort.Enabled = state
        TextBoxDatabasePort.Enabled = state
        TextBoxDatabasePwd.Enabled = state
        TextBoxDatabaseUsername.Enabled = state
        TextBoxDatabaseAddr.Enabled = state
    End Sub

    Private Sub UserControlGate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The control starts read-only, matching the initial "修改" caption that the click handler
        ' expects.
        SetModiState(False)
    End Sub

    ''' <summary>
    ''' Each numeric property is read in turn. An exception from any of them stops the method before
    ''' the event, leaving the partly filled GateCfg discarded. When called from outside the click
    ''' handler, those exceptions reach the caller.
    ''' </summary>
    Public Sub SetValue(ByVal sender As Object)
        Dim GateCfg As GateCfg = New GateCfg()
        GateCfg.appCommAddr = Me.AppCommAddr
        GateCfg.AppCommPort = Me.AppCommPort
        GateCfg.AppDbValue = Me.AppDbAddr
        GateCfg.appLocalListenPort = Me.AppLocalListenPort
        GateCfg.AppTransMitServerIP = Me.AppTransMitServerIP
        GateCfg.AppTransMitServerPort = Me.AppTransMitServerPort
        GateCfg.AppDatabasePort = Me.AppDatabasePort
        GateCfg.AppDatabasePwd = Me.AppDatabasePwd
        GateCfg.AppDatabaseUsername = Me.AppDatabaseUsername
        GateCfg.AppDatabaseAddr = Me.AppDatabaseAddr
        RaiseEvent ValueChanged(sender, GateCfg)
    End Sub

    ''' <summary>
    ''' This handler is empty, so the control does no processing of its own when it raises
    ''' ValueChanged.
    ''' </summary>
    Private Sub UserControlGate_ValueChanged(ByVal sender As Object, ByVal e As GateCfg) Handles Me.ValueChanged

    End Sub

    ''' <summary>
    ''' The getter reports only the label's visibility, while the setter hides or shows both the
    ''' label and its text box.
    ''' </summary>
    Public Property TransMitServerIpVisible() As Boolean
        Get
            Return LabelTransMitServerIP.Visible
        End Get
        Set(ByVal value As Boolean)
            LabelTransMitServerIP.Visible = value
            TextBoxTransMitServerIP.Visible = value
        End Set
    End Property

    Public Property TransMitServerPortVisible() As Boolean
        Get
            Return LabelTransMitServerPort.Visible
        End Get
        Set(ByVal value As Boolean)
            LabelTransMitServerPort.Visible = value
            TextBoxTransMitServerPort.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' This reads and writes the same label as LabelAppTransMitServerIP, so setting either one
    ''' changes both.
    ''' </summary>
    Public Property TransMitServerIpLabel() As String
        Get
            Return LabelTransMitServerIP.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerIP.Text = value
        End Set
    End Property


    ''' <summary>
    ''' This shares LabelTransMitServerPort with LabelAppTransMitServerPort.
    ''' </summary>
    Public Property TransMitServerPortLabel() As String
        Get
            Return LabelTransMitServerPort.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerPort.Text = value
        End Set
    End Property

    Public Property AppDatabasePort() As Integer
        Get
            ' Like the other port properties, this converts Text implicitly and can throw during
            ' SetValue.
            Return Me.TextBoxDatabasePort.Text
        End Get
        Set(ByVal value As Integer)
            Me.TextBoxDatabasePort.Text = value
        End Set
    End Property

    Public Property AppDatabasePwd() As String
        Get
            Return Me.TextBoxDatabasePwd.Text
        End Get
        Set(ByVal value As String)
            ' The value is passed unchanged into GateCfg.AppDatabasePwd when confirming.
            Me.TextBoxDatabasePwd.Text = value
        End Set
    End Property

    Public Property AppDatabaseUsername() As String
        Get
            Return Me.TextBoxDatabaseUsername.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxDatabaseUsername.Text = value
        End Set
    End Property

    Public Property AppDatabaseAddr() As String
        Get
            Return Me.TextBoxDatabaseAddr.Text
        End Get
        Set(ByVal value As String)
            Me.TextBoxDatabaseAddr.Text = value
        End Set
    End Property
End Class
