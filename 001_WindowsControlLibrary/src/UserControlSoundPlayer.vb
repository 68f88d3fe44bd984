' Lets the user pick an alert type and an alert sound from two combo boxes of enum member names,
' and preview the sound. Names are loaded as strings, set by name through the public setters, and
' parsed back to enum values when the user commits a choice, raising the matching event. Play
' looks for a .wav file named after the selected sound.
Imports CommonDll

Public Class UserControlSoundPlayer

    Private Sub ButtonPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlay.Click
        Try

            Dim strSoundFileName As String = ComboBoxAlertSound.SelectedItem

            With My.Computer
                ' A sound item named Bell resolves to the base directory followed by
                ' \Resources\Bell.wav.
                strSoundFileName = System.AppDomain.CurrentDomain.BaseDirectory & "\Resources\" & strSoundFileName & ".wav"
                If .FileSystem.FileExists(strSoundFileName) Then
                    ' Background mode returns at once, so the control stays responsive while the
                    ' file plays.
                    .Audio.Play(strSoundFileName, AudioPlayMode.Background)
                Else
                    MsgBox("No file found" & strSoundFileName, MsgBoxStyle.Information)
                End If
            End With

        Catch ex As Exception
            ' Errors are logged at Critical level with the handler name instead of being shown.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonPlay_Click")
        End Try
    End Sub

    Private Sub UserControlSoundPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ComboBoxAlertType.DataSource = [Enum].GetNames(GetType(EnumGBAlarm))
            ComboBoxAlertSound.DataSource = [Enum].GetNames(GetType(EnumALertSoundType))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UserControlSoundPlayer_Load")
        End Try

    End Sub

    Public Sub SetAlertType(ByVal at As EnumGBAlarm)
        ' Selection is by name because the items are the strings bound in Load.
        ' SelectionChangeCommitted does not fire for this programmatic change, so no event is
        ' raised.
        ComboBoxAlertType.SelectedItem = [Enum].GetName(GetType(EnumGBAlarm), at)
    End Sub

    Public Sub SetAlertSound(ByVal ass As EnumALertSoundType)
        ComboBoxAlertSound.SelectedItem = [Enum].GetName(GetType(EnumALertSoundType), ass)
    End Sub

    Public Event AlertTypeSelected(ByVal sender As Object, ByVal at As EnumGBAlarm)

    Public Event AlertSoundSelected(ByVal sender As Object, ByVal ass As EnumALertSoundType)

    Private Sub ComboBoxAlertType_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxAlertType.SelectionChangeCommitted

        RaiseEvent AlertTypeSelected(sender, CType([Enum].Parse(GetType(EnumGBAlarm), ComboBoxAlertType.SelectedItem), EnumGBAlarm))

    End Sub

    Private Sub ComboBoxAlertSound_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxAlertSound.SelectionChangeCommitted

        RaiseEvent AlertSoundSelected(sender, CType([Enum].Parse(GetType(EnumALertSoundType), ComboBoxAlertSound.SelectedItem), EnumALertSoundType))

    End Sub
End Class
