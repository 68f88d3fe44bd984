Public Class FrmCenterInfo

    Private Sub FrmCenterInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Dim mystr As String
        With Me
            ' Field order must match ViewCenterInfo's indexes 1 to 8; commas typed into a field
            ' are sent unescaped.
            mystr = .txtCenterName.Text & "," & .txtCenterAddress.Text & "," & .txtCenterTelephone.Text & "," & .txtCenterPhone1.Text & "," & .txtCenterPhone2.Text & "," & .txtLinkMan.Text & "," & .txtLinkManPhone.Text & "," & .txtLinkManMail.Text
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
