Public Class UserControlComm
    ''' <summary>
    ''' Raised only from SetValue, with a fresh CommCfg snapshot; the sender is whatever SetValue
    ''' was given, which is the button when the confirm click calls it.
    ''' </summary>
    Public Event valueChanged(sender As Object, e As CommCfg)
    ''' <summary>
    ''' These fields hold the current value of each text box. The TextChanged handlers keep them in
    ''' step, and the public properties read them back.
    ''' </summary>
    Private dbPassValue As String
    Private dbUsernameValue As String
    Private dbPortValue As Integer
    Private dbAddrValue As String
    Private commPortValue As Integer
    Private commAddrValue As String
    ''' <summary>
    ''' Each string box's TextChanged handler stores the trimmed text in its backing field and leaves
    ''' the box as typed. The port handlers send the text through their property, and the setter
    ''' writes the box again. That write raises TextChanged once more only when it changed the
    ''' text. The next pass produces the same string, so the cycle ends there.
    ''' </summary>
    Private Sub TextBoxDBPass_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDBPass.TextChanged
        Try
            dbPassValue = Trim(Me.TextBoxDBPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommAddr_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCommAddr.TextChanged
        Try
            commAddrValue = Trim(Me.TextBoxCommAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBAddr_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            dbAddrValue = Trim(Me.TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBUsername_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            dbUsernameValue = Trim(Me.TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Trim returns a String that is converted implicitly to the Integer property, here and for the
    ''' database port. An empty box sets the value to 0. A non-numeric box makes that conversion
    ''' throw, and the Catch shows the error message instead.
    ''' </summary>
    Private Sub TextBoxCommPort_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        ' An empty or all-blank box writes the field directly rather than the property, so the box
        ' keeps its text as typed. For example, "   " stores 0 and the box still shows the spaces.
        Try
            If Trim(Me.TextBoxCommPort.Text) = "" Then
                commPortValue = 0
            Else
                ' Example: " 502 " trims to "502" and converts to 502. The setter then writes
                ' "502" into the box, which raises TextChanged one more time, and that pass sets
                ' the same 502.
                Me.CommPort = Trim(Me.TextBoxCommPort.Text)
            End If
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBPort_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            If Trim(Me.TextBoxDBPort.Text) = "" Then
                dbPortValue = 0
            Else
                Me.DBPort = Trim(Me.TextBoxDBPort.Text)
            End If
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ButtonModi_Click(sender As System.Object, e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The two-state toggle is keyed on the exact button caption. "修改" unlocks the boxes
            ' and "确定" commits them and locks them again. Any other caption matches no case, so
            ' the click does nothing.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' The snapshot and event come before the boxes are locked, so handlers of
                    ' valueChanged see the values still showing in the unlocked boxes.
                    Call SetValue(sender)
                    SetModiState(False)

            End Select
        End With
    End Sub

    Sub SetValue(sender As Object)
        ' Copies the six current property values into a new CommCfg, so later edits to the control
        ' do not change the object that was sent. The client and remote-server members of CommCfg
        ' are not set here and keep their defaults.
        Dim tmp As New CommCfg
        tmp.CommAddr = CommAddr
        tmp.commPort = CommPort
        tmp.DBPass = DBPass
        tmp.DBPort = DBPort
        tmp.DBUsername = DBUsername
        tmp.DBAddr = DBAddr
        RaiseEvent valueChanged(sender, tmp)
    End Sub
    ''' <summary>
    ''' Enables or disables all six boxes together and leaves ButtonModi alone. A host calling this
    ''' directly can unlock the boxes without changing the button caption.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        Me.TextBoxDBPort.Enabled = state
        Me.TextBoxCommAddr.Enabled = state
        Me.TextBoxCommPort.Enabled = state
        Me.TextBoxDBAddr.Enabled = state
        Me.TextBoxDBPass.Enabled = state
        Me.TextBoxDBUsername.Enabled = state
    End Sub
    Public Property DBPass As String
        Get
            Return dbPassValue
        End Get
        Set(value As String)
            ' The field takes the value untrimmed first. If the box text then changes, TextChanged
            ' stores the trimmed form, so DBPass = " pw " leaves the field as "pw".
            dbPassValue = value
            Me.TextBoxDBPass.Text = value
        End Set
    End Property
    Public Property DBUsername As String
        Get
            Return dbUsernameValue
        End Get
        Set(value As String)
            dbUsernameValue = value
            Me.TextBoxDBUsername.Text = value
        End Set
    End Property
    Public Property DBPort As Integer
        Get
            Return dbPortValue
        End Get
        Set(value As Integer)
            dbPortValue = value
            ' The Integer converts implicitly to text, so a port of 0 shows as "0" rather than an
            ' empty box. An empty box, in turn, reads back as 0.
            Me.TextBoxDBPort.Text = value
        End Set
    End Property
    Public Property DBAddr As String
        Get
            Return dbAddrValue
        End Get
        Set(value As String)
            dbAddrValue = value
            Me.TextBoxDBAddr.Text = value
        End Set
    End Property
    Public Property CommPort As Integer
        Get
            Return commPortValue
        End Get
        Set(value As Integer)
            commPortValue = value
            Me.TextBoxCommPort.Text = value
        End Set
    End Property
    Public Property CommAddr As String
        Get
            Return commAddrValue
        End Get
        Set(value As String)
            commAddrValue = value
            Me.TextBoxCommAddr.Text = value
        End Set
    End Property

    Private Sub UserControlComm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Each assignment raises that box's TextChanged handler, which is how the backing fields
        ' get their first values; the properties are never called here. The two port settings go
        ' through the port handlers, so a non-numeric stored port shows the error message during
        ' load.
        Me.TextBoxDBAddr.Text = My.Settings.appDbAddr
        Me.TextBoxDBPass.Text = My.Settings.appDbPass
        Me.TextBoxDBPort.Text = My.Settings.appDbPort
        Me.TextBoxDBUsername.Text = My.Settings.appDbUsername
        Me.TextBoxCommAddr.Text = My.Settings.appCommAddr
        Me.TextBoxCommPort.Text = My.Settings.appCommPort
        ' Boxes start read-only; the button must be clicked to edit them.
        SetModiState(False)
    End Sub

    Private Sub UserControlComm_valueChanged(sender As Object, e As CommCfg) Handles Me.valueChanged

    End Sub
End Class
''' <summary>
''' A plain holder with a backing field behind each property and no checks or conversions.
''' UserControlComm fills only the communication and database members.
''' </summary>
Public Class CommCfg
    ''' <summary>
    ''' Nothing in UserControlComm sets these client and remote-server fields, so in a valueChanged
    ''' event they hold Nothing or 0.
    ''' </summary>
    Private clientPassValue As String
    Private clientIDValue As String


    Private remoteServerIPValue As String
    Private transmitServerTcp2Value As Integer
    Private transmitServerTcp1Value As Integer


    Private dbAddrValue As String
    Private dbUserNameValue As String
    Private dbPortValue As Integer
    Private commPortValue As Integer
    Private commAddrValue As String
    Private dbPassValue As String
    Property ClientPass As String
        Get
            Return clientPassValue
        End Get
        Set(value As String)
            clientPassValue = value
        End Set
    End Property
    Property ClientID As String
        Get
            Return clientIDValue
        End Get
        Set(value As String)
            clientIDValue = value
        End Set
    End Property
    Property RemoteServerIP As String
        Get
            Return remoteServerIPValue
        End Get
        Set(value As String)
            remoteServerIPValue = value
        End Set
    End Property
    Property TransMitserverTcp2 As Integer
        Get
            Return transmitServerTcp2Value
        End Get
        Set(value As Integer)
            transmitServerTcp2Value = value
        End Set
    End Property

    ''' <summary>
    ''' This property reads and writes transmitServerTcp1Value, as the field names stand.
    ''' </summary>
    Property RemoteServerPort As Integer
        Get
            Return transmitServerTcp1Value
        End Get
        Set(value As Integer)
            transmitServerTcp1Value = value
        End Set
    End Property
    Property DBAddr As String
        Get
            Return dbAddrValue
        End Get
        Set(value As String)
            dbAddrValue = value
        End Set
    End Property
    Property DBUsername As String
        Get
            Return dbUserNameValue
        End Get
        Set(value As String)
            dbUserNameValue = value
        End Set
    End Property
    Property DBPort As Integer
        Get
            Return dbPortValue
        End Get
        Set(value As Integer)
            dbPortValue = value
        End Set
    End Property

    ''' <summary>
    ''' UserControlComm writes this as tmp.commPort, which Visual Basic resolves to this property
    ''' because names are case-insensitive.
    ''' </summary>
    Property CommPort As Integer
        Get
            Return commPortValue
        End Get
        Set(value As Integer)
            commPortValue = value
        End Set
    End Property
    Property CommAddr As String
        Get
            Return commAddrValue
        End Get
        Set(value As String)
            commAddrValue = value
        End Set
    End Property
    Property DBPass As String
        Get
            Return dbPassValue
        End Get
        Set(value As String)
            ' Stored as given; any trimming already happened in the control's text handler.
            dbPassValue = value

        End Set
    End Property

End Class
