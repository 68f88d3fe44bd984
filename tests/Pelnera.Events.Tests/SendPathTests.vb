Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A vehicle command on the wire: FrmVehicleCtrl queues it, FrmMain's send timer hands it to the
''' crc list, which writes it on the program's own connection (TcpClientMain) to a service center,
''' here a listener of the test on 127.0.0.1.
''' </summary>
Public Class SendPathTests

    <Fact>
    Public Sub AMessageSentToAVehicleReachesTheCenterOnTheProgramsConnection()
        Dim main = Client.LoggedIn()
        main.isHasLogin = True
        Pelnera.My.Settings.appUserName = "admin"
        Pelnera.My.Settings.appPassword = "admin123"
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim received As New StringBuilder
        Dim reader As New Threading.Thread(
            Sub()
                Try
                    Using c = listener.AcceptTcpClient(), s = c.GetStream()
                        Dim buf(4095) As Byte
                        Do
                            Dim n = s.Read(buf, 0, buf.Length)
                            If n = 0 Then Exit Do
                            SyncLock received
                                received.Append(Encoding.Default.GetString(buf, 0, n))
                            End SyncLock
                        Loop
                    End Using
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        reader.Start()
        Dim f As New Pelnera.FrmVehicleCtrl
        Try
            main.TcpClientMain.Connect("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port, False)
            Assert.True(Client.WaitFor(Function() main.TcpClientMain.IsConnected))
            ' The connection's news reaches FrmMain through its message loop (it logs in again there).
            Client.WaitFor(Function() False, 1)
            f.Show()
            Dim car As New TreeNode("A100") With {.Name = "T100", .Tag = WindowsControlLibrary.ModuleGroupTree.GetCheckedNodeTypeStr(WindowsControlLibrary.EnumCheckedNodeType.Vehicle)}
            f.TreeViewVehicleControl.Nodes.Clear()
            f.TreeViewVehicleControl.Nodes.Add(car)
            car.Checked = True
            f.RadioButtonSendMsg.Checked = True
            f.TextBoxSendMsg.Text = "hello, driver"
            f.ButtonParaQuery.PerformClick()
            ' The comma inside the text travels as "\\", so the message keeps its fields.
            Assert.True(Client.WaitFor(Function()
                                           SyncLock received
                                               Return received.ToString().Contains(",cmdsendmsg,7,T100,hello\\ driver,False;")
                                           End SyncLock
                                       End Function), received.ToString())
            Assert.Matches("crc,\d+,cmdsendmsg,7,T100,", received.ToString())
        Finally
            f.Dispose()
            main.TcpClientMain.CloseConnect(False)
            listener.Stop()
        End Try
    End Sub
End Class
