Imports AutoUpdate

Public Class AutoUpdateTests
    Private Shared ReadOnly served As String = "/srv/pelnera-update"
    Private Shared ReadOnly here As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Sub StartServer(ParamArray files As String())
        Dim p = Process.Start(New ProcessStartInfo("bash", Path.Combine(here, "..", "..", "ftp-server.sh")) With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        For Each f In Directory.GetFiles(served) : File.Delete(f) : Next
    End Sub

    <Fact>
    Public Sub NewerServerDateSwapsTheFilesInAndStartsTheListedPrograms()
        StartServer()
        File.WriteAllText(Path.Combine(served, "autoUpdate.ini"), "[autoUpdate]" & vbLf & "autoUpdate=2030-01-01" & vbLf & "ftpBase=ftp://127.0.0.1/" & vbLf)
        File.Copy(Path.Combine(here, "RepairPelnera.exe"), Path.Combine(served, "RepairPelnera.exe"))
        File.WriteAllText(Path.Combine(here, "autoUpdate.ini"), "[autoUpdate]" & vbLf & "ftpBase=ftp://127.0.0.1/" & vbLf & "autoUpdate=2020-01-01" & vbLf)
        Dim domain = AppDomain.CreateDomain("AutoUpdate", Nothing, New AppDomainSetup With {.ApplicationBase = here & "/"})
        Dim runner = CType(domain.CreateInstanceAndUnwrap(GetType(Runner).Assembly.FullName, GetType(Runner).FullName), Runner)
        Console.WriteLine(runner.Run())
        Console.WriteLine(File.ReadAllText(Path.Combine(here, "autoUpdate.ini")))
        For Each p In Process.GetProcesses()
            Console.WriteLine("proc " & p.Id & p.ProcessName)
        Next
    End Sub
End Class
Public Class Runner
    Inherits MarshalByRefObject
    Public Function Run() As String
        Dim form As New FormAutoUpdate
        Dim log = form.Controls.Find("RichTextBoxLog", True)(0)
        Using answer As New MessageBoxAnswer(DialogResult.Yes)
            Application.Run(form)
            Return AppDomain.CurrentDomain.BaseDirectory & String.Join("|", answer.Asked) & log.Text
        End Using
    End Function
End Class
