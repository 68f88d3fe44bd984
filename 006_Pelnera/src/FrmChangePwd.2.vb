' Lets the signed-in user submit a new password, picking the action from a word in the form's
' caption. The OK handler passes that word to SendChange. SendChange rejects empty input, sends
' the old and new password through DoGet, and on a success code stores the new password in
' UserInfo. Only the password branch contacts the server.
Imports WindowsControlLibrary

Public Class FrmChangePwd
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Both checks run on their own, so a caption that holds both words calls SendChange twice.
        If Me.Text.Contains("密码") Then
            SendChange("密码")
        End If
        If Me.Text.Contains("用户名") Then
            SendChange("用户名")
        End If
    End Sub

    Sub SendChange(ByVal changeTile As String)
        Dim strChangeNewPWD As String = MaskedTextBoxNewPWD.Text
        ' An empty entry shows an error and returns with the dialog still open, so the user can
        ' retry.
        If strChangeNewPWD.Length = 0 Then
            MsgBox(changeTile + "不能为空！", MsgBoxStyle.Critical, appDisplayTitle)
            Exit Sub
        Else
            ' Close the dialog
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Select Case changeTile
                Case "密码"
                    Dim param As New List(Of KeyValuePair(Of String, String))
                    param.Add(New KeyValuePair(Of String, String)("centerSn", UserInfo.CenterSN))
                    param.Add(New KeyValuePair(Of String, String)("isTidLogin", False))
                    param.Add(New KeyValuePair(Of String, String)("userName", UserInfo.UserName))
                    ' The stored current password goes as "pass", so UserInfo.UserPwd must still
                    ' hold the old password here.
                    param.Add(New KeyValuePair(Of String, String)("pass", UserInfo.UserPwd))
                    param.Add(New KeyValuePair(Of String, String)("newPwd", strChangeNewPWD))
                    Dim packet = DoGet("userinfo/ChangeUserPwd", param, "changeTile")
                    ' A null packet or any other code leaves UserInfo.UserPwd unchanged.
                    If packet IsNot Nothing AndAlso packet.ErrorCode = EnumWsResult.wesSUCCESS Then
                        UserInfo.UserPwd = strChangeNewPWD
                        MsgBox("操作成功!", MsgBoxStyle.Information, My.Resources.strAppTitle)
                    Else
                        MsgBox("操作失败!", MsgBoxStyle.Information, My.Resources.strAppTitle)
                    End If
                Case ""
            End Select

            ' This is logged whether or not the request succeeded.
            _frmGisClientNew.CmdLogWrite("修改" + changeTile)

            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
