''' <summary>
''' Edits a point's name, longitude and latitude, which are held in application settings rather than
''' only in the control. Load fills the text boxes from settings, and each text change writes the
''' trimmed or parsed value back and saves it at once. OK and Cancel both raise valueChanged with
''' the saved values, and BtnOk tells the two buttons apart. The public properties set a backing
''' field and the matching text box, so through the change handlers they also write to settings.
''' </summary>
Public Class UserControlmanulInputPointDialog

    ''' <summary>
    ''' A snapshot of the saved settings at click time, not of the property fields.
    ''' </summary>
    Public Class ManulInput


        Public Property ptname As String
        Public Property Lng As Single
        Public Property Lat As Single
        Public Property BtnOk As Boolean
    End Class
    ''' <summary>
    ''' The sender passed with this event is the clicked button, not the control.
    ''' </summary>
    Public Event valueChanged(sender As Object, e As ManulInput)
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim dat As ManulInput
        dat = New ManulInput
        dat.Lat = My.Settings.appLat
        dat.Lng = My.Settings.appLng
        dat.ptname = My.Settings.appPtName
        dat.BtnOk = True

        RaiseEvent valueChanged(sender, dat)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Dim dat As ManulInput
        dat = New ManulInput
        dat.Lat = My.Settings.appLat
        dat.Lng = My.Settings.appLng
        dat.ptname = My.Settings.appPtName
        dat.BtnOk = False

        RaiseEvent valueChanged(sender, dat)
    End Sub

    Private Sub manulInputPointDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxPtName.Text = My.Settings.appPtName
        ' Filling the boxes fires the TextChanged handlers, so load also saves the settings back.
        TextBoxLng.Text = My.Settings.appLng
        TextBoxLat.Text = My.Settings.appLat
    End Sub

    Private Sub TextBoxPtName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxPtName.TextChanged
        Try
            ' Runs on every keystroke, so each edit is saved straight away.
            My.Settings.appPtName = Trim(TextBoxPtName.Text)
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    Private Sub TextBoxLng_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLng.TextChanged
        Try
            ' Text that does not convert to Single, including an empty box, is skipped without a
            ' message and the last stored value stays.
            Dim lngParsed As Single
            If Single.TryParse(Trim(TextBoxLng.Text), lngParsed) Then
                My.Settings.appLng = lngParsed
                My.Settings.Save()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    Private Sub TextBoxLat_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLat.TextChanged
        Try
            Dim latParsed As Single
            ' Works like the longitude handler: text that does not parse is skipped and the stored
            ' value stays.
            If Single.TryParse(Trim(TextBoxLat.Text), latParsed) Then
                My.Settings.appLat = latParsed
                My.Settings.Save()
            End If
        Catch ex As Exception
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    ''' <summary>
    ''' This handler is empty. Outside code has to subscribe to valueChanged to act on the result.
    ''' </summary>
    Private Sub manulInputPointDialog_valueChanged(sender As Object, e As ManulInput) Handles Me.valueChanged

    End Sub
    Private ptnameValue As String
    Public Property ptname() As String
        Get
            Return ptnameValue
        End Get
        Set(ByVal value As String)
            ptnameValue = value
            ' This assignment fires TextBoxPtName_TextChanged, which saves the trimmed name. The
            ' getter still returns this field, not text typed into the box later.
            Me.TextBoxPtName.Text = value
        End Set
    End Property
    Private lngValue As Single
    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal value As Single)
            lngValue = value
            ' The Single is converted to text implicitly. The change handler then parses it back
            ' and saves it to settings.
            Me.TextBoxLng.Text = value
        End Set
    End Property
    Private latValue As Single
    Public Property Lat() As Single

        Get
            Return latValue
        End Get
        Set(ByVal value As Single)
            latValue = value
            Me.TextBoxLat.Text = value
        End Set
    End Property

End Class
