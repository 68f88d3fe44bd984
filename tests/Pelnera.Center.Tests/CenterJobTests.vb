''' <summary>
''' The jobs of Pelnera against the service center stand-in, run from the program's start as a user
''' runs them: one program, logged in by the first test, used by the next ones in their order.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class CenterJobTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Function LogonStatus() As String
        Return run.OnUi(Function() Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text)
    End Function

    <Fact>
    Public Sub A1_AWrongPasswordIsRefusedAndTheRightOneOpensTheMainWindow()
        run.LogIn("admin", "wrong")
        Assert.True(run.WaitUntil(Function() LogonStatusOnUi().Contains("请检查用户名或密码")), LogonStatus())
        Assert.False(run.OnUi(Function() run.Main.isHasLogin))

        run.LogIn("admin", "admin123")
        Assert.True(run.WaitUntil(Function() run.Main.loginOk, 60), "not logged in: " & LogonStatus())
        Assert.True(run.OnUi(Function() run.Main.Visible AndAlso Pelnera.My.Forms.FrmGisClientNew.Visible))
        Assert.Equal("admin", run.OnUi(Function() run.Main.UserInfo.UserName))
    End Sub

    Private Shared Function LogonStatusOnUi() As String
        Return Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text
    End Function

    <Fact>
    Public Sub Z9_Layout()
        run.EnsureLoggedIn()
        Thread.Sleep(5000)
        Dim dump As New Text.StringBuilder
        run.OnUi(Sub() DumpControl(run.Main, 0, dump))
        run.OnUi(Sub() Pelnera.My.Forms.FrmGisClientNew.AutoSize = False)
        Thread.Sleep(1000)
        run.OnUi(Sub() DumpControl(Pelnera.My.Forms.FrmGisClientNew, 0, dump))
        File.WriteAllText("/tmp/h10-layout.txt", dump.ToString())
    End Sub

    Private Shared Sub DumpControl(c As Control, depth As Integer, dump As Text.StringBuilder)
        If depth > 9 Then Return
        dump.AppendLine(New String(" "c, depth * 2) & c.GetType().Name & " " & c.Name & " " & c.Bounds.ToString() & " vis=" & c.Visible & " dock=" & c.Dock.ToString())
        For Each child As Control In c.Controls
            DumpControl(child, depth + 1, dump)
        Next
    End Sub
End Class
