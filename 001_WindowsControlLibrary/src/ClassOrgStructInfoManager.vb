' Reads and writes rows of the orgStrucInfo table as ClassOrgStructInfo objects and assembles them
' into department trees. Most operations come in pairs. The overload taking a connection string
' opens a connection, hands it to the overload taking an IDbConnection, and disposes it when that
' returns, so callers can share one open connection by using the second form directly. Every row
' read goes through GetClassFromReader. The org-code queries treat rows whose belongTo is -1 as
' roots, and BatchSubOrgStructInfo hangs the other rows beneath them by matching belongTo to
' deptSn; failures are logged and turned into -1 or Nothing instead of being thrown.
Imports System.Data
Imports NetLibrary.ModuleSql
Public Class ClassOrgStructInfoManager
    Implements InterfaceSqlCommon(Of ClassOrgStructInfo)
    ''' <summary>
    ''' Opens its own connection for the delete. The inner overload already catches its own errors,
    ''' so this Catch mostly sees failures to create or open the connection, and it returns -1 in
    ''' that case.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Delete
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes by t.deptSn alone and ignores the other fields of t. The value is formatted straight
    ''' into the statement, whatever SqlExecuteNonQuery returns is passed back, and any exception
    ''' gives -1.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Delete
        Try
            Dim sql As String = String.Format("delete from orgStrucInfo where deptSn={0}", t.deptSn)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Serves the interface's DeleteByFlag for a connection string and forwards to DeleteByDeptSn.
    ''' Its effect is the same as Delete with an object whose deptSn matches.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, deptSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).DeleteByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByDeptSn(sqlCon, deptSn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ DeleteByDeptSn")
        End Try
        Return -1
    End Function
    Public Function DeleteByDeptSn(sqlCon As IDbConnection, deptSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).DeleteByFlag
        Try
            Dim sql As String = String.Format("delete from orgStrucInfo where deptSn={0}", deptSn)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ DeleteByDeptSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Forwards to GetClassByDeptSn on a connection that is disposed as soon as the result comes
    ''' back.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, deptSn As Integer) As ClassOrgStructInfo Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetClassByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByDeptSn(sqlCon, deptSn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetClassByDeptSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The Return inside the While exits on the first successful Read, and the Using still disposes
    ''' the reader, so at most one row is turned into an object. No row, a Nothing from
    ''' GetClassFromReader, or an exception all end in Nothing.
    ''' </summary>
    Public Function GetClassByDeptSn(sqlCon As IDbConnection, deptSn As Integer) As ClassOrgStructInfo Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetClassByFlag
        Try
            Dim sql As String = String.Format("select * from orgStrucInfo where deptSn={0}", deptSn)
            Using row As IDataReader = SqlGetReader(sqlCon, sql, "ClassOrgStructInfoManager_ GetClassByDeptSn")
                While row.Read()
                    Return GetClassFromReader(row)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetClassByDeptSn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByDeptName(dbStr As String, deptName As String) As ClassOrgStructInfo Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetClassByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByDeptName(sqlCon, deptName)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetClassByDeptName")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByDeptName(sqlCon As IDbConnection, deptName As String) As ClassOrgStructInfo Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetClassByFlag
        Try
            ' The name is trimmed and every single quote is doubled before it goes inside the
            ' quoted literal, so O'Brien becomes O''Brien in the SQL text. If several departments
            ' share the name, only the first row read is returned.
            Dim sql As String = String.Format("select * from orgStrucInfo where deptName='{0}'", Replace(Trim(deptName), "'", "''"))
            Using row As IDataReader = SqlGetReader(sqlCon, sql, "ClassOrgStructInfoManager_ GetClassByDeptName")
                While row.Read()
                    Return GetClassFromReader(row)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetClassByDeptName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies the nine columns by name into a new object and relies on implicit conversion from the
    ''' reader's Object values. A missing column, or a value that can't convert to the member's
    ''' type, throws. The row then comes back as Nothing, and the list builders below drop such rows
    ''' instead of failing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassOrgStructInfo Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetClassFromReader
        Try
            Dim t As New ClassOrgStructInfo
            t.belongTo = r.Item("belongTo")
            t.createDate = r.Item("createDate")
            t.deptAddress = r.Item("deptAddress")
            t.deptManager = r.Item("deptManager")
            t.deptName = r.Item("deptName")
            t.deptPhone = r.Item("deptPhone")
            t.deptSn = r.Item("deptSn")
            t.memo = r.Item("memo")
            t.orgCode = r.Item("orgCode")
            Return t
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Forwards to GetListByDeptSn and returns Nothing if the connection can't be created or
    ''' opened.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, deptSn As Integer) As List(Of ClassOrgStructInfo) Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetListByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDeptSn(sqlCon, deptSn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetListByDeptSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Each matching department gets its humanInfoList from ClassHumanInfoManager.GetListByDeptSn
    ''' on the same connection. The deptSn argument is used for that lookup, and it equals the row's
    ''' own deptSn because the query filters on it. No matching rows gives an empty list, while an
    ''' exception gives Nothing.
    ''' </summary>
    Public Function GetListByDeptSn(sqlCon As IDbConnection, deptSn As Integer) As List(Of ClassOrgStructInfo) Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetListByFlag
        Try
            Dim sql As String = String.Format("select * from orgStrucInfo where deptSn={0}", deptSn)
            Dim listReturn As New List(Of ClassOrgStructInfo)
            Dim humanInfoManager As New ClassHumanInfoManager
            Using row As IDataReader = SqlGetReader(sqlCon, sql, "ClassOrgStructInfoManager_ GetListByDeptSn")
                While row.Read()
                    Dim t = GetClassFromReader(row)
                    If t Is Nothing = False Then
                        t.humanInfoList = humanInfoManager.GetListByDeptSn(sqlCon, deptSn)
                        listReturn.Add(t)
                    End If
                End While
            End Using
            Return listReturn
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetListByDeptSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Forwards to the connection overload below, which returns the root departments of the org
    ''' code with their subtrees but without people.
    ''' </summary>
    Public Function GetSubOrgListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassOrgStructInfo) Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetListByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetSubOrgListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetSubOrgListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches an already loaded list instead of the database: a linear scan where the first match
    ''' wins, with Nothing for a null list or no match. It does not descend into orgStructInfoList,
    ''' so only the top level of a tree is searched.
    ''' </summary>
    Public Shared Function GetOrgInfoByDptSn(orgList As List(Of ClassOrgStructInfo), dptSn As Integer) As ClassOrgStructInfo
        If orgList Is Nothing Then Return Nothing
        For Each o In orgList
            If o.deptSn = dptSn Then Return o
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Same scan by exact deptName. The name is not trimmed here, unlike in GetClassByDeptName.
    ''' </summary>
    Public Shared Function GetOrgInfoByDptName(orgList As List(Of ClassOrgStructInfo), dptName As String) As ClassOrgStructInfo
        If orgList Is Nothing Then Return Nothing
        For Each o In orgList
            If o.deptName = dptName Then Return o
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads every department of the org code in one query and builds the tree in memory instead of
    ''' querying once per level.
    ''' </summary>
    Public Function GetSubOrgListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassOrgStructInfo) Implements InterfaceSqlCommon(Of ClassOrgStructInfo).GetListByFlag
        Try
            Dim sql As String = String.Format("select * from orgStrucInfo where orgCode='{0}'", Replace(orgCode, "'", "''"))
            Dim list As New List(Of ClassOrgStructInfo)
            Using row As IDataReader = SqlGetReader(sqlCon, sql, "ClassOrgStructInfoManager_ GetSubOrgListByOrgCode")
                While row.Read()
                    Dim t = GetClassFromReader(row)
                    If t Is Nothing = False Then
                        list.Add(t)
                    End If
                End While
            End Using
            ' Only departments with belongTo = -1 are returned; the rest are reachable through
            ' orgStructInfoList. A department whose belongTo names a deptSn outside this org code
            ' appears nowhere in the result.
            Dim rList = (From osi As ClassOrgStructInfo In list
                        Where osi.belongTo = -1
                        Select osi).ToList
            ' Nothing is passed for the people list, so this tree gets no humanInfoList values.
            BatchSubOrgStructInfo(rList, list, Nothing)
            Return rList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetSubOrgListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works recursively and depth first. For each parent it filters the whole flat list for rows
    ''' whose belongTo equals the parent's deptSn, stores them as its children, does the same for
    ''' people by deptSn when a list is given, then recurses into those children. Example: rows
    ''' A(deptSn 1, belongTo -1), B(2, belongTo 1) and C(3, belongTo 2) give A.orgStructInfoList =
    ''' [B] and B.orgStructInfoList = [C], and C gets an empty list. Each level rescans the full
    ''' list, and the belongTo links must end at a root, because a loop among them would recurse
    ''' without end.
    ''' </summary>
    Private Sub BatchSubOrgStructInfo(parentOrgList As List(Of ClassOrgStructInfo), totalOsiList As List(Of ClassOrgStructInfo), humaninfoList As List(Of ClassHumanInfo))
        For Each currentOrg In parentOrgList
            currentOrg.orgStructInfoList = (From osi As ClassOrgStructInfo In totalOsiList Where osi.belongTo = currentOrg.deptSn Select osi).ToList
            ' The Then branch is empty, so a null people list leaves humanInfoList untouched
            ' instead of setting it to an empty list.
            If humaninfoList Is Nothing Then
            Else
                currentOrg.humanInfoList = (From hi As ClassHumanInfo In humaninfoList Where hi.deptSn = currentOrg.deptSn Select hi).ToList
            End If
            BatchSubOrgStructInfo(currentOrg.orgStructInfoList, totalOsiList, humaninfoList)
        Next
    End Sub

    ''' <summary>
    ''' Forwards to the connection overload below and returns Nothing if the connection can't be
    ''' created or opened.
    ''' </summary>
    Public Function GetAllSubListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassOrgStructInfo)
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllSubListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetAllSubListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the same tree as GetSubOrgListByOrgCode, but also loads the people of the org code
    ''' and lets BatchSubOrgStructInfo hand them out by deptSn.
    ''' </summary>
    Public Function GetAllSubListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassOrgStructInfo)
        Try
            Dim sql As String = String.Format("select * from orgStrucInfo where orgCode='{0}'", Replace(orgCode, "'", "''"))
            Dim list As New List(Of ClassOrgStructInfo)
            Using row As IDataReader = SqlGetReader(sqlCon, sql, "ClassOrgStructInfoManager_ GetAllSubListByOrgCode")
                While row.Read()
                    Dim t = GetClassFromReader(row)
                    If t Is Nothing = False Then
                        list.Add(t)
                    End If
                End While
            End Using
            Dim humaninfoList As List(Of ClassHumanInfo)
            Dim humaninfoMgr As New ClassHumanInfoManager
            ' People are fetched once for the whole org code. Anyone whose deptSn is not a
            ' department reachable from a root is not attached anywhere.
            humaninfoList = humaninfoMgr.GetListByOrgCode(sqlCon, orgCode)
            Dim rList = (From osi As ClassOrgStructInfo In list
                        Where osi.belongTo = -1
                        Select osi).ToList
            BatchSubOrgStructInfo(rList, list, humaninfoList)
            Return rList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ GetAllSubListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Forwards to the connection overload and returns -1 if the connection can't be created or
    ''' opened.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Insert
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' deptSn is not in the column list, so t.deptSn is ignored here. createDate comes from Now
    ''' formatted as text by String.Format, not from t.createDate. Text fields are trimmed and have
    ''' their quotes doubled, and belongTo goes in unquoted, so a value of -1 makes the new
    ''' department a root.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Insert
        Try
            With t
                Dim sql As String = String.Format("INSERT INTO orgStrucInfo  " &
                                                  "( deptName, deptManager, deptPhone, deptAddress, memo, createDate, orgCode, belongTo) " &
                                                  " VALUES ('{0}','{1}','{2}','{3}','{4}','{5}','{6}',{7})",
                                                   Replace(Trim(.deptName), "'", "''"), Replace(Trim(.deptManager), "'", "''"), Replace(Trim(.deptPhone), "'", "''"), Replace(Trim(.deptAddress), "'", "''"), Replace(Trim(.memo), "'", "''"), Now, Replace(Trim(.orgCode), "'", "''"), .belongTo)
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Forwards to the connection overload and returns -1 if the connection can't be created or
    ''' opened.
    ''' </summary>
    Function Update(dbStr As String, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Update
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose deptSn equals t.deptSn, including createDate, which
    ''' is set to the current time instead of being kept. Callers must therefore send a fully
    ''' populated object, since a blank field overwrites the stored value.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassOrgStructInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgStructInfo).Update
        Try
            With t
                Dim sql As String = String.Format("UPDATE orgStrucInfo  " &
                                                  "SET  deptName ='{0}', deptManager ='{1}', deptPhone ='{2}', deptAddress ='{3}', memo ='{4}', createDate ='{5}', orgCode ='{6}', belongTo ={7}  " &
                                                  "where deptSn={8}",
                                                   Replace(Trim(.deptName), "'", "''"), Replace(Trim(.deptManager), "'", "''"), Replace(Trim(.deptPhone), "'", "''"), Replace(Trim(.deptAddress), "'", "''"), Replace(Trim(.memo), "'", "''"), Now, Replace(Trim(.orgCode), "'", "''"), .belongTo, .deptSn)
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOrgStructInfoManager_ Update")
        End Try
        Return -1
    End Function
End Class
