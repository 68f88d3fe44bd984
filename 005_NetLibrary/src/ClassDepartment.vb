' Maps the department table to ClassDepartment objects and back by building SQL text and passing
' it to the shared CommonDll helpers. ClassDepartmentManager implements InterfaceSqlCommonNew for
' ClassDepartment. Reads go through GetListFromReader or GetClassFromReader with a tag naming the
' caller for logging, and writes go through SqlExecuteNonQuery. Text values are trimmed and passed
' through QuoteSql before being placed inside quotes, while integer values are formatted directly.
' The write methods log any exception and return -1, so callers must check the returned count
' rather than catch.
Imports System.Data.SqlClient
Imports CommonDll

#Region "AUTO GENERATED START"
Public Class ClassDepartmentManager
    Implements InterfaceSqlCommonNew(Of ClassDepartment)
    ''' <summary>
    ''' Both connection-based reader wrappers pass the tag unchanged, so a failure inside the helper
    ''' is logged under the caller's name.
    ''' </summary>
    Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDepartment) Implements InterfaceSqlCommonNew(Of ClassDepartment).GetListFromReader
        Return GetListFromDataReader(Of ClassDepartment)(sqlConn, cmdTxt, tag)
    End Function
    Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDepartment Implements InterfaceSqlCommonNew(Of ClassDepartment).GetClassFromReader
        Return GetClassFromDataReader(Of ClassDepartment)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Used when the caller already holds an open reader; here the log tag is fixed rather than
    ''' supplied.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDepartment Implements InterfaceSqlCommonNew(Of ClassDepartment).GetClassFromReader
        Return GetClassFromDataReader(Of ClassDepartment)(r, "ClassDepartmentManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Inserts a new row and returns the SqlExecuteNonQuery result, or -1 after logging if building
    ''' or running the statement throws. sn is not written, and createDate comes from Now rather
    ''' than from t.createDate.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassDepartment) As Integer Implements InterfaceSqlCommonNew(Of ClassDepartment).Insert
        Try
            With t
                ' belongTo and companySn go in unquoted as integers. disabled goes through Trim
                ' without QuoteSql and is placed in quotes. Now is turned into text by the current
                ' culture.
                Dim sqlStr As String = String.Format("INSERT INTO department
                ( code, deptName, parentCode, description, remark, ownerOrgCode, ownerUserCode, belongTo, companySn, disabled, 
                creator, createDate)
VALUES   ( '{0}','{1}','{2}','{3}','{4}','{5}',
'{6}',{7},{8},'{9}','{10}','{11}')",
        QuoteSql(Trim(.code)), QuoteSql(Trim(.deptName)), QuoteSql(Trim(.parentCode)), QuoteSql(Trim(.description)), QuoteSql(Trim(.remark)), QuoteSql(Trim(.ownerOrgCode)), QuoteSql(Trim(.ownerUserCode)), .belongTo, .companySn, Trim(.disabled), QuoteSql(Trim(.creator)), Now)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDepartmentManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every column of the row whose sn equals t.sn, including createDate, which is reset
    ''' to Now on each update.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassDepartment) As Integer Implements InterfaceSqlCommonNew(Of ClassDepartment).Update
        Try
            With t
                Dim sqlStr As String = String.Format("UPDATE  department
SET         code ='{0}', deptName ='{1}', parentCode ='{2}', description ='{3}',
remark ='{4}', ownerOrgCode ='{5}', ownerUserCode ='{6}', belongTo ={7}, 
                companySn ={8}, disabled ='{9}', creator ='{10}', createDate ='{11}' where sn={12}",
        QuoteSql(Trim(.code)), QuoteSql(Trim(.deptName)), QuoteSql(Trim(.parentCode)), QuoteSql(Trim(.description)), QuoteSql(Trim(.remark)), QuoteSql(Trim(.ownerOrgCode)), QuoteSql(Trim(.ownerUserCode)), .belongTo, .companySn, Trim(.disabled), QuoteSql(Trim(.creator)), Now, .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDepartmentManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sets one column chosen at run time. The name is wrapped in brackets with any ] doubled, so
    ''' colName a]b becomes [a]]b]. The value is always written as quoted text, so converting it to
    ''' the column's type is left to the database.
    ''' </summary>
    Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim sqlStr As String = String.Format("UPDATE  department SET {0} ='{1}'  where sn={2}", "[" & colName.Replace("]", "]]") & "]", QuoteSql(Trim(colVal)), sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDepartmentManager_ UpdateByColumn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches only on t.sn; the other fields of t are ignored.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassDepartment) As Integer Implements InterfaceSqlCommonNew(Of ClassDepartment).Delete
        Try
            Dim sqlStr As String = String.Format("delete from department where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDepartmentManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Satisfies the interface without touching the database and always reports 0.
    ''' </summary>
    Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDepartment).DeleteByFlag
        Return 0
    End Function
    ''' <summary>
    ''' An empty creator adds no creator filter. belongTo = -2 replaces the whole statement, so it
    ''' returns every department and drops any creator filter built on the line above. creator must
    ''' not be Nothing, because .Length is read directly.
    ''' </summary>
    Public Function GetListByBelongTo(sqlCon As IDbConnection, belongTo As Integer, creator As String) As List(Of ClassDepartment)
        Dim sqlStr As String = String.Format("select * from department where belongTo={0}", belongTo)
        If creator.Length > 0 Then sqlStr = String.Format("{0} and creator='{1}'", sqlStr, QuoteSql(creator))
        If belongTo = -2 Then
            sqlStr = "select * from department"
        End If
        Return GetListFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetListByBelongTo")
    End Function
    ''' <summary>
    ''' Same as GetListByBelongTo but without the creator filter; it reuses that method's log tag.
    ''' </summary>
    Public Function GetListByBelongToNotUse(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassDepartment)
        Dim sqlStr As String = String.Format("select * from department where belongTo={0}", belongTo)
        If belongTo = -2 Then
            sqlStr = "select * from department"
        End If
        Return GetListFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetListByBelongTo")
    End Function
    ''' <summary>
    ''' Private interface implementations can only be called through an InterfaceSqlCommonNew
    ''' reference. The integer overload forwards to the belongTo lookup, and the string overload
    ''' below returns Nothing.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassDepartment) Implements InterfaceSqlCommonNew(Of ClassDepartment).GetListByFlag
        Return GetListByBelongToNotUse(sqlCon, belongTo)
    End Function
    Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDepartment) Implements InterfaceSqlCommonNew(Of ClassDepartment).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' The interface's string lookup matches on the code column, and it logs under the tag
    ''' GetClassByCode.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, code As String) As ClassDepartment Implements InterfaceSqlCommonNew(Of ClassDepartment).GetClassByFlag
        Dim sqlStr As String = String.Format("select * from department where code='{0}'", QuoteSql(code))
        Return GetClassFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetClassByCode")
    End Function
    ''' <summary>
    ''' Asks for a single department by parentCode even though several rows may share one; which row
    ''' comes back depends on the helper and the database's row order.
    ''' </summary>
    Public Function GetClassByParentCode(sqlCon As IDbConnection, parentCode As String) As ClassDepartment
        Dim sqlStr As String = String.Format("select * from department where parentCode='{0}'", QuoteSql(parentCode))
        Return GetClassFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetClassByParentCode")
    End Function
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassDepartment
        Dim sqlStr As String = String.Format("select * from department where sn={0}", id)
        Return GetClassFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetClassById")
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassDepartment Implements InterfaceSqlCommonNew(Of ClassDepartment).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function


    ''' <summary>
    ''' Whatever the parameter name suggests, centersn is compared to the creator column as text,
    ''' and the newest createDate wins; for example, centersn 7 produces creator='7'.
    ''' </summary>
    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDepartment Implements InterfaceSqlCommonNew(Of ClassDepartment).GetLast
        Dim sqlStr As String = String.Format("select top 1 * from department where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, sqlStr, "ClassDepartmentManager_ GetLast")
    End Function

    ''' <summary>
    ''' Doubles single quotes, so O'Neil becomes O''Neil inside a quoted literal; Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function QuoteSql(value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

End Class

''' <summary>
''' Data holder whose property names match the department columns used in the SQL above. Text
''' properties default to empty strings, and belongTo and companySn default to -1.
''' </summary>
Public Class ClassDepartment
#Region "Public Members"
    ''' <summary>
    ''' sn is the key used by Update, Delete and GetClassById; Insert does not write it.
    ''' </summary>
    Public Property sn As Integer
    Public Property code As String = ""
    Public Property deptName As String = ""
    Public Property parentCode As String = ""
    Public Property description As String = ""
    Public Property remark As String = ""
    Public Property ownerOrgCode As String = ""
    Public Property ownerUserCode As String = ""
    Public Property belongTo As Integer = -1
    Public Property companySn As Integer = -1
    Public Property disabled As Boolean
    Public Property creator As String = ""
    ''' <summary>
    ''' Defaults to the moment the object is built, but Insert and Update write Now instead.
    ''' </summary>
    Public Property createDate As Date = Now
#End Region
#Region "Private Members"
#End Region

End Class
#End Region
