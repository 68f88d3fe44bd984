' Implements the shared data-access interface for ClassSmsLog against a table named smsLog. SQL
' text is built by string interpolation, and ModuleSql executes it and maps the rows. Errors are
' logged at Critical level and become -1 or Nothing instead of propagating, so callers must check
' return values.
Imports System.Data.Common
Imports CommonDll

Public Class ClassSmsLogManager
    Implements InterfaceSqlCommonNew(Of ClassSmsLog)
    Public Function Delete(sqlCon As IDbConnection, t As ClassSmsLog) As Integer Implements InterfaceSqlCommonNew(Of ClassSmsLog).Delete
        Return -1
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassSmsLog).DeleteByFlag
        Return -1
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassSmsLog Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetClassByFlag

    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassSmsLog Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetClassByFlag

    End Function

    ''' <summary>
    ''' Maps the reader's current row into a ClassSmsLog. It passes a label naming this class and
    ''' method.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassSmsLog Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassSmsLog)(r, NameOf(ClassSmsLogManager) & "_ " & NameOf(GetClassFromReader))
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassSmsLog Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassSmsLog)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassSmsLog) Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetListByFlag

    End Function

    ''' <summary>
    ''' This method is bound to the interface's GetListByFlag member, so callers going through the
    ''' interface reach it under that name.
    ''' </summary>
    Public Function GetListByPhone(sqlCon As IDbConnection, phone As String) As List(Of ClassSmsLog) Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetListByFlag
        Dim cmdTxt As String
        Try
            ' Single quotes in the phone are doubled. For example, a phone value of 12'3 becomes
            ' '12''3' in the query.
            cmdTxt = $"select * from smsLog where rcvPhone='{Replace(phone, "'", "''")}'"

            Return GetListFromReader(sqlCon, cmdTxt, NameOf(ClassSmsLogManager) & "_ " & NameOf(GetListByPhone))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ClassSmsLogManager) & "_ " & NameOf(GetListByPhone))

        End Try
        ' Returns Nothing on any exception rather than an empty list.
        Return Nothing
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassSmsLog) As Integer Implements InterfaceSqlCommonNew(Of ClassSmsLog).Insert
        Dim cmdTxt As String
        Try
            With t
                ' Converts the enum to its integer value, which is written unquoted in the VALUES
                ' list.
                Dim sql1 As Integer = .userType
                ' Each text field is trimmed and has its quotes doubled. createDate comes from
                ' Date.Now formatted by the current culture, not from t.createDate.
                cmdTxt = $"INSERT INTO smsLog
                (createDate, rcvPhone, userName, sendSite, sendContent, other, userType, tag)
VALUES   ('{Date.Now}','{Trim(.rcvPhone).Replace("'", "''")}','{Trim(.userName).Replace("'", "''")}','{Trim(.sendSite).Replace("'", "''")}','{Trim(.sendContent).Replace("'", "''")}','{Trim(.other).Replace("'", "''")}',{sql1},'{Trim(.tag).Replace("'", "''")}')"
            End With

            ' Returns whatever ModuleSql reports for the statement. Any exception while building
            ' or running it gives -1 instead.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ClassSmsLogManager) & "_ " & NameOf(Insert))
        End Try
        Return -1

    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassSmsLog) As Integer Implements InterfaceSqlCommonNew(Of ClassSmsLog).Update

    End Function

    ''' <summary>
    ''' GetListByPhone relies on this, and its label appears in ModuleSql's handling.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassSmsLog) Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassSmsLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassSmsLog Implements InterfaceSqlCommonNew(Of ClassSmsLog).GetLast

    End Function
End Class
