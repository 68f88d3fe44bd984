Public Class FrmCenterInfo

    Private Sub FrmCenterInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Dim mystr As String
        With Me
            ' Field order must match ViewCenterInfo's indexes 1 to 8; a comma or semicolon typed into a
            ' field is sent as the full-width "，" or "；", so it neither splits the field nor ends the command.
            mystr = .txtCenterName.Text.Replace(",", "，").Replace(";", "；") & "," & .txtCenterAddress.Text.Replace(",", "，").Replace(";", "；") & "," &
                .txtCenterTelephone.Text.Replace(",", "，").Replace(";", "；") & "," & .txtCenterPhone1.Text.Replace(",", "，").Replace(";", "；") & "," &
                .txtCenterPhone2.Text.Replace(",", "，").Replace(";", "；") & "," & .txtLinkMan.Text.Replace(",", "，").Replace(";", "；") & "," &
                .txtLinkManPhone.Text.Replace(",", "，").Replace(";", "；") & "," & .txtLinkManMail.Text.Replace(",", "，").Replace(";", "；")
        End With
        FrmMain.SendMsgToComm("cmdupdatecenterinfo", mystr)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Index 0 is skipped; the array needs at least nine elements, or IndexOutOfRangeException is
    ''' thrown.
    ''' </summary>
    Public Sub ViewCenterInfo(ByVal mystr() As String)
        With Me
            .txtCenterName.Text = mystr(1)
            .txtCenterAddress.Text = mystr(2)
            .txtCenterTelephone.Text = mystr(3)
            .txtCenterPhone1.Text = mystr(4)
            .txtCenterPhone2.Text = mystr(5)
            .txtLinkMan.Text = mystr(6)
            .txtLinkManPhone.Text = mystr(7)
            .txtLinkManMail.Text = mystr(8)
        End With
    End Sub
End Class
