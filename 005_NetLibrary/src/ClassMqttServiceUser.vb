Imports System
Imports System.Collections.Generic

Imports System.Data
Imports System.Data.SqlClient
Imports CommonDll


''' <summary>
''' One row of the MqttServiceUser table; ModuleSql builds instances of it from query results.
''' </summary>
Public Class ClassMqttServiceUser
    ''' <summary>
    ''' Strings start empty and createDate starts at construction time, so a new user can pass
    ''' through SqlText without a null string.
    ''' </summary>
    Sub New()
        With Me
            .createDate = Now
            .userName = ""
            .pwd = ""
            .name = ""
            .tag = ""
        End With
    End Sub
    Public Property id As Integer
    Public Property name As String
    Public Property userName As String
    Public Property pwd As String
    Public Property createDate As Date
    Public Property tag As String
End Class

''' <summary>
''' Database access for MqttServiceUser rows, plus an in-memory lookup by userName that initAll
''' fills once and isContainsUser reads.
''' </summary>
Public Class ClassMqttServiceUserManager
    Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser)
    ''' <summary>
    ''' Connection string last passed to initAll.
    ''' </summary>
    Private _dbStr As String = ""
    ''' <summary>
    ''' Cache keyed by userName exactly as read from the database; unlike the interface manager,
    ''' keys are not lowercased here.
    ''' </summary>
    Dim userHashManager As ClassHashtableHelper(Of ClassMqttServiceUser) = New ClassHashtableHelper(Of ClassMqttServiceUser)

    ''' <summary>
    ''' Trims the value and doubles each single quote for a quoted SQL literal, e.g. " a'b " becomes
    ''' "a''b".
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Stores dbStr, opens its own connection, loads every user and caches each one under its
    ''' userName. Returns True even when no rows come back; an exception is logged and gives False,
    ''' and users added before the failure stay cached.
    ''' </summary>
    Public Function initAll(ByVal dbStr As String) As Boolean
        Try
            _dbStr = dbStr
            Using sqlConn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Dim objs = GetListAll(sqlConn, "")
                If objs IsNot Nothing Then
                    For Each item In objs
                        userHashManager.Add(item.userName, item, 0)
                    Next
                End If

            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "initAll")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Answers from the cache only, so users inserted, changed or deleted after initAll are not
    ''' reflected here.
    ''' </summary>
    Public Function isContainsUser(ByVal dbstr As String, ByVal userName As String) As ClassMqttServiceUser
        Return userHashManager.GetValue(userName)
    End Function


    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassMqttServiceUser) Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassMqttServiceUser)(sqlConn, cmdTxt, tag)
    End Function
    Public Overloads Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassMqttServiceUser Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttServiceUser)(sqlConn, cmdTxt, tag)
    End Function
    Public Overloads Function GetClassFromReader(ByVal r As IDataReader) As ClassMqttServiceUser Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttServiceUser)(r, "ClassMqttServiceUserManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' createDate comes from Now, not from t. pwd also goes through SqlText, so leading and
    ''' trailing spaces are removed, e.g. " pass " is stored as "pass". Returns -1 after logging an
    ''' exception.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttServiceUser) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).Insert
        Try
            Dim r = t
            Dim cmdTxt = String.Format("INSERT INTO MqttServiceUser
                ( name, userName, pwd, createDate, tag)
VALUES   ('{0}','{1}','{2}','{3}','{4}')", SqlText(r.name), SqlText(r.userName), SqlText(r.pwd), Now, SqlText(r.tag))
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttServiceUserManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites name, userName, pwd and tag for the row whose id equals t.id, each trimmed and
    ''' escaped; createDate keeps its stored value.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttServiceUser) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).Update
        Try
            Dim r = t

            Dim cmdTxt = String.Format("UPDATE  MqttServiceUser
SET         name ='{0}', userName ='{1}', pwd ='{2}', tag ='{3}' where id={4}", SqlText(r.name), SqlText(r.userName), SqlText(r.pwd), SqlText(r.tag), r.id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttServiceUserManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.id; the Integer id goes into the SQL unquoted.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttServiceUser) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).Delete
        Try
            Dim r = t

            Dim cmdTxt = String.Format("delete from  MqttServiceUser where id={0}", r.id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttServiceUserManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same delete as Delete but takes the id directly.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).DeleteByFlag
        Try
            Dim cmdTxt = String.Format("delete from  MqttServiceUser where id={0}", id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttServiceUserManager_ DeleteByID")
        End Try
        Return -1
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer) As List(Of ClassMqttServiceUser) Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every MqttServiceUser row; initAll uses this to fill the cache.
    ''' </summary>
    Public Function GetListAll(ByVal sqlCon As IDbConnection, ByVal name As String) As List(Of ClassMqttServiceUser) Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetListByFlag
        Dim cmdTxt = String.Format("select * from  MqttServiceUser", "")
        Return ModuleSql.GetListFromDataReader(Of ClassMqttServiceUser)(sqlCon, cmdTxt, "ClassMqttServiceUserManager_ GetListAll")
    End Function
    ''' <summary>
    ''' Queries the database with userName trimmed and escaped; the cache uses the name as read,
    ''' without trimming.
    ''' </summary>
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal userName As String) As ClassMqttServiceUser Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetClassByFlag
        Dim cmdTxt = String.Format("select * from  MqttServiceUser where userName='{0}'", SqlText(userName))
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttServiceUser)(sqlCon, cmdTxt, "ClassMqttServiceUserManager_ GetClassByUserName")
    End Function

    ''' <summary>
    ''' Fetches a single user by its numeric id.
    ''' </summary>
    Public Function GetClassById(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassMqttServiceUser Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetClassByFlag
        Dim cmdTxt = String.Format("select * from  MqttServiceUser where id={0}", id)
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttServiceUser)(sqlCon, cmdTxt, "ClassMqttServiceUserManager_ GetClassById")
    End Function

    ''' <summary>
    ''' Returns the user with the latest createDate using SQL Server's TOP 1.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassMqttServiceUser Implements InterfaceSqlCommonNew(Of ClassMqttServiceUser).GetLast
        Dim cmdTxt = String.Format("select top 1 * from  MqttServiceUser  order by createDate desc", centersn)
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttServiceUser)(sqlCon, cmdTxt, "ClassMqttServiceUserManager_ GetLast")
    End Function

End Class
