' Reads and writes values in an INI file that is named after the program name passed to the
' constructor and kept in the application's directory, using the Windows private-profile API.
' ReadINI and WriteINI use the program name as the section and the caller's argument as the key.
' The W variants reverse this, using the argument as the section and the program name as the key,
' so the two pairs address different entries. InitIniFile seeds a new file by writing each name of
' an enum as an empty key through WriteINI. Failures are logged to the application log and become
' an empty string or a zero result.
Imports System.Text

Public Class ClassIniOpr
    ''' <summary>
    ''' This is the INI file's base name and, for ReadINI and WriteINI, also the section name; it is
    ''' set once in the constructor.
    ''' </summary>
    Private ProgramName As String = String.Empty

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (
    ByVal lpApplicationName As String,
    ByVal lpKeyName As String,
    ByVal lpDefault As String,
    ByVal lpReturnedString As String,
    ByVal nSize As Int32,
    ByVal lpFileName As String) As Int32
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (
    ByVal lpApplicationName As String,
    ByVal lpKeyName As String,
    ByVal lpString As String,
    ByVal lpFileName As String) As Int32

    Private Declare Unicode Function GetPrivateProfileStringW Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Unicode Function WritePrivateProfileStringW Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' pName is untyped, so it is converted to String when assigned.
    ''' </summary>
    Public Sub New(pName)
        ProgramName = pName
    End Sub

    Public Sub InitIniFile(enumType As Type)
        Try
            With My.Computer.FileSystem
                Dim fullPath As String = My.Application.Info.DirectoryPath & "\" & ProgramName & ".ini"
                ' Seeding happens only when the file is missing; an existing file is left as it is
                ' even if it lacks some enum names, and WriteINI creates the file on the first
                ' call.
                If Not .FileExists(fullPath) Then
                    Dim arrNames = System.Enum.GetNames(enumType)
                    For Each stname As String In arrNames
                        WriteINI(stname, "")
                    Next
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckIniFile")
        End Try
    End Sub
    Public Function ReadINI(Section As String, Optional cfullName As String = Nothing) As String
        Try
            Dim lpApplicationName As String '段落名
            Dim lpKeyName As String '列名
            Dim lpDefault As String '默认值
            Dim lpReturnedString As String '输出值
            Dim nSize As Int32

            lpApplicationName = ProgramName
            lpKeyName = Section
            'Config.ini文件必须在工程目录下
            Dim strDirectoryName = My.Application.Info.DirectoryPath
            Dim strFileName = ProgramName & ".ini"
            Dim cFullName1 = strDirectoryName & "\" & strFileName
            ' An explicit path overrides only the file location; the section stays ProgramName,
            ' and writes still go to the default file.
            If Not cfullName Is Nothing Then
                cFullName1 = cfullName
            End If
            Dim lpFileName As String = cFullName1
            Dim ascii As Encoding = Encoding.Default
            ' New Char(2048) allocates 2049 null characters, so the API gets a 2049-character
            ' buffer to fill.
            Dim cc() As Char = New Char(2048) {}
            lpReturnedString = New String(cc)
            lpDefault = String.Empty

            ' The API copies the value, or the empty default when the key is absent, into the
            ' string's buffer and null-terminates it; the returned count is not used.
            nSize = GetPrivateProfileString(lpApplicationName, lpKeyName, lpDefault, lpReturnedString, Len(lpReturnedString), lpFileName)
            Dim encoded As Byte() = Encoding.Default.GetBytes(lpReturnedString.ToCharArray)
            lpReturnedString = New String(ascii.GetChars(encoded))
            ' Cuts the text at the first null: for a stored value "abc" the null is at position 4
            ' and Left keeps 3 characters; for a missing key the null is at position 1 and Left
            ' keeps 0, giving an empty string.
            Return Left(lpReturnedString, InStr(lpReturnedString, Chr(0)) - 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadINI:" & Section)
        End Try

        Return String.Empty
    End Function

    Public Function WriteINI(Section As String, valueDefault As String) As Long
        Try
            Dim lpApplicationName, lpKeyName, lpDefault As String
            Dim strDirectoryName, strFileName, cFullName As String
            Dim lReturn As Long
            lpApplicationName = ProgramName
            lpKeyName = Section
            'Config.ini文件必须在工程目录下
            strDirectoryName = My.Application.Info.DirectoryPath
            strFileName = ProgramName & ".ini"
            cFullName = strDirectoryName & "\" & strFileName

            Dim cINiFile = My.Computer.FileSystem
            ' When the file is missing, an empty file is created first so the API writes into a
            ' file in the application directory; append mode means an existing file is never
            ' overwritten.
            If Not cINiFile.FileExists(cFullName) Then
                cINiFile.WriteAllText(cFullName, "", True)
            End If
            lpDefault = valueDefault
            ' A nonzero result means the API stored the value; if an exception is caught the
            ' function falls through and returns 0.
            lReturn = WritePrivateProfileString(lpApplicationName, lpKeyName, lpDefault, cFullName)
            Return lReturn
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteINI:" & Section & " " & valueDefault)
        End Try
    End Function
    Public Function ReadINIW(Section As String) As String
        Try
            Dim lpApplicationName As String = ProgramName ' 段落名
            Dim strFileName As String = My.Application.Info.DirectoryPath & "\" & ProgramName & ".ini"
            Dim cc() As Char = New Char(2048) {}
            Dim result As String

            result = New String(cc)
            ' Section and key are passed in the reverse order from ReadINI, so this reads key
            ' ProgramName inside section Section; the buffer and null trimming work as in ReadINI.
            GetPrivateProfileStringW(Section, lpApplicationName, "", result, Len(result), strFileName)

            Return Left(result, InStr(result, Chr(0)) - 1)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadINIW:" & Section)
        End Try

        Return String.Empty
    End Function
    Public Function WriteINIW(Section As String, lpDefault As String) As Long
        Dim lpApplicationName As String = ProgramName
        Dim strFileName As String = My.Application.Info.DirectoryPath & "\" & ProgramName & ".ini"
        Dim lReturn As Long
        Try

            ' Writes key ProgramName under section Section, matching ReadINIW; unlike WriteINI it
            ' does not create the file first, and after an exception the result is 0.
            lReturn = WritePrivateProfileStringW(Section, lpApplicationName, lpDefault, strFileName)
            Return lReturn
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteINIW:" & Section & "  " & lpDefault)
        End Try

    End Function

End Class
