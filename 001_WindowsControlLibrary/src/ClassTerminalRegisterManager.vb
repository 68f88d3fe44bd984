' Maps rows of the terminalRegister table to ClassTerminalRegister objects and back through the
' InterfaceSqlCommon contract. Each working operation has two overloads: one takes a connection
' string, opens and disposes its own connection, and hands off to the overload that takes an
' already open IDbConnection, which builds the SQL text and runs it through SqlExecuteNonQuery or
' SqlGetReader. All reads go through GetClassFromReader, so the column-to-property mapping lives
' in one place. Failures are logged through ClassMyLog and returned as Nothing or -1 rather than
' thrown, so callers must check the result.
Imports CommonDll
Imports NetLibrary

Public Class ClassTerminalRegisterManager
    Implements InterfaceSqlCommon(Of ClassTerminalRegister)


    ''' <summary>
    ''' Builds one item from the reader's current row, so the caller must already have advanced the
    ''' reader with Read. Text columns are trimmed so that padding does not reach callers. Any
    ''' conversion failure is logged and gives Nothing, the same result a lookup gives when nothing
    ''' matches.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTerminalRegister Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetClassFromReader
        Try
            Dim item As ClassTerminalRegister
            With r
                item = New ClassTerminalRegister() With {
               .createDate = r("createDate"),
               .regMac = Trim(r("regMac")),
               .regType = r("regType"),
               .sn = r("sn"),
               .terminalID = Trim(r("terminalID"))
                }
            End With
            Return item
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassFromReader")
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Inserts a row on the caller's open connection. The sn column is not written, and createDate
    ''' comes from the local clock at call time in an invariant year-month-day, literal T, 24-hour
    ''' format, so t.sn and t.createDate are ignored. Returns what SqlExecuteNonQuery returns, or -1
    ''' after a logged exception.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Insert
        Try
            With t
                ' The enum is narrowed to Byte so it is written as a bare number. A value outside
                ' 0 to 255 throws, is caught below and gives -1.
                Dim v As Byte = .regType
                ' Values are trimmed and their single quotes doubled so the text stays inside its
                ' literal; for example, ab'c is written as 'ab''c'.
                Dim sS As String = $"INSERT INTO terminalRegister (terminalID, createDate, regType, regMac) VALUES   ('{Replace(Trim(.terminalID), "'", "''")}','{Now.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)}',{v},'{Replace(Trim(.regMac), "'", "''")}')"
                Return SqlExecuteNonQuery(sqlCon, sS)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassFromReader")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a fresh connection for one insert. Using closes it even when the inner call returns,
    ''' and a failure to open gives -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassFromReader")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Update
        Throw New NotImplementedException()
    End Function

    Public Function Update(dbStr As String, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Update
        Throw New NotImplementedException()
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Delete
        Throw New NotImplementedException()
    End Function

    Public Function Delete(dbStr As String, t As ClassTerminalRegister) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).Delete
        Throw New NotImplementedException()
    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).DeleteByFlag
        Throw New NotImplementedException()
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTerminalRegister).DeleteByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassTerminalRegister) Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassTerminalRegister) Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassTerminalRegister) Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTerminalRegister) Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetListByFlag
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Connection-string form of the MAC lookup; the connection lives only for this one query.
    ''' </summary>
    Public Function GetClassByMac(dbStr As String, mac As String) As ClassTerminalRegister
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByMac(sqlCon, mac)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassByMac")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Satisfies the interface's string-keyed GetClassByFlag by treating the flag as a MAC, so
    ''' callers going through InterfaceSqlCommon get the MAC lookup.
    ''' </summary>
    Private Function GetClassByFlag2(dbStr As String, mac As String) As ClassTerminalRegister Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetClassByFlag
        Return GetClassByMac(dbStr, mac)
    End Function


    Public Function GetClassByMac(sqlCon As IDbConnection, mac As String) As ClassTerminalRegister
        Try
            ' The MAC is trimmed and quote-doubled the same way Insert stores it, so a value saved
            ' with surrounding spaces is still found.
            Dim sS As String = $"select * from terminalRegister where regMac='{Replace(Trim(mac), "'", "''")}'"
            Using r As IDataReader = SqlGetReader(sqlCon, sS, "ClassTerminalRegisterManager_ GetClassByMac")
                ' Returns on the first row, so when several rows share a MAC only the first one
                ' the database yields is used. With no rows the method falls through to Nothing,
                ' and Using disposes the reader in both cases.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassByMac")
        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag2(sqlCon As IDbConnection, mac As String) As ClassTerminalRegister Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetClassByFlag
        Return GetClassByMac(sqlCon, mac)
    End Function

    ''' <summary>
    ''' Same open, query and dispose pattern as GetClassByMac, keyed on terminalID instead.
    ''' </summary>
    Public Function GetClassByTerminalID(dbStr As String, terminalID As String) As ClassTerminalRegister
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTerminalID(sqlCon, terminalID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassByTerminalID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the first matching row or Nothing. Nothing also results when the query or the row
    ''' mapping fails, so the caller cannot tell a miss from an error.
    ''' </summary>
    Public Function GetClassByTerminalID(sqlCon As IDbConnection, terminalID As String) As ClassTerminalRegister
        Try
            Dim sS As String = $"select * from terminalRegister where terminalID='{Replace(Trim(terminalID), "'", "''")}'"
            Using r As IDataReader = SqlGetReader(sqlCon, sS, "ClassTerminalRegisterManager_ GetClassByTerminalID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalRegisterManager_ GetClassByTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassTerminalRegister Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetClassByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassTerminalRegister Implements InterfaceSqlCommon(Of ClassTerminalRegister).GetClassByFlag
        Throw New NotImplementedException()
    End Function
End Class
