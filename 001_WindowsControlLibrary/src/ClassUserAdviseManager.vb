' Reads and writes user feedback rows in the userAdvise table as ClassUserAdvise objects. Each
' string-based overload opens a connection from dbStr through GetIDbConntion, delegates to the
' IDbConnection overload, and disposes the connection afterwards. SQL text is built by
' concatenation, with single quotes in text values doubled, and each row is mapped through
' GetClassFromReader. Most methods log failures with WriteException, then return Nothing for
' queries and -1 for Insert.
Imports System.Data.OleDb
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog

Public Class ClassUserAdviseManager
    Implements InterfaceSqlCommon(Of ClassUserAdvise)

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Delete

    End Function

    Public Function Delete(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Delete

    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).DeleteByFlag

    End Function

    Public Function DeleteByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).DeleteByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the newest entry for one user, using top 1 ordered by createDate descending. Quotes
    ''' are doubled, so O'Neil becomes O''Neil. It fills the interface's GetClassByFlag slot, so
    ''' interface callers reach it under that name, and it has no Try of its own.
    ''' </summary>
    Public Function GetClassByUserName(ByVal sqlCon As IDbConnection, ByVal username As String) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag
        Dim returnT As ClassUserAdvise
        Dim sqlQuery As String = String.Format("select top 1 * from userAdvise where userName='{0}' order by createDate desc", Replace(username, "'", "''"))
        returnT = GetClassFromDataReader(Of ClassUserAdvise)(sqlCon, sqlQuery, "GetClassByUserName")
        Return returnT
    End Function

    ''' <summary>
    ''' Maps the current reader row by column name and trims the text columns. createDate, id and
    ''' src are converted implicitly. Any value that fails to convert is logged and yields Nothing,
    ''' and the list methods skip Nothing rows.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassFromReader
        Try
            Dim t As New ClassUserAdvise
            t.advise = Trim(r("advise"))
            t.createDate = r("createDate")
            t.id = r("id")
            t.src = r("src")
            t.userName = Trim(r("userName"))
            Return t
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByUserName(ByVal dbStr As String, ByVal st As DateTime, ByVal et As DateTime, ByVal src As EnumAccessDeviceType) As List(Of ClassUserAdvise)
        Try
            ' Using disposes the connection only after the inner call has built its complete list,
            ' so the returned list is unaffected.
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetListByUserName(conn, st, et, src)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 按时间和来源查询
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="st"></param>
    ''' <param name="et"></param>
    ''' <param name="src">0查询所有</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByUserName(ByVal sqlCon As IDbConnection, ByVal st As DateTime, ByVal et As DateTime, ByVal src As EnumAccessDeviceType) As List(Of ClassUserAdvise)
        Try
            ' The range is inclusive at both ends. st and et become text through default
            ' current-culture conversion, unlike Insert, which uses a fixed invariant format.
            Dim sqlQuery As String = "SELECT     id, userName, advise, createDate, src " & _
                     " FROM userAdvise WHERE  createDate>='" & st & "' and createDate<='" & et & "' "
            ' Any source other than 所有 appends a numeric equality test; for example, a source
            ' value of 2 adds " and src=2".
            If src <> EnumAccessDeviceType.所有 Then
                sqlQuery &= " and src=" & src
            End If
            ' The reader is disposed when the loop ends. No matches give an empty list, while
            ' Nothing is returned only after an exception.
            Using dr As IDataReader = SqlGetReader(sqlCon, sqlQuery, "GetListByUserName")
                Dim returnT As New List(Of ClassUserAdvise)
                While dr.Read
                    Dim t As ClassUserAdvise = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        returnT.Add(t)
                    End If
                End While
                Return returnT
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the interface's GetListByFlag slot, so interface callers reach this user-name lookup
    ''' under that name.
    ''' </summary>
    Public Function GetListByUserName(ByVal dbStr As String, ByVal userName As String) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetListByUserName(conn, userName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUserName(ByVal sqlCon As IDbConnection, ByVal userName As String) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag
        Try
            Dim sqlQuery As String = "SELECT     id, userName, advise, createDate, src " & _
                                    " FROM userAdvise WHERE  (userName = '" & Replace(Trim(userName), "'", "''") & "')"
            Using dr As IDataReader = SqlGetReader(sqlCon, sqlQuery, "GetListByUserName")
                Dim returnT As New List(Of ClassUserAdvise)
                While dr.Read
                    Dim t As ClassUserAdvise = GetClassFromReader(dr)
                    If t IsNot Nothing Then
                        returnT.Add(t)
                    End If
                End While
                Return returnT
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Insert
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ Insert")
        End Try
        ' Reached only when opening the connection fails, because the inner Insert catches its own
        ' errors.
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Insert
        Try
            Dim myt As ClassUserAdvise = t
            ' createDate is taken from Now at insert time, formatted invariantly as yyyy-MM-dd
            ' HH:mm:ss, so t.createDate is ignored and id is not written. Text is trimmed with
            ' quotes doubled, and src is written as a number.
            Dim sqlQuery As String = "INSERT INTO userAdvise " & _
                                     " (userName, advise, createDate, src) " & _
                                     " VALUES('" & Replace(Trim(myt.userName), "'", "''") & "','" & Replace(Trim(myt.advise), "'", "''") & "' ," & _
                                     "'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' ," & myt.src & " ) "
            ' Returns whatever SqlExecuteNonQuery reports, or -1 if building or running the
            ' statement throws.
            Return SqlExecuteNonQuery(sqlCon, sqlQuery)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Update

    End Function

    Public Function Update(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Update

    End Function


End Class
