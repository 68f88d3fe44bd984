Imports RepairPelnera

''' <summary>
''' Form1's button, clicked as a user would, with its question answered. The form looks in the per-user local
''' application data folder, where user.config files live; the test plants them there and removes them after.
''' </summary>
Public Class RepairPelneraTests
    ''' <summary>
    ''' Click plants each given relative path as a small config file under a new folder in the local
    ''' application data directory. It then runs Form1 with its button clicked and returns the
    ''' planted paths that still exist afterwards. The files array is overwritten with full paths,
    ''' which is why both tests pass a clone of planted.
    ''' </summary>
    Private Shared Function Click(answer As DialogResult, ParamArray files As String()) As List(Of String)
        Dim saved = Environment.CurrentDirectory
        ' Each run works in its own new folder under the temp path, and the Finally block restores
        ' the previous working directory.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "repair-" & Guid.NewGuid().ToString("N"))).FullName
        ' The GUID suffix gives every run a folder name of its own, and the Finally block deletes
        ' that folder with everything left in it.
        Dim company = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Company" & Guid.NewGuid().ToString("N"))
        Try
            For i = 0 To files.Length - 1
                files(i) = Path.Combine(company, files(i))
                Directory.CreateDirectory(Path.GetDirectoryName(files(i)))
                File.WriteAllText(files(i), "<configuration/>")
            Next
            Dim form As New Form1
            Dim button = CType(form.Controls.Find("Button1", True)(0), Button)
            ' The click happens once the form is shown and its message loop is running, so the
            ' question can be answered while it is open. Closing the form afterwards lets
            ' Application.Run return.
            AddHandler form.Shown, Sub()
                                       button.PerformClick()
                                       form.Close()
                                   End Sub
            ' The answerer must be started before Application.Run, because the question appears
            ' during the run. Exactly one box, captioned RepairPelnera, must have been answered.
            Using answers As New MessageBoxAnswer(answer)
                Application.Run(form)
                Assert.Equal({"RepairPelnera"}, answers.Asked)
            End Using
            Return files.Where(AddressOf File.Exists).Select(Function(f) f.Substring(company.Length + 1)).ToList()
        Finally
            Environment.CurrentDirectory = saved
            If Directory.Exists(company) Then Directory.Delete(company, True)
        End Try
    End Function

    ''' <summary>
    ''' Two user.config files sit under a pelnera.exe folder in different version folders, a
    ''' non-config file sits beside one of them, and one user.config sits under a different exe's
    ''' folder.
    ''' </summary>
    Private Shared ReadOnly planted As String() = {
        "pelnera.exe_Url_abc/1.0.0.0/user.config",
        "pelnera.exe_Url_abc/1.0.0.1/user.config",
        "pelnera.exe_Url_abc/1.0.0.0/other.txt",
        "other.exe_Url_def/1.0.0.0/user.config"}

    <Fact>
    Public Sub OkRemovesTheUserConfigFilesUnderPelneraExeFolders()
        ' Only the two user.config files under the pelnera.exe folder may go; the other two files
        ' must survive.
        Assert.Equal({"pelnera.exe_Url_abc/1.0.0.0/other.txt", "other.exe_Url_def/1.0.0.0/user.config"}, Click(DialogResult.OK, CType(planted.Clone(), String())))
    End Sub

    <Fact>
    Public Sub CancelRemovesNothing()
        ' After Cancel, all four files must remain, in planted order.
        Assert.Equal(planted, Click(DialogResult.Cancel, CType(planted.Clone(), String())))
    End Sub
End Class
