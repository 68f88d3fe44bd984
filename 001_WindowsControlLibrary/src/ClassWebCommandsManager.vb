' Keeps operator commands in the WebCommands table and reads a staging table, webCommandsTmp. New
' commands are inserted with batched False and cmdResult 0. Later, UpdateWebCommandsBatched and
' UpdateWebCommandsCmdResult change those two columns for one sn. Rows from either table become
' ClassWebCommands through GetWebCommandsFromReader, and GetWebCommandsListBasic runs any SELECT
' given to it through that mapper. As in the other managers, a connection-string overload opens a
' connection and delegates to the IDbConnection overload, and exceptions are logged and turned
' into Nothing, -1 or 0.
Imports CommonDll
Imports NetLibrary
Public Class ClassWebCommandsManager
    ''' <summary>
    ''' Returns the text form of the row with the highest sn, using the first row that maps without
    ''' error if several share that sn. It returns Nothing when the table is empty, when no row
    ''' maps, or on an error. Returning from inside both Using blocks still closes the reader and
    ''' then the connection.
    ''' </summary>
    Public Function GetLastWebCommands(ByVal dbStr As String) As String
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()

                Using rd As IDataReader = SqlGetReader(cn, "select * from webcommands where sn=(select max(sn)  from webcommands)", "GetLastWebCommands")
                    While rd.Read()
                        ' False means oprState is not read, so this row only needs the WebCommands
                        ' columns.
                        Dim ut = GetWebCommandsFromReader(rd, False)
                        If ut IsNot Nothing Then
                            Return ut.ToString
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastWebCommands")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns what SqlExecuteNonQuery reports, or -1 when the connection cannot be opened or the
    ''' update throws.
    ''' </summary>
    Public Function UpdateWebCommandsBatched(ByVal dbStr As String, ByVal sn As Integer, ByVal batched As Boolean) As Integer
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return UpdateWebCommandsBatched(cn, sn, batched)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsBatched")
        End Try
        Return -1
    End Function
    Public Function UpdateWebCommandsBatched(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer, ByVal batched As Boolean) As Integer
        Try
            ' A Boolean joined into a string becomes True or False, so the column is sent the
            ' quoted text 'True' or 'False', and the server must convert it. No row with that sn
            ' means nothing changes.
            Dim txt As String = "UPDATE WebCommands SET  batched ='" & batched & "'" & _
                " where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsBatched")
        End Try
        Return -1
    End Function
    Public Function UpdateWebCommandsCmdResult(ByVal dbStr As String, ByVal sn As Integer, ByVal cmdResult As EnumACKResult) As Integer
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return UpdateWebCommandsCmdResult(cn, sn, cmdResult)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsCmdResult")
        End Try
        Return -1
    End Function
    Public Function UpdateWebCommandsCmdResult(ByVal sqlCon As System.Data.IDbConnection, ByVal sn As Integer, ByVal cmdResult As EnumACKResult) As Integer
        Try
            ' In VB, joining an enum into a string writes its numeric value. For example, a member
            ' whose value is 2 gives "cmdResult =2".
            Dim txt As String = "UPDATE WebCommands SET  cmdResult =" & cmdResult & _
            " where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWebCommandsCmdResult")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the insert's row count, or -1 when the connection or the insert fails.
    ''' </summary>
    Public Function InsertWebCommands(ByVal dbStr As String, ByVal centersn As Integer, ByVal userName As String, ByVal oprCmd As String, ByVal ipAddr As String, ByVal computerName As String, ByVal cmdSrc As EnumAccessDeviceType) As Integer
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return InsertWebCommands(cn, centersn, userName, oprCmd, ipAddr, computerName, cmdSrc)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWebCommands")
        End Try
        Return -1
    End Function

    Public Function InsertWebCommands(ByVal sqlCon As System.Data.IDbConnection, ByVal centersn As Integer, ByVal userName As String, ByVal oprCmd As String, ByVal ipAddr As String, ByVal computerName As String, ByVal cmdSrc As EnumAccessDeviceType) As Integer
        Try
            ' oprTime is this machine's Now, passed as a date parameter. Every new
            ' command starts with batched False and cmdResult 0; cmdSrc is stored as its numeric
            ' value.
            Dim txt As String = "INSERT INTO WebCommands  " & _
            "(centersn, oprTime, oprCmd, ipAddress, computerName, userName, batched, cmdSrc, cmdResult) " & _
            " VALUES(" & centersn & " ,@oprTime ,@oprCmd ,@ipAddress ,@computerName ,@userName ,'" & False & "'," & cmdSrc & " ,0 )"
            Using sqlCmd As System.Data.IDbCommand = sqlCon.CreateCommand()
                sqlCmd.CommandText = txt
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = System.Data.CommandType.Text
                AddIdbSQLParameter("@oprTime", Now, sqlCmd)
                ' Null strings become empty strings, so every text parameter has a value.
                AddIdbSQLParameter("@oprCmd", If(oprCmd, String.Empty), sqlCmd)
                AddIdbSQLParameter("@ipAddress", If(ipAddr, String.Empty), sqlCmd)
                AddIdbSQLParameter("@computerName", If(computerName, String.Empty), sqlCmd)
                AddIdbSQLParameter("@userName", If(userName, String.Empty), sqlCmd)
                Return sqlCmd.ExecuteNonQuery
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertWebCommands")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns 0 on an exception, not -1 as the other methods here do.
    ''' </summary>
    Public Function DeleteWebCommandsTmp(ByVal dbStr As String) As Integer
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()

                Return DeleteWebCommandsTmp(cn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteWebCommandsTmp")
        End Try
        Return 0
    End Function

    Public Function DeleteWebCommandsTmp(ByVal sqlCon As System.Data.IDbConnection) As Integer
        Try
            ' Truncate removes every row of the staging table at once, with no filter.
            Dim txt As String = "truncate table webCommandsTmp"
            Return SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteWebCommandsTmp")
        End Try
        Return 0
    End Function

    Public Function GetWebCommandsTmpList(ByVal dbStr As String) As List(Of ClassWebCommands)
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetWebCommandsTmpList(cn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWebCommandsTmpList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the whole staging table with oprState included, because the flag is True.
    ''' </summary>
    Public Function GetWebCommandsTmpList(ByVal sqlCon As System.Data.IDbConnection) As List(Of ClassWebCommands)
        Try
            Dim txt As String = "select * from webCommandsTmp"
            Return GetWebCommandsListBasic(sqlCon, txt, True)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWebCommandsTmpList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' cmdText is run as given. The caller sets isContainsOprState to True only when the query
    ''' returns an oprState column.
    ''' </summary>
    Public Function GetWebCommandsListBasic(ByVal dbStr As String, ByVal cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassWebCommands)
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetWebCommandsListBasic(cn, cmdTxt, isContainsOprState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWebCommandsListBasic")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Rows that fail to map are skipped, so the list can be shorter than the result set. No rows
    ''' gives an empty list, and Nothing means the query itself failed.
    ''' </summary>
    Public Function GetWebCommandsListBasic(ByVal sqlCon As System.Data.IDbConnection, ByVal cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassWebCommands)
        Try
            Using reader As System.Data.IDataReader = SqlGetReader(sqlCon, cmdTxt, "GetWebCommandsListBasic")

                Dim ncList As New List(Of ClassWebCommands)
                While reader.Read()
                    Dim nc = GetWebCommandsFromReader(reader, isContainsOprState)
                    If nc IsNot Nothing Then
                        ncList.Add(nc)
                    End If
                End While
                Return ncList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWebCommandsListBasic")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' When isContainsOprState is True but the result has no oprState column, the read fails, so
    ''' each row is logged and returns Nothing. GetWebCommandsListBasic then drops those rows.
    ''' </summary>
    Public Function GetWebCommandsFromReader(ByVal r As System.Data.IDataReader, isContainsOprState As Boolean) As ClassWebCommands
        Try
            Dim o As New ClassWebCommands
            With o
                .Batched = r("Batched")
                .sn = r("sn")
                .centerSn = r("centerSn")
                .OprTime = r("OprTime")
                .OprCmd = r("OprCmd")
                .IpAddress = r("IpAddress")
                .ComputerName = r("ComputerName")
                .UserName = r("UserName")
                ' CType turns the stored number into the enum without checking that it is a
                ' defined member, so an unknown number is kept as it is.
                .CmdSrc = CType((r("CmdSrc")), EnumUserLoginMode)
                .cmdResult = r("cmdResult")
                If isContainsOprState Then
                    .oprState = r("oprState")
                End If

            End With
            Return o
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWebCommandsFromReader")
        End Try
        Return Nothing
    End Function
End Class
