''' <summary>
''' Reads and writes values through a CommonDll.ClassIniOpr opened on the given name, keyed by
''' EnumINI member names. The constructor initialises the file from the enum, and then ReadIniValue
''' and WriteIni map each member to its key through GetIniSectionName.
''' </summary>
Public Class ClassIniManager
    Private iniOpr As CommonDll.ClassIniOpr
    Enum EnumINI
        serverIP
        serverPort
        oilAddValue
        oilSubValue
        overSpeedValue
        lowSpeedValue
        appCopyRight
        appDisplayTitle
        appGaodeKey
    End Enum
    Public Sub New(ByVal pName As String)
        Me.iniOpr = New CommonDll.ClassIniOpr(pName)
        ' Keys are the EnumINI member names, so renaming a member changes which key is read and
        ' written.
        Me.iniOpr.InitIniFile(GetType(EnumINI))
    End Sub
    Public Function ReadIniValue(ByVal inisec As EnumINI) As String
        Return Me.iniOpr.ReadINI(Me.GetIniSectionName(inisec), Nothing)
    End Function
    Public Function WriteIni(ByVal inisec As EnumINI, ByVal pvalue As String) As Long
        Return Me.iniOpr.WriteINI(Me.GetIniSectionName(inisec), pvalue)
    End Function
    Public Function GetIniDftValue(ByVal inisec As EnumINI) As String
        ' This reads no file: the member goes to its number and back again. For example,
        ' oilAddValue is 2, so the text "2" parses back to oilAddValue.
        Return CType([Enum].Parse(GetType(EnumINI), CStr(CInt(inisec))), String)
    End Function
    Public Function GetIniSectionName(ByVal iniSec As EnumINI) As String
        Return [Enum].GetName(GetType(EnumINI), iniSec)
    End Function
End Class
