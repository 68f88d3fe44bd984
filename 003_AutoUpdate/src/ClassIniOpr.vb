' Stores settings for one program in an INI file named after it in the application directory,
' through the kernel32 private-profile functions. The constructor sets the program name. Every
' later call uses that name both for the file name and as a section or key, so the object must be
' constructed before anything else runs. InitIniFile fills a missing file with one empty key per
' enum name by way of WriteINI, and ReadINI returns those values. The ANSI pair keeps keys under a
' section named after the program, while ReadINIW and WriteINIW swap the arguments, using the
' given name as the section and the program name as the key.
Imports System.Runtime.InteropServices

Public Class ClassIniOpr

#Region " Private declarations "
    ''' <summary>
    ''' Set only by the constructor and reused by every method as the file name and as a profile
    ''' section or key.
    ''' </summary>
    Private ProgramName As String = String.Empty

    'Makestringandnumericdatatypes
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" _
                  (ByVal lpApplicationName As String, _
                  ByVal lpKeyName As String, _
                  ByVal lpDefault As String, _
                  ByVal lpReturnedString As String, _
                  ByVal nSize As Int32, _
                  ByVal lpFileName As String) As Int32
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
                  (ByVal lpApplicationName As String, _
                  ByVal lpKeyName As String, _
                  ByVal lpString As String, _
                  ByVal lpFileName As String) As Int32

    'Makeallstrings
    Private Declare Unicode Function GetPrivateProfileStringW Lib "kernel32" _
     (ByVal lpApplicationName As String, _
          ByVal lpKeyName As String, _
          ByVal lpDefault As String, _
          ByVal lpReturnedString As String, _
          ByVal nSize As Int32, _
          ByVal lpFileName As String) As Int32
    Private Declare Unicode Function WritePrivateProfileStringW Lib "kernel32" Alias "WritePrivateProfileStringW" _
                  (ByVal lpApplicationName As String, _
                  ByVal lpKeyName As String, _
                  ByVal lpString As String, _
                  ByVal lpFileName As String) As Int32
#End Region

#Region " New "
    ''' <summary>
    ''' pName has no declared type, so any object is accepted and its string form is logged; for
    ''' example, "Updater" logs "Updaterstart at" followed by the current time.
    ''' </summary>
    Public Sub New(ByVal pName)
        My.Application.Log.WriteEntry(String.Format("{0}start at {1}", pName, Now))
        ProgramName = pName
    End Sub
#End Region

#Region " Init IniFile "
    Public Sub InitIniFile(ByVal enumType As System.Type)
        Try
            With My.Computer.FileSystem
                Dim sINIFilePath As String = My.Application.Info.DirectoryPath & "\" & ProgramName & ".ini"
                ' Keys are written only when the file is missing, so enum names added later never
                ' reach an existing file. With an enum of Url and Version, the new file gets a
                ' section named after the program holding Url= and Version=.
                If .FileExists(sINIFilePath) = False Then
                    Dim arry As String() = System.Enum.GetNames(enumType)
                    For Each key As String In arry
                        WriteINI(key, "")
                    Next
                End If
            End With

        Catch ex As Exception
            ' A failure is logged as critical and not rethrown, so callers carry on without a
            ' filled-in file.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckIniFile")
        End Try

    End Sub
#End Region

#Region " ReadINI "
    Public Function ReadINI(ByVal Section As String, Optional ByVal cfullName As String = Nothing) As String

        Dim lpApplicationName As String = ProgramName
        Dim strINIFileName = ProgramName & ".ini"
        Dim sINIFilePath As String = My.Application.Info.DirectoryPath & "\" & strINIFileName

        ' A full path replaces the whole default path, but the section is still the program name.
        If cfullName IsNot Nothing Then
            sINIFilePath = cfullName
        End If

        Dim r As Integer
        Dim sdefault As String

        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default

        'allcharacters()containsthevaluesbydefault
        Dim chars() As Char = New Char(2048) {}

        ' chars() is converted to a Byte array(ss), then converted back into a .NET String( s ) using the unicode encoding.
        ' since we don't change the bytes the result is that we have encoded the Char buffer from ASCII to Unicode
        Dim byteArray() As Byte
        ' The buffer holds 2049 null characters, because New Char(2048) sets the upper bound, and
        ' its length is passed as nSize, so the API truncates longer values.
        Dim sAns As String = New String(chars)
        sdefault = String.Empty
        r = GetPrivateProfileString(lpApplicationName, Section, sdefault, sAns, Len(sAns), sINIFilePath)
        ' Both steps use the system default code page, so text that code page can represent comes
        ' back unchanged.
        byteArray = System.Text.Encoding.Default.GetBytes(sAns.ToCharArray)
        sAns = New String(encoding.GetChars(byteArray))
        ' InStr is 1-based, so the value ends one character before the first null: "abc" followed
        ' by nulls gives InStr 4 and Left 3. A missing key yields the empty default, so InStr is 1
        ' and the result is an empty string.
        Return Left(sAns, InStr(sAns, Chr(0)) - 1)
    End Function
#End Region

#Region " WriteINI "
    Public Function WriteINI(ByVal Section As String, ByVal valueDefault As String) As Long
        Dim lpApplicationName As String = ProgramName
        Dim strINIFileName = ProgramName & ".ini"
        Dim sINIFilePath As String = My.Application.Info.DirectoryPath & "\" & strINIFileName
        Dim r As Long

        With My.Computer.FileSystem
            ' The file is created empty before the API call. The returned value is non-zero on
            ' success and zero on failure.
            If .FileExists(sINIFilePath) = False Then
                .WriteAllText(sINIFilePath, "", True)
            End If
        End With

        r = WritePrivateProfileString(lpApplicationName, Section, valueDefault, sINIFilePath)
        Return r
    End Function
#End Region

#Region " Readuniencoderw "
    Public Function ReadINIW(ByVal Section As String) As String
        Dim lpApplicationName As String = ProgramName
        Dim strINIFileName = ProgramName & ".ini"
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Unicode
        'allcharacters()containsthevaluesbydefault
        Dim chars() As Char = New Char(2048) {}
        ' chars() is converted to a Byte array(ss), then converted back into a .NET String( s ) using the unicode encoding.
        ' since we don't change the bytes the result is that we have encoded the Char buffer from ASCII to Unicode
        Dim byteArray() As Byte
        Dim sAns As String = New String(chars)
        Dim sDefault As String = ""
        ' Unlike ReadINI, Section is passed as the section name and the program name as the key,
        ' so this reads values written by WriteINIW, not by WriteINI.
        GetPrivateProfileStringW(Section, lpApplicationName, sDefault, sAns, Len(sAns), My.Application.Info.DirectoryPath & "\" & strINIFileName)
        ' Encoding to UTF-16 and decoding with the same encoding leaves the characters as they
        ' were.
        byteArray = encoding.GetBytes(sAns.ToCharArray)
        sAns = New String(encoding.GetChars(byteArray))
        Return Left(sAns, InStr(sAns, Chr(0)) - 1)
    End Function
#End Region

#Region " Writeuniencoderw "
    Public Function WriteINIW(ByVal Section As String, ByVal lpDefault As String) As Long
        Dim lpApplicationName As String = ProgramName
        Dim strINIFileName = ProgramName & ".ini"
        Dim r As Long
        ' Uses the same swapped argument order as ReadINIW. Unlike WriteINI, no empty file is
        ' created beforehand.
        r = WritePrivateProfileStringW(Section, lpApplicationName, lpDefault, My.Application.Info.DirectoryPath & "\" & strINIFileName)
        Return r
    End Function
#End Region
End Class
