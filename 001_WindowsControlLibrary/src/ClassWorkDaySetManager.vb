Imports NetLibrary
Imports CommonDll
Imports System.Data
Imports System.Data.Common

''' <summary>
''' Reads and writes WorkDaySet rows keyed by terminal id and work day, each row holding a byte
''' array. Each operation has a connection overload and a connection-string overload that opens a
''' connection, delegates and disposes it. Errors are logged and mapped to -1 or Nothing.
''' </summary>
Public Class ClassWorkDaySetManager
    ''' <summary>
    ''' Returns the number of rows updated. 0 means no row exists for this terminal and day, so an
    ''' insert is needed instead.
    ''' </summary>
    Public Function UpdateWorkDaySet(tid As String, workDay As Integer, data() As Byte, sqlCon As IDbConnection) As Integer
        Try
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                ' CreateCommand already ties the command to sqlCon, so setting Connection again
                ' leaves it unchanged.
                sqlComd.Connection = sqlCon
                sqlComd.CommandText = "UPDATE WorkDaySet SET  data = @data where terminalid=@tid and workDay=@wd"
                AddIdbSQLParameter("@tid", tid, sqlComd)
                AddIdbSQLParameter("@data", data, sqlComd)
                AddIdbSQLParameter("@wd", workDay, sqlComd)
                Return sqlComd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWorkDaySet")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' tid is passed through as is, so Nothing is not turned into an empty string the way
    ''' GetWorkDaySetByTid does.
    ''' </summary>
    Public Function UpdateWorkDaySet(tid As String, workDay As Integer, data() As Byte, dbStr As String) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateWorkDaySet(tid, workDay, data, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWorkDaySet")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' There is no existence check, so calling this for a terminal and day that already has a row
    ''' adds another row unless the table forbids it.
    ''' </summary>
    Public Function InsertWorkDaySet(tid As String, workDay As Integer, data() As Byte, sqlCon As IDbConnection) As Integer
        Try
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.Connection = sqlCon
                sqlComd.CommandText = "INSERT INTO WorkDaySet (terminalid, workDay, data) VALUES (@tid,@wd,@data)"
                AddIdbSQLParameter("@tid", tid, sqlComd)
                AddIdbSQLParameter("@wd", workDay, sqlComd)
                AddIdbSQLParameter("@data", data, sqlComd)
                Return sqlComd.ExecuteNonQuery
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsetWorkDaySet")
        End Try
        Return -1
    End Function

    Public Function InsertWorkDaySet(tid As String, workDay As Integer, data() As Byte, dbStr As String) As Integer
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertWorkDaySet(tid, workDay, data, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsetWorkDaySet")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The argument order differs between overloads: workDay comes before the connection here but
    ''' after dbStr in the other overload.
    ''' </summary>
    Public Function GetWorkDaySetByTid(tid As String, workDay As Integer, sqlCon As IDbConnection) As ClassWorkDaySet
        Try
            ' workDay is an Integer, so concatenating it yields only digits; the terminal id stays
            ' a bound parameter.
            Dim sqlcmd As String = "select * from WorkDaySet where terminalid=@tid and workDay=" & workDay
            Using sqlComd As IDbCommand = sqlCon.CreateCommand()
                sqlComd.CommandText = sqlcmd
                AddIdbSQLParameter("@tid", If(tid, ""), sqlComd)
                Using r As IDataReader = sqlComd.ExecuteReader()
                    ' Returns the first matching row, or Nothing when none exists or the read
                    ' fails.
                    While (r.Read)
                        Return GetClassWorkDaySetFromDataReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkDaySetByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetWorkDaySetByTid(tid As String, dbStr As String, workDay As Integer) As ClassWorkDaySet
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetWorkDaySetByTid(tid, workDay, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkDaySetByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The data column is assigned directly to the byte array property, so a DBNull there throws
    ''' and the method returns Nothing.
    ''' </summary>
    Public Function GetClassWorkDaySetFromDataReader(r As IDataReader) As ClassWorkDaySet
        Try
            Return New ClassWorkDaySet With {
                .createDate = r("createDate"),
                .data = r("data"),
                .Sn = r("Sn"),
                .terminalid = r("terminalid"),
                .workDay = r("workDay")
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassWorkDaySetFromDataReader")
        End Try
        Return Nothing
    End Function
End Class
