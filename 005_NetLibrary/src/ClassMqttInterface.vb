Imports System
Imports System.Collections.Generic

Imports System.Data
Imports System.Data.SqlClient
Imports CommonDll


''' <summary>
''' One row of the MqttInterface table; ModuleSql builds instances of it from query results.
''' </summary>
Public Class ClassMqttInterface
    ''' <summary>
    ''' Strings start empty and createDate starts at construction time, so a new object can go
    ''' through SqlText and ToLower without a null string.
    ''' </summary>
    Sub New()
        With Me
            .createDate = Now
            .interfaceUrl = ""
            .maker = ""
            .name = ""
            .tag = ""
        End With
    End Sub
    Public Property id As Integer
    Public Property name As String
    Public Property interfaceUrl As String
    Public Property maker As String
    Public Property createDate As Date
    Public Property tag As String
End Class

''' <summary>
''' Database access for MqttInterface rows, plus an in-memory lookup keyed by lowercased
''' interfaceUrl that initAll fills once and isContainsInterfaceUrl reads.
''' </summary>
Public Class ClassMqttInterfaceManager
    Implements InterfaceSqlCommonNew(Of ClassMqttInterface)

    ''' <summary>
    ''' Cache of interfaces keyed by lowercased interfaceUrl; only initAll adds to it, and Insert,
    ''' Update and Delete leave it as it is.
    ''' </summary>
    Dim userHashManager As ClassHashtableHelper(Of ClassMqttInterface) = New ClassHashtableHelper(Of ClassMqttInterface)

    ''' <summary>
    ''' Trims the value and doubles each single quote so it can sit inside a '...' SQL literal, e.g.
    ''' " a'b " becomes "a''b".
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Opens its own connection, loads every row, lowercases each interfaceUrl in place and caches
    ''' the item under that key. Returns True even when no rows come back; an exception is logged
    ''' and gives False, and rows added before the failure stay cached.
    ''' </summary>
    Public Function initAll(ByVal dbStr As String) As Boolean
        Try
            Using sqlConn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Dim objs = GetListAll(sqlConn, "")
                If objs IsNot Nothing Then
                    For Each item In objs
                        ' Lowercasing here and in isContainsInterfaceUrl makes lookups ignore
                        ' case, e.g. stored "/Dev/Up" and query "/dev/UP" both become "/dev/up".
                        item.interfaceUrl = item.interfaceUrl.ToLower
                        userHashManager.Add(item.interfaceUrl, item, 0)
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
    ''' Answers from the cache only, so it sees just the rows that were present when initAll ran.
    ''' </summary>
    Public Function isContainsInterfaceUrl(ByVal dbstr As String, ByVal interfaceUrl As String) As ClassMqttInterface
        interfaceUrl = interfaceUrl.ToLower
        Return userHashManager.GetValue(interfaceUrl)
    End Function


    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassMqttInterface) Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassMqttInterface)(sqlConn, cmdTxt, tag)
    End Function
    Public Overloads Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassMqttInterface Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttInterface)(sqlConn, cmdTxt, tag)
    End Function
    Public Overloads Function GetClassFromReader(ByVal r As IDataReader) As ClassMqttInterface Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttInterface)(r, "ClassMqttInterfaceManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Writes createDate from Now rather than from t, and formats it into a quoted literal as the
    ''' current culture's default date text. Returns what SqlExecuteNonQuery returns, or -1 after
    ''' logging an exception.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttInterface) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttInterface).Insert
        Try
            Dim r = t
            Dim cmdTxt = String.Format("INSERT INTO MqttInterface
                ( name, interfaceUrl, maker, createDate, tag)
VALUES   ('{0}','{1}','{2}','{3}','{4}')", SqlText(r.name), SqlText(r.interfaceUrl), SqlText(r.maker), Now, SqlText(r.tag))
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttInterfaceManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites the four text columns of the row whose id equals t.id; createDate keeps its stored
    ''' value. Returns -1 after logging a failure.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttInterface) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttInterface).Update
        Try
            Dim r = t

            Dim cmdTxt = String.Format("UPDATE  MqttInterface
SET         name ='{0}', interfaceUrl ='{1}', maker ='{2}', tag ='{3}' where id={4}", SqlText(r.name), SqlText(r.interfaceUrl), SqlText(r.maker), SqlText(r.tag), r.id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttInterfaceManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.id; the id is an Integer, so it goes into the SQL without quotes or escaping.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassMqttInterface) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttInterface).Delete
        Try
            Dim r = t

            Dim cmdTxt = String.Format("delete from  MqttInterface where id={0}", r.id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttInterfaceManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same delete as Delete but takes the id directly.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassMqttInterface).DeleteByFlag
        Try
            Dim cmdTxt = String.Format("delete from  MqttInterface where id={0}", id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMqttInterfaceManager_ DeleteByID")
        End Try
        Return -1
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal centerSn As Integer) As List(Of ClassMqttInterface) Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every MqttInterface row; initAll uses this to fill the cache.
    ''' </summary>
    Public Function GetListAll(ByVal sqlCon As IDbConnection, ByVal name As String) As List(Of ClassMqttInterface) Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetListByFlag
        Dim cmdTxt = String.Format("select * from  MqttInterface ", "")
        Return ModuleSql.GetListFromDataReader(Of ClassMqttInterface)(sqlCon, cmdTxt, "ClassMqttInterfaceManager_ GetListAll")
    End Function
    ''' <summary>
    ''' Queries the database with interfaceUrl as passed, only trimmed and escaped, without the
    ''' lowercasing the cache applies.
    ''' </summary>
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal interfaceUrl As String) As ClassMqttInterface Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetClassByFlag
        Dim cmdTxt = String.Format("select * from  MqttInterface where interfaceUrl='{0}'", SqlText(interfaceUrl))
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttInterface)(sqlCon, cmdTxt, "ClassMqttInterfaceManager_ GetClassByinterfaceUrl")
    End Function


    ''' <summary>
    ''' Fetches a single row by its numeric id; the id goes into the SQL unquoted.
    ''' </summary>
    Public Function GetClassById(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassMqttInterface Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetClassByFlag
        Dim cmdTxt = String.Format("select * from  MqttInterface where id={0}", id)
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttInterface)(sqlCon, cmdTxt, "ClassMqttInterfaceManager_ GetClassById")
    End Function

    ''' <summary>
    ''' Returns the row with the latest createDate; the TOP 1 form is SQL Server syntax.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As ClassMqttInterface Implements InterfaceSqlCommonNew(Of ClassMqttInterface).GetLast
        Dim cmdTxt = String.Format("select top 1 * from  MqttInterface  order by createDate desc", centersn)
        Return ModuleSql.GetClassFromDataReader(Of ClassMqttInterface)(sqlCon, cmdTxt, "ClassMqttInterfaceManager_ GetLast")
    End Function

End Class
