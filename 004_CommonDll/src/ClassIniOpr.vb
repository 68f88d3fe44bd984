' Reads and writes key values in a single ini section named after the program, using IniParser
' with UTF-8 for every read and write. Each call resolves its own path: the given iniFileDir,
' which is a full file path, or the program name plus ".ini" in the running directory when it is
' empty. Write methods load the whole file, set one key and write the whole file back. Every
' failure is logged as Critical through ClassMyLog and swallowed, so reads then return an empty
' string.
Imports IniParser
Imports IniParser.Model
Imports System.IO

Public Class ClassIniOpr
#Region "字段"
    ''' <summary>
    ''' Used both for the default file name and as the one section that all keys live in.
    ''' </summary>
    Private ProgramName As String = String.Empty
    Private iniOpr As IniParser.FileIniDataParser
#End Region

    Sub New(pName)
        iniOpr = New IniParser.FileIniDataParser
        ProgramName = pName
    End Sub


    Public Sub InitIniFile(enumType As Type, Optional iniFileDir As String = "")
        Try
            Dim dirName = iniFileDir
            If String.IsNullOrEmpty(iniFileDir) Then
                dirName = GetCurrentRunningDir() + ProgramName & ".ini"
            End If
            ' An existing file is left as it is; only a missing one gets every enum name written
            ' as a key with an empty value, with one full file rewrite per name.
            If File.Exists(dirName) Then

            Else
                Dim pNames = [Enum].GetNames(enumType)
                For Each name In pNames
                    WriteINI(name, "", iniFileDir)
                Next
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckIniFile")
        End Try
    End Sub

    Public Function ReadINI(Section As String, Optional iniFileDir As String = "") As String
        Try

            Dim iniSec = ProgramName
            Dim iniDirName = iniFileDir
            If String.IsNullOrEmpty(iniFileDir) Then
                iniDirName = GetCurrentRunningDir() + ProgramName & ".ini"
            End If
            Dim readValue As IniData = iniOpr.ReadFile(iniDirName, System.Text.Encoding.UTF8)
            ' A key with no value comes back as Nothing and is returned as an empty string.
            Dim vl = readValue(iniSec)(Section)

            Return If(vl, String.Empty)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadINI:" & Section)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' 写INI文件
    ''' </summary>
    Public Function WriteINI(Section As String, valueDefault As String, Optional iniFileDir As String = "") As Long
        Try

            Dim iniSec = ProgramName
            Dim iniDirName = iniFileDir
            If String.IsNullOrEmpty(iniFileDir) Then
                iniDirName = GetCurrentRunningDir() + ProgramName & ".ini"
            End If
            ' Creating an empty file first lets ReadFile succeed on a new path, so the first write
            ' to a missing file still stores its key.
            If Not File.Exists(iniDirName) Then
                File.WriteAllText(iniDirName, "", System.Text.Encoding.UTF8)
            End If

            Dim readValue As IniData = iniOpr.ReadFile(iniDirName, System.Text.Encoding.UTF8)
            readValue(iniSec)(Section) = valueDefault

            iniOpr.WriteFile(iniDirName, readValue, System.Text.Encoding.UTF8)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteINI:" & Section & " " & valueDefault)
        End Try

        ' Reached after both a successful write and a caught exception, so the result is -1 on
        ' every path.
        Return -1
    End Function

    Public Function ReadINIW(Section As String, Optional iniFileDir As String = "") As String
        Try


            Dim iniSec = ProgramName
            Dim iniDirName = iniFileDir
            ' Unlike ReadINI, a Nothing path fails here on Length; the exception is caught and
            ' logged, giving an empty string.
            If iniFileDir.Length = 0 Then
                iniDirName = GetCurrentRunningDir() + ProgramName & ".ini"
            End If
            Dim readValue As IniData = iniOpr.ReadFile(iniDirName, System.Text.Encoding.UTF8)
            Return readValue.Sections(iniSec)(Section)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadINIW:" & Section)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' 写INI文件
    ''' </summary>
    Public Function WriteINIW(Section As String, lpDefault As String, Optional iniFileDir As String = "") As Long
        Try

            Dim iniSec = ProgramName
            Dim iniDirName = iniFileDir
            If iniFileDir.Length = 0 Then
                iniDirName = GetCurrentRunningDir() + ProgramName & ".ini"
            End If
            ' Unlike WriteINI, no empty file is created before reading.
            Dim readValue As IniData = iniOpr.ReadFile(iniDirName, System.Text.Encoding.UTF8)
            readValue.Sections(iniSec)(Section) = lpDefault
            iniOpr.WriteFile(iniDirName, readValue, System.Text.Encoding.UTF8)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteINIW:" & Section & "  " & lpDefault)
        End Try
        Return -1
    End Function
End Class
