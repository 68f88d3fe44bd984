' Maps the ZipTerminalReg and ZipTerminalServer database tables to simple property classes and
' gives each a manager class for reading and writing rows. Most operations come in pairs: the
' overload taking a connection string opens a connection, disposes it through Using, and delegates
' to the overload taking an already open IDbConnection, which builds the SQL text and runs it
' through NetLibrary.ModuleSql. Exceptions are logged through ClassMyLog and not rethrown, so
' callers see -1 from write methods and Nothing from read methods. The server manager also keeps
' an in-memory table of server records keyed by zip code; Init fills it and
' GetZipTerminalServerByZipCode reads it, so lookups find nothing until Init has run.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports System.Data
Imports System.Collections

''' <summary>
''' 邮编与终端注册池  维护终端的注册
''' </summary>
''' <remarks></remarks>
Public Class ClassZipTerminalRegManager
    Implements InterfaceSqlCommon(Of ClassZipTerminalReg)

    ''' <summary>
    ''' Opens a short-lived connection for a single delete. If opening the connection throws, the
    ''' error is logged and -1 is returned. If the delete itself fails, DeleteByTerminalid already
    ''' returns -1, and that value is passed through.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByTerminalid(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_DeleteByTerminalid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row whose terminalID equals the trimmed ID, using the caller's open
    ''' connection. On success it returns whatever SqlExecuteNonQuery returns; on an exception it
    ''' returns -1.
    ''' </summary>
    Public Function DeleteByTerminalid(ByVal sqlCon As IDbConnection, ByVal t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Delete
        Try
            ' Each single quote in the ID is doubled so the value stays inside the quoted SQL
            ' literal. For example, AB'C becomes 'AB''C'.
            Dim sqlStr = "delete from ZipTerminalReg where terminalID='" & Replace(Trim(t.terminalID), "'", "''") & "'"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_DeleteByTerminalid")
        End Try
        Return -1
    End Function


    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).DeleteByFlag

    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).DeleteByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets callers that hold only a connection string look up one registration. Failures are
    ''' logged and give Nothing, which is the same result as having no matching row.
    ''' </summary>
    Public Function GetClassByTerminalid(ByVal dbStr As String, ByVal tid As String) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTerminalid(sqlCon, tid)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByTerminalid")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The tid value is used as given and is not trimmed here, unlike in Insert and Delete. To
    ''' match the trimmed IDs that Insert stores, callers must pass an already trimmed ID.
    ''' </summary>
    Public Function GetClassByTerminalid(ByVal sqlCon As IDbConnection, ByVal tid As String) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Try
            Dim sqlStr As String
            sqlStr = "select * from ZipTerminalReg where terminalID='" & Replace(tid, "'", "''") & "'"

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetClassByTerminalid")
                ' The Return inside the loop takes only the first row the query yields, and the
                ' Using block disposes the reader on the way out. If there is no row, control
                ' falls through to Return Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies one row from the reader into a new object without advancing the reader. The string
    ''' columns are trimmed but sn is not. The Date and Integer targets rely on implicit conversion,
    ''' so a NULL in any of these five columns throws. That error is logged and Nothing is returned.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassFromReader
        Try
            Dim t As New ClassZipTerminalReg With {.createDate = r.Item("createDate"),
                                                   .regAddr = Trim(r.Item("regAddr")),
                                                   .sn = r.Item("sn"),
                                                   .terminalID = Trim(r.Item("terminalID")),
                                                   .zip = Trim(r.Item("zip"))
            }
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper around Insert(IDbConnection). Because the inner method also
    ''' returns -1 when validation fails, a caller cannot tell a rejected record from a database
    ''' error.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Validates the record before building any SQL. Trim on a Nothing value yields an empty
    ''' string, so a missing terminalID or regAddr fails the length checks instead of throwing.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Insert
        Try
            With t
                ' A terminalID shorter than 10 characters after trimming is rejected. For example,
                ' "  12345  " trims to length 5 and returns -1 without touching the database.
                If Trim(.terminalID).Length < 10 Then
                    Return -1
                End If
                ' The registration address must be at least 3 characters after trimming.
                If Trim(.regAddr).Length < 3 Then
                    Return -1
                End If

                Dim sqlStr As String
                ' Only terminalID and regAddr are written. The zip, sn and createDate columns are
                ' not set by this statement; zip is filled later by UpdateZip.
                sqlStr = "INSERT INTO ZipTerminalReg " &
                    " (terminalID, regAddr) " &
                    " VALUES    " &
                    " ('" & Replace(Trim(.terminalID), "'", "''") & "','" &
                    Replace(Trim(.regAddr), "'", "''") &
                    "')"
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's Update entry point. Through UpdateZip, it changes only the zip column of an
    ''' existing registration.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateZip(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets zip for every row whose terminalID equals the trimmed ID. Both values are trimmed and
    ''' have their quotes doubled. If no row has that ID, the statement matches nothing and no row
    ''' is inserted.
    ''' </summary>
    Public Function UpdateZip(ByVal sqlCon As IDbConnection, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Update
        Try
            Dim sqlStr As String
            sqlStr = "UPDATE ZipTerminalReg SET " &
                "zip ='" & Replace(Trim(t.zip), "'", "''") & "' " &
                "where terminalID='" & Replace(Trim(t.terminalID), "'", "''") & "'"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalRegManager_Update")
        End Try
        Return -1
    End Function


End Class


''' <summary>
''' 邮编与终端注册信息表
''' </summary>
''' <remarks></remarks>
Public Class ClassZipTerminalReg

    ''' <summary>
    ''' An unset createDate holds Date's default value, and ToString formats that value like any
    ''' other date.
    ''' </summary>
    Public Property createDate As Date = Nothing

    Public Property zip As String


    Public Property regAddr As String

    Public Property terminalID As String

    Public Property sn As Integer

    Public Overrides Function ToString() As String
        ' Joins the fields with commas in the order sn, terminalID, regAddr, zip, createDate, with
        ' the date formatted as yyyyMMdd HH:mm:ss. A Nothing string field shows as an empty slot
        ' between two commas.
        Return sn & "," & terminalID & "," & regAddr & "," & zip & "," & createDate.ToString("yyyyMMdd HH:mm:ss")
    End Function

End Class
''' <summary>
''' 邮编终端服务信息表
''' </summary>
Public Class ClassZipTerminalServer
    Public Property Zip As String

    Public Property Ip As String

    Public Property Port As Integer

    Public Property createDate As Date = Nothing


End Class

''' <summary>
''' Reads ZipTerminalServer rows and caches them by zip code for fast lookups.
''' </summary>
Public Class ClassZipTerminalServerManager
    Implements InterfaceSqlCommon(Of ClassZipTerminalServer)

    ''' <summary>
    ''' Maps a Zip string to a ClassZipTerminalServer. The Synchronized wrapper makes each single
    ''' Add, Clear or Item call thread-safe, but a reload as a whole is not atomic.
    ''' </summary>
    Private zipHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Rebuilds the cache from the database. Between Clear and the end of the loop, concurrent
    ''' lookups can see an empty or partly filled table. If GetList fails and returns Nothing, the
    ''' cache is left empty.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)

        Try
            zipHash.Clear()
            Dim list = GetList(dbStr)
            If list IsNot Nothing Then
                For Each itm In list
                    ' Hashtable.Add throws when the key already exists. Two rows with the same Zip
                    ' therefore stop loading at the second one, keeping only the entries added
                    ' before it, and the exception is logged by the Catch below.
                    zipHash.Add(itm.Zip, itm)
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalServerManager_init")
        End Try

    End Sub

    ''' <summary>
    ''' Reads only the cache and never the database. A zip code that is not cached returns Nothing,
    ''' and a Nothing zipCode throws because Hashtable rejects null keys.
    ''' </summary>
    Public Function GetZipTerminalServerByZipCode(zipCode As String) As ClassZipTerminalServer
        GetZipTerminalServerByZipCode = zipHash.Item(zipCode)
    End Function

    ''' <summary>
    ''' Loads all server rows over a temporary connection. It returns Nothing if opening the
    ''' connection fails.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String) As List(Of ClassZipTerminalServer)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalServerManager_GetList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds a list from every row. Rows that GetClassFromReader cannot convert come back as
    ''' Nothing and are skipped, so a row with a NULL column is dropped without stopping the load.
    ''' An empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetList(ByVal sqlCon As IDbConnection) As List(Of ClassZipTerminalServer)
        Try
            Dim sqlStr As String
            sqlStr = "select * from ZipTerminalServer"

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassZipTerminalServerManager_GetList")
                Dim lst As New List(Of ClassZipTerminalServer)
                While r.Read
                    Dim t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        lst.Add(t)
                    End If

                End While
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassZipTerminalServerManager_GetList")
        End Try
        Return Nothing
    End Function


    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Delete

    End Function


    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Delete

    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).DeleteByFlag

    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).DeleteByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one server straight from the database, bypassing the cache. Errors are logged and
    ''' give Nothing.
    ''' </summary>
    Public Function GetClassByZipCode(ByVal dbStr As String, ByVal zipCode As String) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByZipCode(sqlCon, zipCode)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByZipCode")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The zip code is quoted with doubled single quotes and is not trimmed. As with the
    ''' registration lookup, only the first matching row is returned.
    ''' </summary>
    Public Function GetClassByZipCode(ByVal sqlCon As IDbConnection, ByVal zipCode As String) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM ZipTerminalServer where zip='" & Replace(zipCode, "'", "''") & "'"

            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetClassByZipCode")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassByZipCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Zip, Ip and Port are copied without trimming, so any padding stored in the database stays in
    ''' the cache keys that Init builds. A NULL in any of the four columns makes the conversion
    ''' throw, and Nothing is returned.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassFromReader
        Try
            Dim t As New ClassZipTerminalServer With {.createDate = r.Item("createDate"),
                                                   .Ip = r.Item("Ip"),
                                                   .Port = r.Item("Port"),
                                                   .Zip = r.Item("Zip")
            }
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByZipCode(ByVal dbStr As String, ByVal zipCode As String) As List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag

        Return Nothing
    End Function


    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal zipCode As String) As List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag

        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Insert

    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Insert

    End Function

    Public Function Update(ByVal dbStr As String, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Update

    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Update

    End Function


End Class
