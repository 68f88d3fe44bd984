''' <summary>
''' Thin SqlClient wrappers. Every function catches any exception, logs it as Critical through
''' My.Application.Log, and returns a fallback value (Nothing, False or -1). Each operation has one
''' overload that uses a connection the caller owns and has already opened, and another that opens
''' and disposes its own connection from a connection string.
''' </summary>
Public Module ModuleSql
    ''' <summary>
    ''' Nothing is returned both when ExecuteScalar finds no row and when the call fails, so the two
    ''' cases cannot be told apart.
    ''' </summary>
    Public Function SqlGetExecuteScalar(ByVal myconn As System.Data.SqlClient.SqlConnection, ByVal cmdstr As String) As Object
        Try
            Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                Return cmd.ExecuteScalar()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar1")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens and disposes its own connection for this one call.
    ''' </summary>
    Public Function SqlGetExecuteScalar(ByVal sqlCnStr As String, ByVal cmdstr As String) As Object
        Try
            Using myconn As New SqlClient.SqlConnection(sqlCnStr)
                myconn.Open()
                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetExecuteScalar")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The returned reader stays open on the caller's connection. The caller must close it, and
    ''' until then that connection cannot run another command unless MARS is enabled.
    ''' </summary>
    Public Function SqlGetReader(ByVal myconn As System.Data.SqlClient.SqlConnection, ByVal cmdstr As String, src As String) As System.Data.SqlClient.SqlDataReader
        Try
            Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                Return cmd.ExecuteReader()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetReader --src:" & src)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports only whether at least one row exists; False also means the query failed.
    ''' </summary>
    Public Function SqlGetReader(ByVal dbCnStr As String, ByVal cmdstr As String, src As String) As Boolean
        Try
            Using myconn As New SqlClient.SqlConnection(dbCnStr)
                myconn.Open()
                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                    Using myDataReader = cmd.ExecuteReader()
                        If myDataReader.HasRows Then
                            Return True
                        End If
                        Return False
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlGetReader1  --src:" & src)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Returns the affected row count or -1. ExecuteNonQuery itself also returns -1 for statements
    ''' such as SELECT, so -1 alone does not prove an error.
    ''' </summary>
    Public Function SqlExecuteNonQuery(ByVal myconn As System.Data.SqlClient.SqlConnection, ByVal cmdstr As String) As Integer
        Try
            Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteNonQuery")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs a command the caller built, for example one with parameters. Its Connection must
    ''' already be set and open.
    ''' </summary>
    Public Function SqlExecuteCommand(ByVal sqlCmd As SqlClient.SqlCommand) As Integer
        Try
            Return sqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteCommand")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of SqlExecuteNonQuery, with the same -1 convention.
    ''' </summary>
    Public Function SqlExecuteNonQuery(ByVal sqlCnStr As String, ByVal cmdstr As String) As Integer
        Try
            Using myconn As New SqlClient.SqlConnection(sqlCnStr)
                myconn.Open()
                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdstr, myconn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SqlExecuteNonQuery1")
        End Try
        Return -1
    End Function

End Module
