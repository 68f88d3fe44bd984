''' <summary>
''' Lets a user view and edit a listen port and two IP/port pairs, then hands the saved values to
''' the host through an event. The button's caption is the only mode state: on load the inputs are
''' locked; a click while it reads "修改" unlocks them, and a click while it reads "保存" checks the
''' three port boxes, relocks them, packs all five values into a StruGateConverterValue and raises
''' UserSaved. The remaining properties read or write the boxes and labels directly so a host can
''' fill and caption the control.
''' </summary>
Public Class UserControlGateConverter
    Public Event UserSaved(ByVal sender As Object, ByVal sv As StruGateConverterValue)
    Private Sub ButtonModify_Click(sender As Object, e As EventArgs) Handles ButtonModify.Click
        Select Case ButtonModify.Text
            Case "修改"
                SetEnableState(True)
                ButtonModify.Text = "保存"
            Case "保存"
                Dim p As Integer
                ' Each port box must parse as an Integer, or the click does nothing: the control
                ' stays in edit mode and no event is raised. This guards the port getters below,
                ' whose text-to-Integer conversion would throw on non-numeric text; p only
                ' receives the discarded parse results.
                If Not (Integer.TryParse(MaskedTextBoxListenPort.Text, p) AndAlso Integer.TryParse(MaskedTextBoxTmTransPort.Text, p) AndAlso Integer.TryParse(MaskedTextBoxTransPort.Text, p)) Then Exit Sub
                SetEnableState(False)
                ButtonModify.Text = "修改"
                Dim sv As StruGateConverterValue
                sv.listenPort = ListenPort
                sv.tmTransIP = TMTransIp
                sv.tmTransPort = TmTransPort
                sv.transIP = TransIP
                sv.transPort = TransPort
                ' sender here is the button, not this control, so handlers get the button as their
                ' sender.
                RaiseEvent UserSaved(sender, sv)
        End Select
    End Sub
    ''' <summary>
    ''' Only the five input boxes are switched; the labels and the button stay enabled so the mode
    ''' can always be toggled.
    ''' </summary>
    Sub SetEnableState(ByVal s As Boolean)
        MaskedTextBoxListenPort.Enabled = s
        TextBoxTMTransIp.Enabled = s
        TextBoxTransIp.Enabled = s

        MaskedTextBoxTmTransPort.Enabled = s
        MaskedTextBoxTransPort.Enabled = s
    End Sub
    Public Property GroupBoxLabel() As String
        Get
            Return GroupBox1.Text
        End Get
        Set(ByVal value As String)
            GroupBox1.Text = value
        End Set
    End Property
    Public Property TransPort() As Integer
        Get
            ' The box text is converted implicitly to Integer, so empty or non-numeric text throws
            ' here; the setter writes the number's text form.
            Return MaskedTextBoxTransPort.Text
        End Get
        Set(ByVal value As Integer)
            MaskedTextBoxTransPort.Text = value
        End Set
    End Property
    Public Property TransPortLabel() As String
        Get
            Return LabelTransPort.Text
        End Get
        Set(ByVal value As String)
            LabelTransPort.Text = value
        End Set
    End Property
    Public Property TransIP() As String
        Get
            Return TextBoxTransIp.Text
        End Get
        Set(ByVal value As String)
            TextBoxTransIp.Text = value
        End Set
    End Property
    Public Property TransIPLabel() As String
        Get
            Return LabelTransIp.Text
        End Get
        Set(ByVal value As String)
            LabelTransIp.Text = value
        End Set
    End Property
    Public Property TmTransPort() As Integer
        Get
            Return MaskedTextBoxTmTransPort.Text
        End Get
        Set(ByVal value As Integer)
            MaskedTextBoxTmTransPort.Text = value
        End Set
    End Property
    Public Property TmTransPortLabel() As String
        Get
            Return LabelTmTransPort.Text
        End Get
        Set(ByVal value As String)
            LabelTmTransPort.Text = value
        End Set
    End Property
    Public Property TMTransIp() As String
        Get
            Return TextBoxTMTransIp.Text
        End Get
        Set(ByVal value As String)
            TextBoxTMTransIp.Text = value
        End Set
    End Property
    Public Property TMTransIpLabel() As String
        Get
            Return LabelTmTransIp.Text
        End Get
        Set(ByVal value As String)
            LabelTmTransIp.Text = value
        End Set
    End Property
    Public Property ListenPort() As Integer
        Get
            Return MaskedTextBoxListenPort.Text
        End Get
        Set(ByVal value As Integer)
            MaskedTextBoxListenPort.Text = value
        End Set
    End Property

    Public Property ListenPortLabel() As String
        Get
            Return LabelListenPort.Text
        End Get
        Set(ByVal value As String)
            LabelListenPort.Text = value
        End Set
    End Property
    Private Sub UserControlGateConverter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts read-only, so nothing can be edited until the first click switches to edit mode.
        SetEnableState(False)
    End Sub
End Class
