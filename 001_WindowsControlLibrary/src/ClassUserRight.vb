' Holds one right as a tree node: children nests further rights, and rightID and belongTo start at
' -1. centersn, createDate and rightNameEn are left out of the output of XmlSerializer,
' JavaScriptSerializer and Json.NET.
Imports System.Xml.Serialization
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Public Class ClassUserRight
    Public Sub New()
        createDate = Now()
        rightNameCn = ""
        rightNameEn = ""
        rightID = -1
    End Sub
    ''' <summary>
    ''' Each instance starts with its own empty list, so children can be added without a null check.
    ''' </summary>
    Public Property children As New List(Of ClassUserRight)
    Public Property belongTo As Integer = -1
    Public Property upName As String = ""
    <XmlIgnore()>
    <ScriptIgnore()>
    <JsonIgnore()>
    Public Property centersn As Integer
    <XmlIgnore()>
    <ScriptIgnore()>
    <JsonIgnore()>
    Public Property createDate As Date = Now()
    <XmlIgnore()>
    <ScriptIgnore()>
    <JsonIgnore()>
    Public Property rightNameEn As String = ""
    Public Property rightNameCn As String = ""
    Public Property rightID As Integer = -1
    Public Property isVisible As Boolean
    Public Property isEnable As Boolean
End Class
