Imports WindowsControlLibrary

''' <summary>
''' What the forms need of a logged-in client: FrmMain (this thread's default instance) with a user of
''' center 7 and one vehicle; the commands the forms send are read from FrmMain's own send queue
''' (sendCmdSyn), the text TimerSendCmdSyn hands to the service center.
''' </summary>
Public Module Client
    Public Const CenterSN As Integer = 7

    Public Function Vehicle() As ClassVehicleInfo
        Dim v As New ClassVehicleInfo
        v.TerminalID = "T100"
        v.TId = "T100"
        v.VehicleNO = "A100"
        v.Vsn = 100
        v.vehiclesn = 100
        v.groupName = "G1"
        Return v
    End Function

    Public Function LoggedIn() As Pelnera.FrmMain
        ' As FrmMain_Load does at the program's start: the program logs to its own file, apart from the libraries' log.
        With Pelnera.My.Application.Log.DefaultFileLogWriter
            .Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
            .CustomLocation = AppDomain.CurrentDomain.BaseDirectory
            .BaseFileName = "UniGPSlog"
        End With
        Dim main As Pelnera.FrmMain = Pelnera.My.Forms.FrmMain
        Dim u As New ClassUserInfo
        u.CenterSN = CenterSN
        u.UserName = "admin"
        u.AllowCut = True
        main.UserInfo = u
        If main.sendCmdSyn Is Nothing Then main.sendCmdSyn = New List(Of String)
        main.sendCmdSyn.Clear()
        Dim v = Vehicle()
        main.vehiclelist.Clear()
        main.vehiclelist.Add(v.TerminalID, v)
        Return main
    End Function

    ''' <summary>Lets the forms' timers and background workers run until the condition holds or the time is up.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Waits until the program's writer has closed the file (a slow save held it open past a fixed wait).</summary>
    Public Function WaitForClosed(ByVal file As String) As Boolean
        Return WaitFor(Function()
                           Try
                               IO.File.Open(file, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None).Dispose()
                               Return True
                           Catch ex As IO.IOException
                               Return False
                           End Try
                       End Function, 30)
    End Function

    ''' <summary>
    ''' Answers the next modal dialog the UI thread opens (an input box, a file dialog): types text into its
    ''' text or file-name box and presses its accept button, as the user does.
    ''' </summary>
    Public Sub AnswerNextDialogWith(ByVal text As String, ByVal owner As Form)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso f IsNot owner)
                               If dlg Is Nothing OrElse dlg.AcceptButton Is Nothing Then Exit Sub
                               t.Stop()
                               t.Dispose()
                               Dim box = AllControls(dlg).FirstOrDefault(Function(c) (TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)) AndAlso c.Visible AndAlso c.Enabled)
                               box.Text = text
                               dlg.AcceptButton.PerformClick()
                           End Sub
        t.Start()
    End Sub

    Private Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Module
