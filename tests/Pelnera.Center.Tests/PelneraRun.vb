Imports System.Reflection
Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: TestCollectionOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>

''' <summary>
''' Pelnera as a user starts it: pelnera.ini beside the program points at the service center
''' stand-in (stubs/ServiceCenter, started on a free port of this machine on a copy of its data),
''' then FrmMain runs its message loop on its own thread. The tests act on the forms through that
''' thread, as a user's clicks and keys would. The program is started once in the test process and
''' every test class uses it (its login and lists live in Pelnera's modules, which a second start in
''' the same process would not find fresh); it closes when the tests' application domain ends.
''' </summary>
Public Class PelneraRun
    Implements IDisposable
    Public Shared Center As StandInCenter
    Public Shared Main As Pelnera.FrmMain
    Private Shared ui As Thread

    Public Sub New()
        If ui IsNot Nothing Then Return
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Close()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Close()
        Center = New StandInCenter()
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pelnera.ini"),
                          String.Format("[pelnera]{0}serverIP=127.0.0.1{0}serverPort={1}{0}", vbLf, Center.Port))
        Pelnera.My.Settings.appUserName = ""
        Pelnera.My.Settings.appRemLogin = False
        Dim ready As New ManualResetEventSlim()
        ui = New Thread(
            Sub()
                Main = Pelnera.My.Forms.FrmMain
                ' A user answers the program's message boxes with OK.
                Dim answer As New Windows.Forms.Timer With {.Interval = 200}
                Dim answered As New HashSet(Of Form)
                AddHandler answer.Tick,
                    Sub()
                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox) AndAlso f.Visible).ToList()
                            ' Each box is answered once: a box that is closing takes no more clicks.
                            If answered.Add(box) Then box.BeginInvoke(Sub() box.DialogResult = DialogResult.OK)
                        Next
                    End Sub
                answer.Start()
                AddHandler Main.Load, Sub() ready.Set()
                Application.Run(Main)
            End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not ready.Wait(60000) Then Throw New TimeoutException("Pelnera did not start")
    End Sub

    ''' <summary>Runs the function on the program's UI thread and gives back its result.</summary>
    Public Function OnUi(Of T)(f As Func(Of T)) As T
        If Not Main.InvokeRequired Then Return f()
        Return CType(Answer(Main.BeginInvoke(f)), T)
    End Function

    Public Sub OnUi(a As Action)
        If Not Main.InvokeRequired Then
            a()
        Else
            Answer(Main.BeginInvoke(a))
        End If
    End Sub

    ''' <summary>The result of a call on the UI thread; a window that no longer answers fails the test instead of holding it.</summary>
    Private Function Answer(pending As IAsyncResult) As Object
        If Not pending.AsyncWaitHandle.WaitOne(60000) Then Throw New TimeoutException("the program's window does not answer")
        Return Main.EndInvoke(pending)
    End Function

    ''' <summary>Waits until the condition, checked on the UI thread, holds.</summary>
    Public Function WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            If OnUi(condition) Then Return True
            Thread.Sleep(200)
        Loop While Now < deadline
        Return False
    End Function

    ''' <summary>Clicks the menu item of the main window as a user does (a modal screen it opens does not hold the test).</summary>
    Public Sub ClickMenu(item As Func(Of Pelnera.FrmMain, ToolStripMenuItem))
        Main.BeginInvoke(Sub() item(Main).PerformClick())
    End Sub

    ''' <summary>Waits for the program's screen of the given type to show.</summary>
    Public Function WaitForm(Of T As Form)() As T
        Assert.True(WaitUntil(Function() OpenForm0(Of T)() IsNot Nothing), GetType(T).Name & " did not open")
        Return OnUi(Function() OpenForm0(Of T)())
    End Function

    ''' <summary>The lines of the monitor window's command log.</summary>
    Public Function CommandLog() As List(Of String)
        Return OnUi(Function() Pelnera.My.Forms.FrmGisClientNew.DataGridViewCmdLogList.Rows.Cast(Of DataGridViewRow).
                        Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)))).ToList())
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Return OnUi(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible))
    End Function

    ''' <summary>Types name and password into the login dialog once it shows, and presses its OK button.</summary>
    Public Sub LogIn(user As String, password As String)
        Assert.True(WaitUntil(Function() OpenForm0(Of Pelnera.UserLogonDialog)() IsNot Nothing, 60),
                    "no login dialog: " & OnUi(Function() String.Join("|", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & "/" & f.Visible))))
        OnUi(Sub()
                 Dim dialog = OpenForm0(Of Pelnera.UserLogonDialog)()
                 dialog.TextBoxUserName.Text = user
                 dialog.TextBoxPassword.Text = password
                 dialog.OK_Button.PerformClick()
             End Sub)
    End Sub

    Private Shared Function OpenForm0(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>Logs in as admin unless the program is logged in already.</summary>
    Public Sub EnsureLoggedIn()
        If OnUi(Function() Main.isHasLogin) Then Return
        LogIn("admin", "admin123")
        Assert.True(WaitUntil(Function() Main.loginOk, 60), "not logged in")
    End Sub

    ''' <summary>The program stays for the next test class.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Private Shared Sub Close()
        If ui Is Nothing Then Return
        Try
            ' The monitor window's tray icon goes with its window while the display is there (its
            ' finalizer would reach for the display after the program's loop has ended).
            Main.BeginInvoke(Sub()
                                 Pelnera.My.Forms.FrmGisClientNew.NotifyIconGis.Dispose()
                                 Main.Close()
                             End Sub).AsyncWaitHandle.WaitOne(10000)
        Catch ex As Exception
        End Try
        ui.Join(10000)
        ui = Nothing
        Center.Dispose()
    End Sub
End Class

''' <summary>Runs the tests of a class in the order of their names: they act on one running program.</summary>
Public Class ByNameOrderer
    Implements ITestCaseOrderer, ITestCollectionOrderer
    Public Function OrderTestCases(Of TTestCase As ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function

    ''' <summary>The test classes in the order of their names too: CenterJobTests begins with the login.</summary>
    Public Function OrderTestCollections(testCollections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return testCollections.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function
End Class
