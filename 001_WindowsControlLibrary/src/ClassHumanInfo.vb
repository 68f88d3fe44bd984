' Holds one person's record as plain properties with no behaviour or validation; deptSn, sn and
' centersn start at -1, text fields start empty and createDate starts at the construction time.
Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports NetLibrary
Public Class ClassHumanInfo
    Public Property orgCode As String = ""

    Public Property deptSn As Integer = -1

    Public Property sn As Integer = -1

    Public Property humanName As String = ""

    Public Property workCardID As String = ""

    Public Property sex As EnumSex = EnumSex.男

    Public Property companyName As String = ""

    Public Property photoDir As String = ""

    Public Property cardId As String = ""     '身份证号码

    Public Property phone As String = ""

    Public Property address As String = ""

    Public Property createDate As Date = Now

    Public Property centersn As Integer = -1

    Public Property memo As String = ""


End Class
