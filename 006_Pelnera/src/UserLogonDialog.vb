''' <summary>
''' The login dialog FrmMain.CheckLogin shows before the first login. It keeps the user name and
''' password in My.Settings.appUserName/appPassword, which FrmMain.Relogin sends to the service
''' center; the status line shows what FrmMain.WriteStatus reports until the login is done.
''' </summary>
Public Class UserLogonDialog

    Private Delegate Sub DelegateWriteStatus(ByVal s As String)

    Private Sub UserLogonDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = GetDisplayTitle() & " - " & My.Resources.strUserLogin
        Me.TextBoxUserName.Text = My.Settings.appUserName
        Me.CheckBoxRemember.Checked = My.Settings.appRemLogin
        ' The password is filled in only when the user chose to keep it.
        If My.Settings.appRemLogin Then Me.TextBoxPassword.Text = My.Settings.appPassword
        If Me.TextBoxUserName.Text.Length > 0 Then Me.ActiveControl = Me.TextBoxPassword
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim userName As String = Trim(Me.TextBoxUserName.Text)
        Dim passWord As String = Trim(Me.TextBoxPassword.Text)
        ' The same minimum lengths Relogin checks; a shorter entry keeps the dialog open.
        If userName.Length < My.Settings.appUserNameLen Then
            WriteStatus(String.Format("用户名至少{0}位", My.Settings.appUserNameLen))
            Exit Sub
        End If
        If passWord.Length < My.Settings.appUserPassLen Then
            WriteStatus(String.Format("密码至少{0}位", My.Settings.appUserPassLen))
            Exit Sub
        End If
        My.Settings.appUserName = userName
        My.Settings.appPassword = passWord
        My.Settings.appRemLogin = Me.CheckBoxRemember.Checked
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows a status text before the login is done. When the dialog is closed and no login has
    ''' succeeded yet (a refused login, a lost connection), the dialog is shown again through
    ''' FrmMain.CheckLogin so that the text can be read and the login retried.
    ''' </summary>
    Public Sub WriteStatus(ByVal s As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateWriteStatus(AddressOf WriteStatus), New Object() {s})
            Exit Sub
        End If
        Me.LabelStatus.Text = s
        If Not Me.Visible AndAlso Not FrmMain.isHasLogin AndAlso Me.DialogResult = Windows.Forms.DialogResult.Retry Then
            FrmMain.CheckLogin(True)
        End If
    End Sub
End Class
