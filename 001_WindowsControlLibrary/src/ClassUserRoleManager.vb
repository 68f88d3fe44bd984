' Reads and writes userRole rows and their links, through userRoleRelate to centersn values and
' through userRoleRightRelate to rights. Most operations come in pairs: the overload taking a
' connection string opens its own connection in a Using block, calls the overload taking an
' IDbConnection, and on any exception logs it as Critical and returns Nothing or -1. The
' IDbConnection overloads expect an open connection and catch nothing themselves. Rows are mapped
' to ClassUserRole by NetLibrary.ModuleSql helpers, and role types are filtered in memory after
' the rows are loaded, not in SQL.
Imports System.Windows
Imports CommonDll
Imports NetLibrary

Public Class ClassUserRoleManager
    Implements InterfaceSqlCommonNew(Of ClassUserRole)


    ''' <summary>
    ''' Any exception while opening or querying is logged and becomes Nothing, so callers must check
    ''' the result before use.
    ''' </summary>
    Public Function GetUserRoleByCentersn(dbStr As String, centersn As Integer) As ClassUserRole
        Try
            Using sqlcon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()

                ' Returning inside Using still disposes the connection before the value reaches
                ' the caller.
                Return Me.GetUserRoleByCentersn(sqlcon, centersn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetUserRoleByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetUserRoleByCentersn(sqlCon As IDbConnection, centersn As Integer) As ClassUserRole

        ' centersn is an Integer, so the concatenated text holds only digits and an optional minus
        ' sign. If several relate rows match, GetClassFromDataReader decides which single role
        ' comes back.
        Dim cmdtxt = "SELECT     userRole.*  " &
                     " FROM         userRole INNER JOIN    userRoleRelate ON userRole.roleID = userRoleRelate.roleID " &
                     " WHERE     (userRoleRelate.Centersn = " & centersn & ")"

        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlCon, cmdtxt, "ClassUserRoleManager_ GetUserRoleByCentersn")

    End Function

    ''' <summary>
    ''' centersnList is one comma-separated string, for example "3,5,8", placed inside an IN list.
    ''' </summary>
    Public Function GetUserRoleListByCentersnList(dbStr As String, centersnList As String) As List(Of ClassUserRole)
        Try
            Using sqlcon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()

                Return Me.GetUserRoleListByCentersnList(sqlcon, centersnList)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetUserRoleListByCentersnList")
        End Try
        Return Nothing
    End Function
    Public Function GetUserRoleListByCentersnList(sqlCon As IDbConnection, centersnList As String) As List(Of ClassUserRole)

        ' Keeps only digits, commas, minus signs and spaces, so "12, 7;x" becomes "12, 7". A
        ' Nothing argument becomes empty, which leaves "in ( )" in the command text.
        Dim safeList As String = New String(If(centersnList, "").Where(Function(ch) Char.IsDigit(ch) OrElse ch = ","c OrElse ch = "-"c OrElse ch = " "c).ToArray())
        ' Unlike the single lookup, this also selects userRoleRelate.Centersn, so each mapped role
        ' can carry the centersn it was found for; a role linked to two centersn values comes back
        ' twice.
        Dim cmdtxt = "SELECT     userRole.*,userRoleRelate.Centersn " &
                     " FROM         userRole INNER JOIN    userRoleRelate ON userRole.roleID = userRoleRelate.roleID " &
                     " WHERE userRoleRelate.Centersn in ( " & safeList & ")"

        Dim roles As List(Of ClassUserRole) = NetLibrary.ModuleSql.GetListFromDataReader(Of ClassUserRole)(sqlCon, cmdtxt, "ClassUserRoleManager_ GetUserRoleListByCentersnList")
        Return roles

    End Function

    ''' <summary>
    ''' Returns -1 on any exception; otherwise the count that SqlExecuteNonQuery returns for the
    ''' delete.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassUserRole) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Delete(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function DeleteByRoleID(dbStr As String, RoleID As Integer) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                ' Goes through DeleteByFlag, which deletes by roleID just as Delete does with
                ' t.roleID.
                Return DeleteByFlag(sqlcon, RoleID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ DeleteByRoleID")
        End Try
        Return -1
    End Function
    Public Function GetClassByRoleID(dbStr As String, roleID As Integer) As ClassUserRole
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByRoleID(sqlcon, roleID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetClassByRoleID")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByRoleID(sqlCon As IDbConnection, roleID As Integer) As ClassUserRole
        ' roleID is an Integer, so the command text holds only digits; the row with that roleID is
        ' mapped, or whatever GetClassFromDataReader yields when none exists.
        Dim cmdstr As String = "select * from userRole where roleID=" & roleID
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlCon, cmdstr, "ClassUserRoleManager_ GetClassByRoleID")
    End Function

    Public Function GetClassByCentersn(dbStr As String, centersn As Integer) As ClassUserRole
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByCentersn(sqlcon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetClassByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same join and filter as GetUserRoleByCentersn, so the two return the same role for the same
    ''' centersn.
    ''' </summary>
    Public Function GetClassByCentersn(sqlCon As IDbConnection, centersn As Integer) As ClassUserRole
        Dim cmdstr As String = "SELECT  userRole.* " &
                               " FROM  userRole INNER JOIN  userRoleRelate ON userRole.roleID = userRoleRelate.roleID " &
                               " where userRoleRelate.centerSn = " & centersn
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlCon, cmdstr, "ClassUserRoleManager_ GetClassByCentersn")
    End Function

    Public Function GetClassByRoleNameEn(dbStr As String, roleNameEn As String) As ClassUserRole
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByRoleNameEn(sqlcon, roleNameEn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetClassByRoleNameEn")
        End Try
        Return Nothing

    End Function
    Public Function GetClassByRoleNameEn(sqlCon As IDbConnection, roleNameEn As String) As ClassUserRole
        ' Trims the name and doubles single quotes, so a'b becomes a''b and stays inside the
        ' quoted literal. Trim turns Nothing into an empty string.
        Dim cmdstr As String = "select * from userRole where roleNameEn='" & Trim(roleNameEn).Replace("'", "''") & "'"
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlCon, cmdstr, "ClassUserRoleManager_ GetClassByRoleNameEn")

    End Function

    Public Function GetClassByRoleType(dbStr As String, roleType As EnumUserRoleType) As List(Of ClassUserRole)
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByRoleType(sqlcon, roleType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetClassByRoleNameEn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByRoleType(sqlCon As IDbConnection, roleType As EnumUserRoleType) As List(Of ClassUserRole)
        ' Loads every role and then keeps those whose roleTypeList contains roleType; with lists
        ' {1,3} and {2}, roleType 3 keeps only the first role.
        Dim cmdstr As String = "select * from userRole"
        Dim r As List(Of ClassUserRole) = NetLibrary.ModuleSql.GetListFromDataReader(Of ClassUserRole)(sqlCon, cmdstr, "ClassUserRoleManager_ GetClassByRoleType")

        ' A Nothing or empty result is passed back unchanged, so the caller may get Nothing here
        ' rather than an empty list.
        If r Is Nothing OrElse r.Count = 0 Then Return r
        Dim u = (From c In r Select c Where c.roleTypeList.IndexOf(roleType) <> -1)
        Return u.ToList

    End Function

    ''' <summary>
    '''  权限部分
    ''' </summary>
    Public Function GetListByRight(dbStr As String, rightID As Integer) As List(Of ClassUserRole)
        Try
            Using sqlcon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                ' GetListByFlag treats the integer as a rightID and joins through
                ' userRoleRightRelate, so this returns every role granted that right.
                Return Me.GetListByFlag(sqlcon, rightID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetListByRight")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing on failure, while the connection overload returns an empty list when no name
    ''' matches.
    ''' </summary>
    Public Function GetListByRoleNameCnLike(dbStr As String, roleNameCn As String) As List(Of ClassUserRole)
        Try
            Using sqlcon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByRoleNameCnLike(sqlcon, roleNameCn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ GetListByRoleNameCnLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns -1 on any exception; otherwise the count from the INSERT.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassUserRole) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Insert(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassUserRole) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Update(sqlcon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUserRoleManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' These three members meet InterfaceSqlCommonNew by passing straight to ModuleSql, the last
    ''' tagging its log entries with a fixed name.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As System.Data.IDbConnection, cmdTxt As String, tag As String) As System.Collections.Generic.List(Of ClassUserRole) Implements InterfaceSqlCommonNew(Of ClassUserRole).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of ClassUserRole)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As System.Data.IDbConnection, cmdTxt As String, tag As String) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(r As System.Data.IDataReader) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassUserRole)(r, "ClassUserRoleManager_ GetClassFromReader")
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassUserRole) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRole).Insert
        ' The names are trimmed and their quotes doubled. The roleType column is always written as
        ' 0, and createDate takes Now rather than t.createDate. roleTypeListStr is built only from
        ' integers joined by commas, so it holds no quote. Now is written as yyyy-MM-dd HH:mm:ss,
        ' whatever the current culture.
        Dim cmdTxt As String = String.Format("INSERT INTO userRole " & vbCrLf &
                                             "                       (roleNameCn, roleNameEn, roleType, createDate,roleTypeListStr) " & vbCrLf &
                                             "             VALUES('{0}' ,'{1}' ,0,'{2}','{3}' ) ", Trim(t.roleNameCn).Replace("'", "''"), Trim(t.roleNameEn).Replace("'", "''"), Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), t.roleTypeListStr)
        ' The new row's roleID is not read back, so t.roleID keeps its old value, -1 for a role
        ' built by the constructor.
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassUserRole) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRole).Update
        ' Same trimming and quote doubling as Insert; createDate is set to the current time rather
        ' than t.createDate. Only the row whose roleID equals t.roleID changes, so a role still
        ' holding the constructor's -1 matches no row.
        Dim cmdTxt As String = String.Format("UPDATE    userRole " & vbCrLf &
                                             "                 SET  roleNameCn ='{0}', roleNameEn ='{1}', roleTypeListStr ='{2}', createDate ='{3}' where roleID={4}", Trim(t.roleNameCn).Replace("'", "''"), Trim(t.roleNameEn).Replace("'", "''"), t.roleTypeListStr, Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), t.roleID)


        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassUserRole) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRole).Delete
        ' Only t.roleID is read. Rows in userRoleRelate and userRoleRightRelate that name this
        ' role are not deleted here.
        Dim cmdTxt As String = "delete from userRole where roleID=" & t.roleID
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, RoleID As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRole).DeleteByFlag
        ' Same statement as Delete, taking the roleID directly instead of from a ClassUserRole.
        Dim cmdTxt As String = "delete from userRole where roleID=" & RoleID
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, rightID As Integer) As List(Of ClassUserRole) Implements InterfaceSqlCommonNew(Of ClassUserRole).GetListByFlag

        ' A role appears once per userRoleRightRelate row naming both it and rightID.
        Dim cmdtxt = "SELECT userRole.* " &
                     " FROM  userRole INNER JOIN  userRoleRightRelate ON userRole.roleID = userRoleRightRelate.roleID " &
                     " where userRoleRightRelate.rightID=" & rightID

        Dim roles As List(Of ClassUserRole) = NetLibrary.ModuleSql.GetListFromDataReader(Of ClassUserRole)(sqlCon, cmdtxt, "ClassUserRoleManager_ GetListByRight")
        Return roles
    End Function
    Public Function GetListByRoleNameCnLike(sqlCon As IDbConnection, roleNameCn As String) As List(Of ClassUserRole) Implements InterfaceSqlCommonNew(Of ClassUserRole).GetListByFlag
        Dim roles As New List(Of ClassUserRole)
        Using cmd As IDbCommand = sqlCon.CreateCommand()
            ' The pattern goes in as a bound parameter, but % and _ inside roleNameCn still act as
            ' LIKE wildcards.
            cmd.CommandText = "select * from userRole where roleNameCn like @roleNameCn"
            ' Trim turns Nothing into an empty string, so the pattern becomes "%%" and matches
            ' every non-null roleNameCn.
            NetLibrary.ModuleSql.AddIdbSQLParameter("@roleNameCn", "%" & Trim(roleNameCn) & "%", cmd)
            ' Reads the rows one at a time through the single-reader GetClassFromReader overload,
            ' and any row that maps to Nothing is skipped.
            Using r As IDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim role = GetClassFromReader(r)
                    If role IsNot Nothing Then roles.Add(role)
                End While
            End Using
        End Using
        Return roles
    End Function
End Class
