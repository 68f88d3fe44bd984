Namespace ZenriRen
''' <summary>
''' One row of ZenriRenUser: a user account of the five-sheet system.
''' </summary>
Public Class ClassZenriRenUser
    Public Property sn As Integer = -1
    Public Property account_name As String = "" '登录名
    Public Property full_name As String = ""
    Public Property dept_name As String = ""
    Public Property enabled As Boolean = True
    Public Property createDate As Date = Now
End Class
End Namespace
