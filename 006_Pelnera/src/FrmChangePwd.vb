''' <summary>
''' Lets the user enter a new value and acts on it according to whether the window caption mentions
''' a password or a user name. For a password it sends a change command built from the user record,
''' then logs the change and closes with an OK result. Cancel closes with a Cancel result.
''' </summary>
Public Class FrmChangePwd

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.Text.Contains("密码") Then SendChange("密码")
        If Me.Text.Contains("用户名") Then SendChange("用户名")
    End Sub

    Sub SendChange(ByVal changeTile As String)
        Dim newvalue As String
        newvalue = MaskedTextBoxNewPWD.Text
        ' Empty input is rejected before any state changes, so the dialog stays open.
        If newvalue.Length = 0 Then
            MsgBox(changeTile & "不能为空！", MsgBoxStyle.Critical, GetDisplayTitle)
            Exit Sub
        End If
        Dim tempaddress As String
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Select Case changeTile
            Case "密码"
                With FrmMain.UserInfo
                    ' Address holds the new value only while ToString builds the message text,
                    ' then gets its old value back.
                    tempaddress = .Address : .Address = newvalue
                    FrmMain.SendMsgToComm("cmduser,chanpwd", .ToString)
                    .Address = tempaddress
                End With
        End Select
        FrmGisClientNew.CmdLogWrite("修改" & changeTile)
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
