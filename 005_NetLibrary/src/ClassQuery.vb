''' <summary>
''' Holds one query condition: an EnumQueryType, two strings that start empty, an integer, and an
''' EnumNextJoinOpr.
''' </summary>
Public Class ClassQuery
    Property qt As EnumQueryType
    Property fv As String = ""
    Property fn As String = ""
    Property idx As Integer
    '--以下为本次数据库2022.5.19加入
    <ComponentModel.Description("后续操作符")> Property jt As EnumNextJoinOpr
End Class
