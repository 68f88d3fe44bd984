Imports RepairPelnera

Public Class RepairPelneraTests
    <Fact>
    Public Sub OkRemovesTheUserConfigFilesUnderPelneraExeFolders()
        Dim work = Path.Combine(Path.GetTempPath(), "repair-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Environment.CurrentDirectory = work
        Dim temp = My.Computer.FileSystem.SpecialDirectories.Temp
        Dim appData = Path.GetFullPath(temp.Remove(temp.Length - 4) & "Application Data")
        Dim target = Path.Combine(appData, "Company", "pelnera.exe_Url_" & Guid.NewGuid().ToString("N"), "1.0.0.0")
        Directory.CreateDirectory(target)
        File.WriteAllText(Path.Combine(target, "user.config"), "<configuration/>")
        Console.WriteLine(target)
        Dim form As New Form1
        Dim button = CType(form.Controls.Find("Button1", True)(0), Button)
        Dim log = form.Controls.Find("RichTextBoxLog", True)(0)
        AddHandler form.Shown, Sub()
                                   button.PerformClick()
                                   form.Close()
                               End Sub
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            Application.Run(form)
            Console.WriteLine(String.Join("|", answer.Asked))
        End Using
        Console.WriteLine(log.Text)
        Console.WriteLine(File.Exists(Path.Combine(target, "user.config")))
    End Sub
End Class
