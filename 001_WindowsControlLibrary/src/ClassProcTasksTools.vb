' Maps rows of the ProcTasksTools table to ClassProcTasksTools objects and back, through the
' InterfaceSqlCommon contract. Most operations come in two forms. One takes a connection string,
' opens its own connection, disposes it through Using and calls the other form. That form takes an
' already open IDbConnection, builds the SQL text and runs it through SqlExecuteNonQuery or
' SqlGetReader. Reads go through GetClassFromReader, so column names and conversions sit in one
' place. Failures are caught, logged with WriteException and returned as -1 or Nothing, except in
' the members that throw NotImplementedException.
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog
''' <summary>
''' Row object for one ProcTasksTools record, marked Serializable so instances can pass through .NET
''' serialization; sn and toolsSn start at -1 rather than 0 until a row or the caller sets them.
''' </summary>
<Serializable()> _
Public Class ClassProcTasksTools
    Public Property amount As Integer = 0
    Public Property toolsSn As Integer = -1
    Public Property toolsName As String = ""
    Public Property taskNo As String = ""
    Public Property sn As Integer = -1
End Class


Public Class ClassProcTasksToolsManager
    Implements InterfaceSqlCommon(Of ClassProcTasksTools)
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassProcTasksTools Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetClassFromReader
        Try
            ' Each r.Item value is converted implicitly to the property type; a DBNull or a value
            ' that cannot be converted throws, the catch logs it and the method returns Nothing,
            ' which GetListByTaskNo then skips. All five column names must be present in the
            ' reader's result set.
            Dim f As New ClassProcTasksTools With { _
             .sn = r.Item("sn"), _
             .amount = r.Item("amount"), _
             .toolsSn = r.Item("toolsSn"), _
             .toolsName = r.Item("toolsName"), _
             .taskNo = r.Item("taskno")}

            Return f
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Insert
        Try
            With t
                ' sn is not in the column list, so t.sn is not written here. Strings are trimmed
                ' and their single quotes doubled before being quoted, so a toolsName of a'b
                ' becomes 'a''b' in the SQL; numbers are formatted in directly.
                Dim strSql As String = String.Format("INSERT INTO ProcTasksTools  (amount, toolsSn, toolsName,taskNo) VALUES   ({0},{1},'{2}','{3}')", _
                                    .amount, .toolsSn, Replace(Trim(.toolsName), "'", "''"), Replace(Trim(.taskNo), "'", "''"))

                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Insert")
        End Try
        ' Reached only after an exception was caught and logged.
        Return -1
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Insert
        Try
            ' The connection is opened here and closed by Using even though the inner call returns
            ' from inside the block; the inner Insert logs its own failures and returns -1 instead
            ' of throwing.
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Update
        Try
            With t
                ' Every column except sn is overwritten and the row is chosen by sn, so t.sn must
                ' hold the key of the row to change; the default -1 matches only a row whose sn is
                ' -1.
                Dim strSql As String = String.Format(" UPDATE  ProcTasksTools  SET amount ={0}, toolsSn ={1}, toolsName ='{2}',taskNo='{3}' where sn={4}", _
                                    .amount, .toolsSn, Replace(Trim(.toolsName), "'", "''"), Replace(Trim(.taskNo), "'", "''"), .sn)
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Delete
        Try
            With t
                ' Only t.sn is used; the other properties of t play no part in the delete.
                Dim strSql As String = String.Format(" delete from ProcTasksTools  where sn={0}", _
                                    .sn)
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassProcTasksTools) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).Delete
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ Delete")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Implements the connection-string form of the interface's DeleteByFlag by treating the flag
    ''' as sn. The connection form is the private InterfaceSqlCommon_DeleteByFlag, and both end in
    ''' DeleteBySn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same statement as Delete but keyed by a bare sn, so callers need no
    ''' ClassProcTasksTools instance.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, sn As Integer) As Integer
        Try

            Dim strSql As String = String.Format(" delete from ProcTasksTools  where sn={0}", _
                                     sn)
            Return SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksTools).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

    ''' <summary>
    ''' Both Integer-key overloads of GetListByFlag throw NotImplementedException. Only the
    ''' String-key overloads below return data, and they treat the key as a task number.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, toolsBoxSn As Integer) As System.Collections.Generic.List(Of ClassProcTasksTools) Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetListByFlag
        Throw New NotImplementedException
    End Function

    Public Function GetListByToolsBoxSnNOtUse(sqlCon As IDbConnection, toolsBoxSn As Integer) As System.Collections.Generic.List(Of ClassProcTasksTools) Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetListByFlag
        Throw New NotImplementedException
    End Function

    Public Function GetListByTaskNo(dbStr As String, taskNo As String) As System.Collections.Generic.List(Of ClassProcTasksTools)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(dbStr As String, taskNo As String) As System.Collections.Generic.List(Of ClassProcTasksTools) Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetListByFlag
        Return GetListByTaskNo(dbStr, taskNo)
    End Function

    Public Function GetListByTaskNo(sqlCon As IDbConnection, taskNo As String) As System.Collections.Generic.List(Of ClassProcTasksTools)
        Try

            ' taskNo is trimmed and its quotes are doubled the same way Insert and Update store
            ' it, so a value saved from ' T1 ' as T1 is found again by ' T1 '.
            Dim strSql As String = String.Format("select * from ProcTasksTools where taskno='{0}'", Replace(Trim(taskNo), "'", "''"))
            Dim p As New List(Of ClassProcTasksTools)
            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassProcTasksToolsManager_ GetListByTaskNo")
                While r.Read
                    Dim f As ClassProcTasksTools = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not convert come back as Nothing and are
                    ' dropped, so the list can be shorter than the number of rows read.
                    If f IsNot Nothing Then
                        p.Add(f)
                    End If
                End While
            End Using
            ' An empty list means the query ran and matched nothing; Nothing from this method
            ' means an exception was caught.
            Return p
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, taskNo As String) As System.Collections.Generic.List(Of ClassProcTasksTools) Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetListByFlag
        Return GetListByTaskNo(sqlCon, taskNo)
    End Function

    ''' <summary>
    ''' Both String-key overloads of GetClassByFlag throw NotImplementedException; the Integer-key
    ''' overloads, implemented privately below, treat the key as toolsSn.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, controllerID As String) As ClassProcTasksTools Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetClassByFlag
        Throw New NotImplementedException
    End Function

    Public Function GetClassByNotUse(sqlCon As IDbConnection, controllerID As String) As ClassProcTasksTools Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetClassByFlag
        Throw New NotImplementedException
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(dbStr As String, toolsSn As Integer) As ClassProcTasksTools Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetClassByFlag
        Return GetClassByToolsSn(dbStr, toolsSn)
    End Function

    Public Function GetClassByToolsSn(dbStr As String, toolsSn As Integer) As ClassProcTasksTools
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByToolsSn(sqlCon, toolsSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ GetClassByToolsSn")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, toolsSn As Integer) As ClassProcTasksTools Implements InterfaceSqlCommon(Of ClassProcTasksTools).GetClassByFlag
        Return GetClassByToolsSn(sqlCon, toolsSn)
    End Function

    Public Function GetClassByToolsSn(sqlCon As IDbConnection, toolsSn As Integer) As ClassProcTasksTools
        Try
            Dim strSql As String = String.Format("  SELECT   ProcTasksTools.* FROM     ProcTasksTools  where ProcTasksTools.toolsSn={0}", toolsSn)

            Using r As IDataReader = SqlGetReader(sqlCon, strSql, "ClassProcTasksToolsManager_ GetClassByToolsSn")
                ' Returns on the first row read, so when several rows share a toolsSn only the
                ' first in reader order comes back. With no rows the loop body never runs and
                ' Nothing is returned; Using disposes the reader on either path.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassProcTasksToolsManager_ GetClassByToolsSn")
        End Try
        Return Nothing
    End Function
End Class
