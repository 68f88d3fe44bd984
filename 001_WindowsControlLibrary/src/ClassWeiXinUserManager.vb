Imports System.Data
Imports System.Data.Common
Imports NetLibrary
Imports CommonDll


''' <summary>
''' Wraps the weiXinUser and weixinLog tables in pairs of overloads. The overload that takes a
''' connection string opens a connection, calls the overload that takes an open IDbConnection, and
''' disposes the connection once that call returns. Every method catches its own exceptions, logs
''' them as Critical, and returns -1 or Nothing instead of throwing.
''' </summary>
Public Class ClassWeiXinUserManager

    ''' <summary>
    ''' Returns the row count from the connection overload. -1 means either the connection could not
    ''' be opened or the inner insert failed, because both layers use -1 for errors.
    ''' </summary>
    Function InsertWeixinLog(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal dbStr As String, ByVal actCode As EnumACKResult, ByVal tag As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertWeixinLog(weixin, server, userName, pwd, sqlCon, actCode, tag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWeixinLog")
        End Try
        Return -1
    End Function

    Function InsertWeixinLog(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal sqlCon As IDbConnection, ByVal actCode As EnumACKResult, ByVal tag As String) As Integer
        Try
            ' The action code is stored as a byte, the same form GetWeiXinLogByWeixin compares
            ' against.
            Dim acode As Byte = actCode
            Dim cmd As String = "INSERT INTO weixinLog (weixin, actCode, tag, server)  VALUES (@weixin,@acode,@tag,@server)"
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                ' Nothing arguments are bound as empty strings, so the table receives '' rather
                ' than NULL for weixin, tag and server.
                AddIdbSQLParameter("@weixin", If(weixin, ""), sqlComd)
                AddIdbSQLParameter("@acode", acode, sqlComd)
                AddIdbSQLParameter("@tag", If(tag, ""), sqlComd)
                AddIdbSQLParameter("@server", If(server, ""), sqlComd)
                ' ExecuteNonQuery returns the number of inserted rows, so a successful call yields
                ' 1.
                Return sqlComd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWeixinLog")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing both when no log matches and when an error occurs, so callers cannot tell
    ''' the two apart.
    ''' </summary>
    Function GetWeiXinLogByWeixin(ByVal weiXin As String, ByVal dbStr As String, ByVal actCode As EnumACKResult) As ClassWeixinLog
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetWeiXinLogByWeixin(weiXin, sqlcon, actCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeiXinLogByWeixin")
        End Try
        Return Nothing
    End Function

    Function GetWeiXinLogByWeixin(ByVal weiXin As String, ByVal sqlCon As IDbConnection, ByVal actCode As EnumACKResult) As ClassWeixinLog
        Try
            Dim cmd As String = "SELECT * FROM  weiXinlog where weixin=@weixin"
            Dim acode As Byte = actCode
            ' Only action codes 0 and 1 narrow the query. Any other code leaves the filter off,
            ' and the first log for the weixin is returned whatever its code. Because the code is
            ' a Byte, appending it as text yields a plain number such as " and actCode=1".
            Select Case acode
                Case 0, 1
                    cmd &= " and actCode=" & acode
            End Select
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                AddIdbSQLParameter("@weixin", If(weiXin, ""), sqlComd)
                Using r As IDataReader = sqlComd.ExecuteReader()
                    ' The loop returns on the first row, so at most one log is read, and with no
                    ' rows it falls through to Nothing. Without ORDER BY, the database decides
                    ' which row comes first.
                    While (r.Read)
                        Return GetWeixinLogFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeiXinLogByWeixin")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current reader row by column name. A missing column, or a DBNull that cannot
    ''' convert to the property type, throws; that is logged and turns into Nothing.
    ''' </summary>
    Function GetWeixinLogFromReader(ByVal r As IDataReader) As ClassWeixinLog
        Try
            Dim w As New ClassWeixinLog
            With w
                .systemTime = r("systemTime")
                .actCode = r("actCode")
                .server = r("server")
                .sn = r("sn")
                .weixin = r("weiXin")
                .tag = r("tag")
            End With
            Return w
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeixinLogFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Removes user rows, not log rows, because the inner overload deletes from weiXinUser. Returns
    ''' the number deleted: 0 when the weixin is unknown, -1 on error.
    ''' </summary>
    Function DeleteWeixin(ByVal weixin As String, ByVal dbStr As String) As Integer
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteWeixin(weixin, sqlcon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteWeixin")
        End Try
        Return -1
    End Function

    Function DeleteWeixin(ByVal weixin As String, ByVal sqlCon As IDbConnection) As Integer
        Try
            ' Every row with the given weixin is deleted, so duplicates are removed together.
            Dim cmd As String = "delete from  weiXinUser  where weixin=@weixin"
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                AddIdbSQLParameter("@weixin", If(weixin, ""), sqlComd)
                Return sqlComd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteWeixin")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns 1 on a successful insert and -1 on error. An existing row for the same weixin is not
    ''' checked for here; GetWeiXinByWeixin or UpdateWeixinByWeiXin are the calls that work with an
    ''' existing row.
    ''' </summary>
    Function InsertWeixin(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal dbStr As String, ByVal centersn As Integer) As Integer
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return InsertWeixin(weixin, server, userName, pwd, sqlcon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWeixin")
        End Try
        Return -1
    End Function

    Function InsertWeixin(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As Integer
        Try
            ' createDate and sn are not supplied, so the table itself must fill them before
            ' GetWeixinFromReader can read them back.
            Dim cmd As String = "INSERT INTO weiXinUser (weixin, server, userName, pwd, centersn)VALUES (@weixin,@server,@userName,@pwd , @centersn)"
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                AddIdbSQLParameter("@weixin", If(weixin, ""), sqlComd)
                AddIdbSQLParameter("@server", If(server, ""), sqlComd)
                AddIdbSQLParameter("@userName", If(userName, ""), sqlComd)
                AddIdbSQLParameter("@pwd", If(pwd, ""), sqlComd)
                AddIdbSQLParameter("@centersn", centersn, sqlComd)
                Return sqlComd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWeixin")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the number of rows changed. 0 means no row has this weixin, which is the case where
    ''' InsertWeixin would be needed instead.
    ''' </summary>
    Function UpdateWeixinByWeiXin(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal dbStr As String, ByVal centersn As Integer) As Integer
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return UpdateWeixinByWeiXin(weixin, server, userName, pwd, sqlcon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWeixinByWeiXin")
        End Try
        Return -1
    End Function


    Function UpdateWeixinByWeiXin(weixin As String, ByVal server As String, userName As String, pwd As String, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As Integer
        Try
            ' The weixin is used only as the key. Every other column, including pwd, is
            ' overwritten, and Nothing is written as an empty string.
            Dim cmd As String = "UPDATE weiXinUser SET  userName =@userName, pwd =@pwd,server=@server, " & "centersn=@centersn where weixin=@weixin"
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                AddIdbSQLParameter("@userName", If(userName, ""), sqlComd)
                AddIdbSQLParameter("@pwd", If(pwd, ""), sqlComd)
                AddIdbSQLParameter("@server", If(server, ""), sqlComd)
                AddIdbSQLParameter("@centersn", centersn, sqlComd)
                AddIdbSQLParameter("@weixin", If(weixin, ""), sqlComd)
                Return sqlComd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWeixinByWeiXin")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Looks up one user by weixin on a fresh connection. Nothing covers both no match and failure.
    ''' </summary>
    Function GetWeiXinByWeixin(ByVal weiXin As String, ByVal dbStr As String, Optional server As String = "") As ClassWeiXinUser
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetWeiXinByWeixin(weiXin, sqlcon, server)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeiXinByWeixin")
        End Try
        Return Nothing
    End Function

    Function GetWeiXinByWeixin(ByVal weiXin As String, ByVal sqlCon As IDbConnection, Optional server As String = "") As ClassWeiXinUser
        Try
            Dim cmd As String = "SELECT * FROM  weiXinUser where weixin=@weixin"
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = cmd
                AddIdbSQLParameter("@weixin", If(weiXin, ""), sqlComd)
                Using r As IDataReader = sqlComd.ExecuteReader()
                    ' Only the first matching row is mapped and returned; an empty result falls
                    ' through to Nothing.
                    While r.Read
                        Return GetWeixinFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeiXinByWeixin")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The With initializer converts each column implicitly. A DBNull in a String or Date column
    ''' therefore throws, and the method logs it and returns Nothing.
    ''' </summary>
    Function GetWeixinFromReader(ByVal r As IDataReader) As ClassWeiXinUser
        Try
            Return New ClassWeiXinUser() With {
            .createDate = r("createDate"),
            .centersn = r("centersn"),
            .pwd = r("pwd"),
            .server = r("server"),
            .sn = r("sn"),
            .userName = r("userName"),
            .weiXin = r("weiXin")
        }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWeixinFromReader")
        End Try
        Return Nothing
    End Function
End Class

''' <summary>
''' Plain data holder whose properties match the weiXinUser columns read by GetWeixinFromReader. sn
''' and createDate are filled only when a row is read back.
''' </summary>
Public Class ClassWeiXinUser
    Public Property centersn As Integer
    Public Property createDate As Date
    Public Property pwd As String
    Public Property userName As String
    Public Property server As String
    Public Property weiXin As String
    Public Property sn As Integer
End Class
