Imports System.Text

''' <summary>
''' The login as the program runs it: FrmMain starts, reads serverIP/serverPort from pelnera.ini
''' beside it, connects to the service center (here a listener of the test on 127.0.0.1) and shows
''' the login dialog; the user's name and password go out as "userlogin,crc,&lt;user&gt;,&lt;pwd&gt;,True;".
''' </summary>
Public Class LoginTests
    ''' <summary>A service center that answers the first login with the given reply.</summary>
    Private Class Center
        Public ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        Public ReadOnly Received As New List(Of String)
        Private ReadOnly reply As String

        Public Sub New(reply As String)
            Me.reply = reply
            Listener.Start()
            Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                Return CType(Listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Private Sub Serve()
            Try
                Using client = Listener.AcceptTcpClient(), s = client.GetStream()
                    Dim buf(4095) As Byte
                    Dim text As New StringBuilder
                    Do
                        Dim n = s.Read(buf, 0, buf.Length)
                        If n = 0 Then Exit Do
                        text.Append(Encoding.Default.GetString(buf, 0, n))
                        Dim all = text.ToString()
                        Dim cut = all.LastIndexOf(";"c)
                        If cut < 0 Then Continue Do
                        text.Remove(0, cut + 1)
                        For Each msg In all.Substring(0, cut).Split(";"c)
                            SyncLock Received
                                Received.Add(msg)
                            End SyncLock
                            If msg.StartsWith("userlogin") Then
                                Dim b = Encoding.Default.GetBytes(reply)
                                s.Write(b, 0, b.Length)
                            End If
                        Next
                    Loop
                End Using
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Starts the program against a center answering the login with loginReply; the user types
    ''' the name and password in the login dialog; check is asked on every tick until it gives True.
    ''' </summary>
    Private Shared Function Run(loginReply As String, password As String, check As Func(Of Pelnera.FrmMain, Pelnera.UserLogonDialog, Boolean)) As Center
        Dim center As New Center(loginReply)
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pelnera.ini"),
                          String.Format("[pelnera]{0}serverIP=127.0.0.1{0}serverPort={1}{0}", vbLf, center.Port))
        Pelnera.My.Settings.appUserName = ""
        Pelnera.My.Settings.appRemLogin = False
        Dim main As Pelnera.FrmMain = Pelnera.My.Forms.FrmMain
        Dim typed As Boolean = False
        Dim started = Now
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.OfType(Of Pelnera.UserLogonDialog)().FirstOrDefault()
                If dialog IsNot Nothing AndAlso dialog.Visible AndAlso Not typed Then
                    typed = True
                    dialog.TextBoxUserName.Text = "admin"
                    dialog.TextBoxPassword.Text = password
                    dialog.OK_Button.PerformClick()
                ElseIf typed AndAlso check(main, dialog) Then
                    timer.Stop()
                ElseIf (Now - started).TotalSeconds > 60 Then
                    timer.Stop()
                    main.Close()
                End If
            End Sub
        timer.Start()
        Application.Run(main)
        timer.Dispose()
        center.Listener.Stop()
        ' The monitor window docked by the login holds a tray icon: it goes while the display is there.
        Pelnera.My.Forms.FrmGisClientNew.Dispose()
        Return center
    End Function

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndTheDialogSaysSo()
        Dim statusSeen As String = Nothing
        Dim center = Run("userlogin,fail;", "wrong",
            Function(main, dialog)
                If dialog Is Nothing OrElse Not dialog.Visible OrElse Not dialog.LabelStatus.Text.Contains("登陆失败") Then Return False
                ' The refusal is shown in the dialog again; the user gives up: Cancel closes the
                ' program before any login.
                statusSeen = dialog.LabelStatus.Text
                dialog.Cancel_Button.PerformClick()
                Return True
            End Function)
        SyncLock center.Received
            Assert.Contains("userlogin,crc,admin,wrong,True", center.Received)
        End SyncLock
        Assert.NotNull(statusSeen)
        Assert.Contains("请检查用户名或密码", statusSeen)
    End Sub

    <Fact>
    Public Sub TheRightPasswordOpensTheMainWindowWithTheMonitor()
        Dim opened As Boolean = False
        Dim userName As String = Nothing
        Dim user = "1,admin,admin123,0,张三,13800000000,示范路1号,True,2024-01-01 08:00:00,2024-01-01 08:00:00,2099-12-31 00:00:00,0,2097151"
        Run("userlogin,ok,crc," & user & ";vehiclelist,begin,0;vehiclelist,end;", "admin123",
            Function(main, dialog)
                If Not (main.Visible AndAlso main.isHasLogin AndAlso Pelnera.My.Forms.FrmGisClientNew.IsHandleCreated) Then Return False
                opened = True
                userName = main.UserInfo.UserName
                main.Close()
                Return True
            End Function)
        Assert.True(opened)
        Assert.Equal("admin", userName)
    End Sub
End Class
