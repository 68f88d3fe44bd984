Imports AutoUpdate

''' <summary>
''' AutoUpdate against the local vsftpd that ftp-server.sh starts. Each run works on a copy of this folder (AutoUpdate.exe,
''' its autoUpdate.ini and libraries), as an installed client would.
''' </summary>
Public Class AutoUpdateTests
    Private Const served As String = "/srv/pelnera-update"
    Private Shared ReadOnly here As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Function Ini(dateText As String) As String
        Return "[autoUpdate]" & vbLf & "ftpBase=ftp://127.0.0.1/" & vbLf & "autoUpdate=" & dateText & vbLf
    End Function

    ''' <summary>Starts the FTP server and serves autoUpdate.ini with the given date and RepairPelnera.exe.</summary>
    Private Shared Sub Serve(dateText As String)
        Dim p = Process.Start(New ProcessStartInfo("bash", Path.Combine(here, "..", "..", "ftp-server.sh")) With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        For Each f In Directory.GetFiles(served) : File.Delete(f) : Next
        File.WriteAllText(Path.Combine(served, "autoUpdate.ini"), Ini(dateText))
        File.Copy(Path.Combine(here, "RepairPelnera.exe"), Path.Combine(served, "RepairPelnera.exe"))
    End Sub

    ''' <summary>A client folder: a copy of this one, with the given local date and an old RepairPelnera.exe.</summary>
    Private Shared Function Install(dateText As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "client-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(here) : File.Copy(f, Path.Combine(dir, Path.GetFileName(f))) : Next
        File.WriteAllText(Path.Combine(dir, "autoUpdate.ini"), Ini(dateText))
        File.WriteAllText(Path.Combine(dir, "RepairPelnera.exe"), "old version")
        Return dir
    End Function

    Private Shared Function Snapshot(dir As String) As Dictionary(Of String, String)
        Return Directory.GetFiles(dir).ToDictionary(Function(f) Path.GetFileName(f), Function(f) Convert.ToBase64String(File.ReadAllBytes(f)))
    End Function

    ''' <summary>Ids of the processes whose command line names the given file.</summary>
    Private Shared Function Running(file As String) As List(Of Integer)
        Return Directory.GetDirectories("/proc").Select(Function(d) Path.GetFileName(d)).Where(Function(d) d.All(AddressOf Char.IsDigit)).
            Where(Function(d)
                      Try
                          Return IO.File.ReadAllText($"/proc/{d}/cmdline").Replace("\", "/").Contains(file)
                      Catch ex As IOException
                          Return False
                      End Try
                  End Function).Select(AddressOf Integer.Parse).ToList()
    End Function

    ''' <summary>
    ''' Runs FormAutoUpdate as the program does, in a domain whose base folder is the client folder, ending with a
    ''' separator as a program's does (ClassIniOpr appends "autoUpdate.ini" to it; xunit's own domain has none).
    ''' </summary>
    Public Class ClientDomainRun
        Inherits MarshalByRefObject
        Public Function Run() As List(Of String)
            Using answer As New MessageBoxAnswer(DialogResult.Yes)
                Application.Run(New FormAutoUpdate)
                Return answer.Asked
            End Using
        End Function

        ''' <summary>Runs it as Run does and returns what its window logged.</summary>
        Public Function RunLog() As String
            Using answer As New MessageBoxAnswer(DialogResult.Yes)
                Dim form As New FormAutoUpdate, log = ""
                AddHandler form.FormClosing, Sub() log = form.Controls.Find("RichTextBoxLog", True)(0).Text
                Application.Run(form)
                Return log
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Calls single steps of FormAutoUpdate. It works in a domain of its own (see InStepsDomain): once a form is made in
    ''' xunit's domain, Mono shows no message box of a later client run.
    ''' </summary>
    Public Class StepsRun
        Inherits MarshalByRefObject
        Public Function Rename(files As List(Of String)) As List(Of String)
            Return New FormAutoUpdate().RenameAllLocalFile(files)
        End Function

        Public Sub Close(files As List(Of String))
            Dim form As New FormAutoUpdate
            form.CloseExeFile(files)
        End Sub
    End Class

    ''' <summary>Calls use with a StepsRun made in a domain of its own, which is unloaded after.</summary>
    Private Shared Sub InStepsDomain(use As Action(Of StepsRun))
        Dim domain = AppDomain.CreateDomain("steps", Nothing, New AppDomainSetup With {.ApplicationBase = here})
        Try
            use(CType(domain.CreateInstanceAndUnwrap(GetType(StepsRun).Assembly.FullName, GetType(StepsRun).FullName), StepsRun))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    <Fact>
    Public Sub NewerServerDateDownloadsSwapsInAndStartsTheListedPrograms()
        Serve("2030-01-01")
        Dim client = Install("2020-01-01")
        Dim domain = AppDomain.CreateDomain("client", Nothing, New AppDomainSetup With {.ApplicationBase = client & "/"})
        Dim saved = Environment.CurrentDirectory
        Try
            Dim run = CType(domain.CreateInstanceAndUnwrap(GetType(ClientDomainRun).Assembly.FullName, GetType(ClientDomainRun).FullName), ClientDomainRun)
            Assert.Equal({"UNIGPS升级", "unigps升级"}, run.Run())

            Assert.Equal(File.ReadAllBytes(Path.Combine(served, "RepairPelnera.exe")), File.ReadAllBytes(Path.Combine(client, "RepairPelnera.exe")))
            Assert.Contains("autoUpdate=2030-01-01", File.ReadAllText(Path.Combine(client, "autoUpdate.ini")))
            Assert.Empty(Directory.GetFiles(client, "*.tmp"))
            Dim started = Running(client & "/RepairPelnera.exe")
            For i = 1 To 50
                If started.Count > 0 Then Exit For
                Threading.Thread.Sleep(100)
                started = Running(client & "/RepairPelnera.exe")
            Next
            Assert.NotEmpty(started)
            For Each id In started : Process.GetProcessById(id).Kill() : Next
        Finally
            AppDomain.Unload(domain)
            Environment.CurrentDirectory = saved
            Directory.Delete(client, True)
        End Try
    End Sub

    <Fact>
    Public Sub NoNewerServerDateChangesNothing()
        Serve("2020-01-01")
        Dim client = Install("2020-01-01")
        Dim elsewhere = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cwd-" & Guid.NewGuid().ToString("N"))).FullName
        Dim temp = Directory.CreateDirectory(Path.Combine(elsewhere, "temp")).FullName
        Dim before = Snapshot(client)
        Dim start As New ProcessStartInfo("mono", $"""{Path.Combine(client, "AutoUpdate.exe")}""") With {.UseShellExecute = False, .WorkingDirectory = elsewhere}
        start.EnvironmentVariables("TMPDIR") = temp
        Using p = Process.Start(start)
            If Not p.WaitForExit(60000) Then p.Kill()
            ' Mono's WinForms now and then crashes on the way out (SIGSEGV after the form closed): what it did is checked below.
            Assert.True(p.HasExited)
        End Using
        ' It fetched the server's date, and nothing else.
        Assert.Equal({Path.Combine(temp, "autoUpdate.ini")}, Directory.GetFileSystemEntries(temp))
        Assert.Equal(File.ReadAllText(Path.Combine(served, "autoUpdate.ini")), File.ReadAllText(Path.Combine(temp, "autoUpdate.ini")))
        Assert.Equal({temp}, Directory.GetFileSystemEntries(elsewhere))
        Assert.Equal(before, Snapshot(client))
        Assert.Empty(Running(client & "/RepairPelnera.exe"))
        Directory.Delete(client, True)
        Directory.Delete(elsewhere, True)
    End Sub

    <Fact>
    Public Sub FileThatFailsToCopyGetsItsOldVersionBack()
        Dim work = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "swap-" & Guid.NewGuid().ToString("N"))).FullName
        Dim downloads = Directory.CreateDirectory(Path.Combine(work, "downloads")).FullName & "/"
        File.WriteAllText(Path.Combine(work, "a.exe"), "old a")
        File.WriteAllText(Path.Combine(work, "b.dll"), "old b")
        File.WriteAllText(Path.Combine(downloads, "a.exe"), "new a")
        Dim files As New List(Of String) From {"a.exe", "b.dll"}
        Dim saved = Environment.CurrentDirectory
        Environment.CurrentDirectory = work
        Try
            Dim form As New FormAutoUpdate
            Assert.Null(form.RenameAllLocalFile(files))
            Dim failed = form.CopyFilesFromTmpToLocal(files, downloads)
            Assert.Equal({"b.dll"}, failed)
            form.RestoreAllLocalFile(failed)
        Finally
            Environment.CurrentDirectory = saved
        End Try
        Assert.Equal("new a", File.ReadAllText(Path.Combine(work, "a.exe")))
        Assert.Equal("old b", File.ReadAllText(Path.Combine(work, "b.dll")))
        Assert.False(File.Exists(Path.Combine(work, "b.dll.tmp")))
    End Sub

    <Fact>
    Public Sub FailedCopyIsNotReportedAsSuccess()
        Serve("2030-01-01")
        File.WriteAllText(Path.Combine(served, "b.dll"), "new b")
        Dim client = Install("2020-01-01")
        ' A folder where the new file goes: its copy fails.
        Directory.CreateDirectory(Path.Combine(client, "b.dll"))
        Dim domain = AppDomain.CreateDomain("client", Nothing, New AppDomainSetup With {.ApplicationBase = client & "/"})
        Dim saved = Environment.CurrentDirectory
        Dim log As String
        Try
            log = CType(domain.CreateInstanceAndUnwrap(GetType(ClientDomainRun).Assembly.FullName, GetType(ClientDomainRun).FullName), ClientDomainRun).RunLog()
        Finally
            AppDomain.Unload(domain)
            Environment.CurrentDirectory = saved
        End Try
        Threading.Thread.Sleep(1000)
        For Each id In Running(client & "/RepairPelnera.exe") : Process.GetProcessById(id).Kill() : Next
        Directory.Delete(client, True)
        Assert.Contains("CopyFilesFromTmpToLocal", log)
        Assert.DoesNotContain("升级成功", log)
    End Sub

    <Fact>
    Public Sub FileThatFailsToRenameStopsTheSwap()
        Dim work = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rename-" & Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(work, "a.exe"), "old a")
        File.WriteAllText(Path.Combine(work, "b.dll"), "old b")
        ' Mono locks no file: a folder named b.dll.tmp keeps b.dll from being renamed.
        Directory.CreateDirectory(Path.Combine(work, "b.dll.tmp"))
        Dim saved = Environment.CurrentDirectory
        Environment.CurrentDirectory = work
        Dim renamed As List(Of String) = Nothing
        Try
            InStepsDomain(Sub(steps) renamed = steps.Rename(New List(Of String) From {"a.exe", "b.dll"}))
        Finally
            Environment.CurrentDirectory = saved
        End Try
        Assert.Equal({"a.exe"}, renamed)
        Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub ProgramThatIgnoresTheCloseRequestIsEnded()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "close-" & Guid.NewGuid().ToString("N"))).FullName
        File.Copy("/bin/bash", Path.Combine(dir, "stubborn"))
        Dim start As New ProcessStartInfo(Path.Combine(dir, "stubborn"), "-c ""trap '' TERM; echo ready; while :; do sleep 1; done""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(start)
            p.StandardOutput.ReadLine()
            InStepsDomain(Sub(steps) steps.Close(New List(Of String) From {"stubborn.exe"}))
            Dim ended = p.WaitForExit(10000)
            If Not ended Then p.Kill()
            Assert.True(ended)
        End Using
        Directory.Delete(dir, True)
    End Sub
End Class
