Public Class ClassIniManager
    Private iniOpr As WindowsControlLibrary.ClassIniOpr
    Public Sub New(pName As String)
        iniOpr = New WindowsControlLibrary.ClassIniOpr(pName)
        iniOpr.InitIniFile(GetType(EnumINI))
    End Sub
    ''' <summary>
    ''' Each member names one setting key; reads and writes only reach these keys.
    ''' </summary>
    Public Enum EnumINI
        serverIP
        serverPort
        oilAddValue
        oilSubValue
        overSpeedValue
        lowSpeedValue
        appCopyRight
        appDisplayTitle
    End Enum
    Public Function ReadIniValue(inisec As EnumINI) As String
        Dim iniSecname As String = GetIniSectionName(inisec)
        Dim value As String = iniOpr.ReadINI(iniSecname, Nothing)
        Return value
    End Function

    ''' <summary>
    ''' 写配置值
    ''' </summary>
    Public Function WriteIni(inisec As EnumINI, pvalue As String) As Long
        Return iniOpr.WriteINI(GetIniSectionName(inisec), pvalue)
    End Function
    Public Function GetIniDftValue(inisec As EnumINI) As String
        Return [Enum].Parse(GetType(EnumINI), inisec)
    End Function
    ''' <summary>
    ''' The key is the member's name, so serverPort gives "serverPort". Renaming a member changes
    ''' which INI entry is read and written.
    ''' </summary>
    Public Function GetIniSectionName(iniSec As EnumINI) As String
        Return [Enum].GetName(GetType(EnumINI), iniSec)
    End Function
End Class
