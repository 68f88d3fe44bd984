' Reads and writes the client login events and operation logs kept in the ClientEvent, oprLog and
' oprLogTmp tables, plus per-user login counts joined from UserInfo. Most operations come as a
' pair: an overload taking a connection string opens an IDbConnection, calls the overload taking
' that open connection, and disposes it when the Using block ends. Callers that already hold an
' open connection call the second form directly. Every method logs its exception and returns
' Nothing or False instead of throwing, so a Nothing list means failure while an empty list means
' no rows. Row mappers return Nothing for a row they cannot read, and the reading loops skip such
' rows.
Imports CommonDll
Public Class ClassOprEventLogManager
    Public Function GetLoginCountInfo(ByVal dbStr As String, st As Date, et As Date) As List(Of ClassOprLog)
        Try
            ' The Return sits inside the Using, so the connection is disposed only after the inner
            ' overload has read all its rows into the list.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLoginCountInfo(sqlCon, st, et)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLoginCountInfo")
        End Try
        Return Nothing
    End Function
    Public Function GetLoginCountInfo(ByVal sqlCon As IDbConnection, st As Date, et As Date) As List(Of ClassOprLog)
        Try
            ' Counts ClientEvent rows per user whose logintime lies between st and et, with both
            ' ends included; events whose ClientUserName has no UserInfo row drop out of the inner
            ' join. The dates are spliced in through VB's default Date-to-string conversion, not
            ' the fixed format the insert methods use.
            Dim sqlStr As String = "select UserInfo.UserName,count(userinfo.username) as loginCount,userinfo.contactuser  from  ClientEvent INNER Join   UserInfo ON ClientEvent.ClientUserName = UserInfo.UserName  where ClientEvent.logintime>='" & st & "'  and ClientEvent.logintime<='" & et & "' group by userinfo.username ,userinfo.contactuser "
            Dim user As New List(Of ClassOprLog)
            Using sqlReader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetLoginCountInfo")
                While sqlReader.Read = True
                    Dim cLog As New ClassOprLog
                    ' loginCount goes into oprNum and contactuser into tag, so this summary reuses
                    ' ClassOprLog fields.
                    cLog.userName = sqlReader("UserName")
                    cLog.oprNum = sqlReader("loginCount")
                    cLog.tag = sqlReader("contactuser")
                    user.Add(cLog)
                End While
            End Using
            Return user
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLoginCountInfo")
        End Try
        Return Nothing
    End Function
    Public Function ClearOprlogTmp(ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ClearOprlogTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_ClearOprlogTmp")
        End Try
        Return False
    End Function
    Public Function ClearOprlogTmp(ByVal sqlCon As IDbConnection) As Boolean
        Try
            ' TRUNCATE removes every oprLogTmp row; the numeric result of SqlExecuteNonQuery
            ' converts implicitly to Boolean, so zero reads as False and any other value as True.
            Dim sqlstr As String = "truncate table oprlogtmp"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_ClearOprlogTmp")
        End Try
        Return False
    End Function
    Public Function GetOprLogTmp(ByVal dbStr As String) As List(Of ClassOprLog)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetOprLogTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_GetOprLogTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetOprLogTmp(ByVal sqlCon As IDbConnection) As List(Of ClassOprLog)
        Try
            ' Reads every oprLogTmp row; the mapper used here also requires an oprState column.
            Dim sqlstr As String = "select * from oprLogTmp"
            Using sqlReader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassOprEventLogManager_GetOprLogTmp")
                Dim list As New List(Of ClassOprLog)
                While sqlReader.Read
                    Dim ck As ClassOprLog = GetClassOprlogTmpFromReader(sqlReader)
                    If ck IsNot Nothing Then
                        list.Add(ck)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOprEventLogManager_GetOprLogTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetClientEventLog(ByVal csn As Integer, startDate As Date, endDate As Date, ByVal dbStr As String) As List(Of ClassClientEventLog)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Unlike GetLoginCountInfo, both bounds here are exclusive, so a login exactly at
                ' startDate or endDate is left out. The query selects LogoutTime, but
                ' GetClientEventLogFromReader does not copy it.
                Dim sqlStr As String = "SELECT SN, ClientUserName, ClientIP, ClientPort, LoginTime, LogoutTime, IsOnLine, centersn " & " FROM ClientEvent " & " WHERE (centersn = " & csn & ") AND (LoginTime > '" & startDate & "' AND LoginTime < '" & endDate & "')"
                Dim eventList As New List(Of ClassClientEventLog)
                Using sqlReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetClientEventLog")
                    While sqlReader.Read
                        Dim ck As ClassClientEventLog = GetClientEventLogFromReader(sqlReader)
                        If ck IsNot Nothing Then
                            eventList.Add(ck)
                        End If
                    End While
                End Using
                Return eventList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientEventLog")
        End Try
        Return Nothing
    End Function

    Private Function GetClientEventLogFromReader(ByVal r As IDataReader) As ClassClientEventLog
        Try
            Dim clog As New ClassClientEventLog
            ' centersn, ClientPort and ClientUserName go through the isIntDbNull and
            ' isStrDbNullReturnEmpty helpers, while the other columns are assigned raw. Any
            ' exception while copying a row is logged and returns Nothing, so the caller skips
            ' that row instead of losing the whole list.
            clog.centersn = isIntDbNull(r, "centersn")
            clog.ClientIP = r("ClientIP")
            clog.ClientPort = isIntDbNull(r, "ClientPort")
            clog.ClientUserName = isStrDbNullReturnEmpty(r, "ClientUserName")
            clog.IsOnLine = r("IsOnLine")
            clog.LoginTime = r("LoginTime")
            clog.SN = r("SN")
            Return clog
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClientEventLogFromReader")
        End Try
        Return Nothing
    End Function

    Public Function InsertEventLog(ByVal csn As Integer, isLogin As Boolean, userName As String, clientIP As String, clientPort As Integer, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertEventLog(csn, isLogin, userName, clientIP, clientPort, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertEventLog")
        End Try
        Return False
    End Function
    Public Function InsertEventLog(ByVal csn As Integer, isLogin As Boolean, userName As String, clientIP As String, clientPort As Integer, ByVal sqlCon As IDbConnection) As Boolean
        Try
            ' LoginTime and LogoutTime both get the current local time as invariant yyyy-MM-dd
            ' HH:mm:ss text, and IsOnLine gets isLogin as the text True or False. Single quotes in
            ' userName and clientIP are doubled, so a'b is sent as the literal 'a''b' and stored
            ' as a'b. csn and clientPort are numbers and go in unquoted.
            Dim sqlstr As String = "INSERT INTO ClientEvent (centersn,ClientUserName, ClientIP, ClientPort, LoginTime, LogoutTime, IsOnLine) " & "  VALUES (" & csn & ",'" & Replace(userName, "'", "''") & "','" & Replace(clientIP, "'", "''") & "'," & clientPort & ",'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & isLogin & "')"

            ' Success requires at least one affected row; a zero or negative count returns False.
            If NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertEventLog")
        End Try
        Return False
    End Function
    Public Function InsertOprLog(ByVal csn As Integer, oprLog As String, ByVal dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertOprLog(csn, oprLog, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOprLog")
        End Try
        Return False
    End Function
    Public Function InsertOprLog(ByVal csn As Integer, oprLog As String, ByVal sqlCon As IDbConnection) As Boolean
        Try
            ' oprDate takes this machine's clock as yyyy-MM-dd HH:mm:ss text. Quotes in
            ' oprLog are doubled as in InsertEventLog.
            Dim sqlstr As String = "INSERT INTO oprLog (centersn, oprlog,oprDate) " & " VALUES (" & csn & ",'" & Replace(oprLog, "'", "''") & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "')"

            ' Without a positive count, execution falls through to the Return False after the Try.
            If NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr) > 0 Then
                Return True
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertOprLog")
        End Try
        Return False
    End Function
    Public Function GetOprLog(ByVal csn As Integer, startDate As Date, endDate As Date, ByVal dbStr As String) As List(Of ClassOprLog)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetOprLog(csn, startDate, endDate, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOprLog")
        End Try
        Return Nothing
    End Function
    Public Function GetOprLog(ByVal csn As Integer, startDate As Date, endDate As Date, ByVal sqlCon As IDbConnection) As List(Of ClassOprLog)
        Try
            Dim eventList As New List(Of ClassOprLog)
            ' Both bounds on oprDate are exclusive, as in GetClientEventLog, and the dates use the
            ' default Date-to-string conversion.
            Dim sqlStr As String = "SELECT centersn, oprDate, oprlog, oprNum FROM oprLog" & " WHERE (centersn = " & csn & ") AND (oprDate > '" & startDate & "' AND oprDate < '" & endDate & "')"
            Using sqlReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetOprLog")
                While sqlReader.Read
                    Dim oprLog As ClassOprLog = GetClassOprlogFromReader(sqlReader)
                    If oprLog IsNot Nothing Then
                        eventList.Add(oprLog)
                    End If
                End While
            End Using
            Return eventList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOprLog")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only oprlog is read through isStrDbNullReturnEmpty; the other three columns are assigned
    ''' raw, and any exception makes the caller skip the row.
    ''' </summary>
    Private Function GetClassOprlogFromReader(ByVal r As IDataReader) As ClassOprLog
        Try
            Dim clog As New ClassOprLog
            clog.centersn = r("centersn")
            clog.oprDate = r("oprDate")
            clog.oprlog = isStrDbNullReturnEmpty(r, "oprlog")
            clog.oprNum = r("oprNum")
            Return clog
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassOprlogFromReader")
        End Try
        Return Nothing
    End Function
    Private Function GetClassOprlogTmpFromReader(ByVal r As IDataReader) As ClassOprLog
        Try
            Dim clog As New ClassOprLog
            clog.centersn = r("centersn")
            clog.oprDate = r("oprDate")
            clog.oprlog = isStrDbNullReturnEmpty(r, "oprlog")
            clog.oprNum = r("oprNum")
            ' CByte throws for an oprState outside 0 to 255 or one that cannot be converted, and
            ' the Catch then drops that row.
            clog.oprState = CByte(r("oprState"))
            Return clog
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassOprlogTmpFromReader")
        End Try
        Return Nothing
    End Function

End Class
