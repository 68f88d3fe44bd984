Imports System.Windows.Forms
Imports WindowsControlLibrary

''' <summary>
''' The gateway settings panels: UserControlGate and UserControlGateConverter hand their values on when
''' 修改 then the confirm button is pressed; UserControlGateGB saves each box to My.Settings and fills
''' them again from it when it opens.
''' </summary>
Public Class GateSettingsTests

    ''' <summary>
    ''' Searches nested controls by name and takes the first match; a wrong name throws when the
    ''' empty result is indexed.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(host As Control, name As String) As T
        Return DirectCast(host.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub Gate_ConfirmHandsOnTheValuesItWasGiven()
        Using f As New Form, c As New UserControlGate
            f.Controls.Add(c)
            ' The form is shown so the buttons are visible, since PerformClick does nothing on a
            ' control that cannot be selected.
            f.Show()
            c.AppCommAddr = "10.0.0.5"
            c.AppCommPort = 6001
            c.AppLocalListenPort = 6002
            c.AppDbAddr = "10.0.0.6"
            Dim saved As GateCfg = Nothing
            AddHandler c.ValueChanged, Sub(s, cfg) saved = cfg
            Dim b = Find(Of Button)(c, "ButtonModi")
            ' The first press only opens the boxes for editing, so no values are handed on yet.
            b.PerformClick()
            Assert.Null(saved)
            ' A second press on the same button confirms and raises ValueChanged with a GateCfg
            ' carrying the four values.
            b.PerformClick()
            Assert.Equal("10.0.0.5", saved.appCommAddr)
            Assert.Equal(6001, saved.AppCommPort)
            Assert.Equal(6002, saved.appLocalListenPort)
            Assert.Equal("10.0.0.6", saved.AppDbValue)
            ' After confirming, the boxes are read-only again.
            Assert.False(Find(Of TextBox)(c, "TextBoxCommAddr").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub GateConverter_SaveHandsOnTheValuesItWasGiven()
        Using f As New Form, c As New UserControlGateConverter
            f.Controls.Add(c)
            f.Show()
            c.TransIP = "10.0.0.7"
            c.TransPort = 7001
            c.TmTransPort = 7002
            c.ListenPort = 7003
            Dim saved As StruGateConverterValue
            ' saved is never checked against Nothing, so this flag records whether UserSaved was
            ' raised at all.
            Dim raised As Boolean = False
            AddHandler c.UserSaved, Sub(s, sv)
                                        saved = sv
                                        raised = True
                                    End Sub
            Dim b = Find(Of Button)(c, "ButtonModify")
            ' As in the gateway panel, the first press starts editing and only the second saves.
            b.PerformClick()
            Assert.False(raised)
            b.PerformClick()
            Assert.True(raised)
            Assert.Equal("10.0.0.7", saved.transIP)
            Assert.Equal(7001, saved.transPort)
            Assert.Equal(7002, saved.tmTransPort)
            Assert.Equal(7003, saved.listenPort)
        End Using
    End Sub

    <Fact>
    Public Sub GateGB_SavesEachBox_AndANewPanelOpensWithTheSavedValues()
        Using f As New Form, c As New UserControlGateGB
            f.Controls.Add(c)
            f.Show()
            ' Each change to a box is saved at once, so no button press is needed before the panel
            ' is disposed.
            Find(Of TextBox)(c, "TextBoxCommAddr").Text = "10.0.0.8"
            Find(Of TextBox)(c, "TextBoxDBAddr").Text = "10.0.0.9"
        End Using
        ' Building the second panel must not put a default address over the saved one.
        Using f As New Form, c As New UserControlGateGB
            f.Controls.Add(c)
            f.Show()
            ' Both the box and the AppCommAddr property must show the saved address, not a
            ' default.
            Assert.Equal("10.0.0.8", Find(Of TextBox)(c, "TextBoxCommAddr").Text)
            Assert.Equal("10.0.0.8", c.AppCommAddr)
            Assert.Equal("10.0.0.9", c.AppDbAddr)
        End Using
    End Sub

    <Fact>
    Public Sub GateGB_KeepsTheTypedDatabasePort_AndSpacesInsideThePassword()
        Using f As New Form, c As New UserControlGateGB
            f.Controls.Add(c)
            f.Show()
            ' Five digits fill the mask: Mono's MaskedTextBox shows prompt characters to
            ' TextChanged while a shorter port is being set.
            Find(Of MaskedTextBox)(c, "MaskedTextBoxDatabaseServerPort").Text = "13306"
            Assert.Equal(13306, c.AppDatabaseServerPort)
            Dim pass = Find(Of TextBox)(c, "TextBoxDatabasePass")
            ' Each change to this box is saved, so the old password is kept here and put back at
            ' the end.
            Dim saved = pass.Text
            pass.Text = "ab"
            For Each ch In " cd"
                ' The caret goes to the end so each character is appended as typing would, with
                ' the space landing inside the text.
                pass.SelectionStart = pass.TextLength
                pass.SelectedText = ch
            Next
            Assert.Equal("ab cd", pass.Text)
            ' The property must hold the inner space as typed.
            Assert.Equal("ab cd", c.AppDatabaseServerPass)
            pass.Text = saved
        End Using
    End Sub
End Class
