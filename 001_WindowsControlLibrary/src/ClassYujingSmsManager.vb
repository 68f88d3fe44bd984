' Converts between ClassYujingSms objects and rows of ZenrirenYujingSms. Inserting by connection
' string opens a connection and hands off to the connection overload. That overload builds an
' INSERT statement as text, with single quotes doubled by SqlText, and runs it through
' SqlExecuteNonQuery. GetClassFromReader turns the current reader row back into an object, looking
' up each column by name. Failures are logged to ClassMyLog and reported as -1 or Nothing rather
' than thrown.
Imports System
Imports System.Data
Imports NetLibrary.ModuleSql
Imports System.Collections.Generic
Imports CommonDll

''' <summary>
''' Data access for ClassYujingSms rows in ZenrirenYujingSms through InterfaceSqlCommon.
''' </summary>
Public Class ClassYujingSmsManager
    Implements InterfaceSqlCommon(Of ClassYujingSms)

    Public Function Delete(dbStr As String, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Delete

    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Delete

    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).DeleteByFlag

    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassYujingSms Implements InterfaceSqlCommon(Of ClassYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassYujingSms Implements InterfaceSqlCommon(Of ClassYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassYujingSms Implements InterfaceSqlCommon(Of ClassYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassYujingSms Implements InterfaceSqlCommon(Of ClassYujingSms).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The caller must already have moved the reader onto a row. A DBNull in any column makes CStr
    ''' or CInt throw; that exception is logged and Nothing is returned, so a single null field
    ''' loses the whole row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassYujingSms Implements InterfaceSqlCommon(Of ClassYujingSms).GetClassFromReader
        Try
            Return New ClassYujingSms With {.sn = CInt(r.Item("sn")),
                                           .createDate = CDate(r.Item("createDate")),
                                           .Doc_Number = CStr(r.Item("doc_Number")),
                                           .yuJingSite = CStr(r.Item("yuJingSite")),
                                           .yuJingContent = CStr(r.Item("yuJingContent")),
                                           .rcvPhone = CStr(r.Item("rcvPhone")),
                                           .userName = CStr(r.Item("userName")),
                                           .userRole = CInt(r.Item("userRole")),
                                           .Rcv_Name = CStr(r.Item("Rcv_Name")),
                                           .Send_Site_Name = CStr(r.Item("Send_Site_Name")),
                                           .Carrier_Name = CStr(r.Item("Carrier_Name"))}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassYujingSmsManager_ GetClassFromReader")
        End Try
        ' Reached only when building the object throws.
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassYujingSms) Implements InterfaceSqlCommon(Of ClassYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassYujingSms) Implements InterfaceSqlCommon(Of ClassYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassYujingSms) Implements InterfaceSqlCommon(Of ClassYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassYujingSms) Implements InterfaceSqlCommon(Of ClassYujingSms).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The Using block disposes the connection as soon as the inner Insert returns. A -1 here can
    ''' mean the connection could not be created or opened, or that the inner Insert failed.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassYujingSmsManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Expects sqlCon to be open already, and does not close it. Returns whatever
    ''' SqlExecuteNonQuery returns, or -1 if building or running the statement throws.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Insert
        Try
            With t
                ' createDate is written from Now at insert time, not from t.createDate. Now is
                ' turned into yyyy-MM-dd HH:mm:ss text. sn, Rcv_Name, Send_Site_Name and Carrier_Name are not
                ' written, although GetClassFromReader reads them. userRole goes in unquoted as a
                ' number.
                Dim strSql As String = "INSERT INTO ZenrirenYujingSms " & _
                                       " (createDate, doc_Number, yuJingSite, yuJingContent, rcvPhone, userName, userRole) " & _
                                       " VALUES " & _
                                       " ('" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & SqlText(.Doc_Number) & "','" & SqlText(.yuJingSite) & "','" & SqlText(.yuJingContent) & "','" & SqlText(.rcvPhone) & "','" & SqlText(.userName) & "'," & .userRole & ")"
                ' A failure in the statement ends up in the catch below and becomes -1, the same
                ' value that Insert(dbStr, t) returns when it cannot connect.
                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassYujingSmsManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Doubles every single quote so that the text stays inside its '...' literal. For example, a'b
    ''' becomes a''b, which the database stores as a'b.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Function Update(dbStr As String, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Update

    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassYujingSms).Update

    End Function

End Class
