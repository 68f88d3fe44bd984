Imports System.Threading
Imports CommonDll

Public Class IniTests
    Public Enum EnumTestKeys
        Host
        Port
    End Enum

    ''' <summary>
    ''' Each call gives a new temp path with a fresh GUID, so tests do not read files left by other
    ''' tests.
    ''' </summary>
    Private Shared Function NewIniPath(name As String) As String
        Return Path.Combine(Path.GetTempPath(), $"{name}-{Guid.NewGuid():N}.ini")
    End Function

    <Fact>
    Public Sub InitWritesEachEnumKeyIntoANewFileAndReadGetsWhatWriteWrote()
        Dim file = NewIniPath("init")
        Dim ini As New ClassIniOpr("prog")
        ' The file does not exist yet; InitIniFile creates it with a section named by the
        ' constructor's program name and one key per enum member.
        ini.InitIniFile(GetType(EnumTestKeys), file)
        Dim text = IO.File.ReadAllText(file)
        Assert.Contains("[prog]", text)
        Assert.Contains("Host", text)
        Assert.Contains("Port", text)

        ini.WriteINI("Host", "127.0.0.1", file)
        Assert.Equal("127.0.0.1", ini.ReadINI("Host", file))
        ' Port was created by InitIniFile but never given a value by WriteINI, so it reads as
        ' empty text.
        Assert.Equal("", ini.ReadINI("Port", file))
    End Sub

    <Fact>
    Public Sub AbsentFileSectionOrKeyReadsAsEmptyText()
        Dim file = NewIniPath("absent")
        Dim ini As New ClassIniOpr("prog")
        Assert.Equal("", ini.ReadINI("Host", file))
        IO.File.WriteAllText(file, "[other]" & vbLf & "Host=x" & vbLf & "[prog]" & vbLf & "Port=21" & vbLf)
        ' Host exists only under [other], so the reader looks only in its own section.
        Assert.Equal("", ini.ReadINI("Host", file))
        Assert.Equal("", New ClassIniOpr("third").ReadINI("Host", file))
        Assert.Equal("x", New ClassIniOpr("other").ReadINI("Host", file))
    End Sub

    <Fact>
    Public Sub NothingFileNameMeansTheProgramNameIniInTheRunningDir()
        Dim name = $"nothing{Guid.NewGuid():N}"
        Dim ini As New ClassIniOpr(name)
        Try
            ' With a Nothing file name both calls use the program name plus .ini in
            ' GetCurrentRunningDir.
            ini.WriteINI("Host", "h", Nothing)
            Assert.Equal("h", ini.ReadINI("Host", Nothing))
            ' The path is joined by plain concatenation, so this expects GetCurrentRunningDir to
            ' end with a separator.
            Assert.True(IO.File.Exists(GetCurrentRunningDir() + name & ".ini"))
        Finally
            IO.File.Delete(GetCurrentRunningDir() + name & ".ini")
        End Try
    End Sub

    <Fact>
    Public Sub IniManagerReadsEnumNamedKeysAndSeesTheFileChange()
        Dim name = $"manager{Guid.NewGuid():N}"
        Dim file = Path.Combine(GetCurrentRunningDir(), name & ".ini")
        Try
            Dim manager As New ClassIniManager(Of EnumTestKeys)(name, file)
            Dim changed As New ManualResetEventSlim
            Dim changedName As String = Nothing
            AddHandler manager.IniFileChange, Sub(f)
                                                  changedName = f
                                                  changed.Set()
                                              End Sub
            ' The handler is attached before the write, so the change made here is the one it
            ' waits for.
            IO.File.WriteAllText(file, $"[{name}]" & vbLf & "Host=10.0.0.1" & vbLf & "Port=8080" & vbLf)
            Assert.True(changed.Wait(10000))
            ' The event gives only the file name, not the full path.
            Assert.Equal(name & ".ini", changedName)
            Assert.Equal("8080", manager.ReadIniValue(EnumTestKeys.Port, file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
