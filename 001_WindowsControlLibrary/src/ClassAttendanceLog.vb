' Reads and writes rows of the attendanceLog table as ClassAttendanceLog objects, which are
' declared at the bottom. Each working operation comes in two overloads. The one taking a
' connection string opens a connection through GetIDbConntion and hands it to the overload taking
' an IDbConnection, then disposes it. The connection overload builds a SQL string, runs it through
' SqlGetReader or SqlExecuteNonQuery, and maps rows with GetClassFromReader. Errors are logged
' with WriteException and returned as -1 or Nothing instead of being thrown. The Delete and
' flag-based members return -1 or Nothing without touching the database.
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog
Imports System.Globalization
Public Class ClassAttendanceLogManager
    Implements InterfaceSqlCommon(Of ClassAttendanceLog)


    ''' <summary>
    ''' Returns -1 without touching the database, as do the other Delete and DeleteByFlag
    ''' implementations below.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Delete
        Return -1
    End Function

    Public Function DeleteNotUse(ByVal sqlCon As IDbConnection, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Delete

        Return -1
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).DeleteByFlag
        Return -1
    End Function

    Public Function DeleteByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).DeleteByFlag
        Return -1
    End Function

    ''' <summary>
    ''' Like every GetClassByFlag and GetListByFlag implementation here, this returns Nothing
    ''' without querying, so callers must handle a Nothing result.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassAttendanceLog Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassAttendanceLog Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassAttendanceLog Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassAttendanceLog Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row by column name. A missing column, or a DBNull in a string or
    ''' date column, makes a cast throw; the exception is logged and Nothing is returned, which
    ''' GetListBy treats as a row to skip. The numeric status and type columns are narrowed with
    ''' CByte and stored into the enum properties.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassAttendanceLog Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetClassFromReader
        Try
            Dim aClass As New ClassAttendanceLog With {
                .attendanceStatus = CByte(r.Item("attendanceStatus")),
                .createDate = CDate(r.Item("createDate")),
                .humanName = CStr(r.Item("humanName")),
                .memo = CStr(r.Item("memo")),
                .sn = CInt(r.Item("sn")),
                .workCardID = CStr(r.Item("workCardID")),
                .workType = CByte(r.Item("workType"))
            }
            Return aClass
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassAttendanceLog) Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassAttendanceLog) Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassAttendanceLog) Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassAttendanceLog) Implements InterfaceSqlCommon(Of ClassAttendanceLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListBy(ByVal dbStr As String, ByVal workCardID As String, ByVal humanName As String, ByVal workType As EnumAttendaceWorkType, ByVal attendanceStatus As EnumAttendanceStatus, ByVal beginDate As DateTime, ByVal endDate As DateTime) As List(Of ClassAttendanceLog)
        Try
            ' The connection exists only for this call, and the Using block disposes it even when
            ' the inner overload returns or throws. The Catch here mainly covers failures to
            ' create or open the connection, because the inner overload logs its own errors.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, workCardID, humanName, workType, attendanceStatus, beginDate, endDate)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a condition only for each filter that is set: a non-empty workCardID or humanName, a
    ''' workType or attendanceStatus other than 所有, or a date range. A Nothing string makes .Length
    ''' throw, which is logged and yields Nothing. When no rows match, the result is an empty list,
    ''' not Nothing.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal workCardID As String, ByVal humanName As String, ByVal workType As EnumAttendaceWorkType, ByVal attendanceStatus As EnumAttendanceStatus, ByVal beginDate As DateTime, ByVal endDate As DateTime) As List(Of ClassAttendanceLog)
        Try
            Dim sqlStr As String = String.Format("select * from attendanceLog ")
            Dim strList As New List(Of String)
            If workCardID.Length > 0 Then
                ' The value is trimmed and its single quotes are doubled before it goes into the
                ' literal, so " A'1 " becomes workCardID='A''1'.
                strList.Add(String.Format(" workCardID='{0}' ", Replace(Trim(workCardID), "'", "''")))
            End If
            If humanName.Length > 0 Then
                strList.Add(String.Format(" humanName='{0}' ", Replace(Trim(humanName), "'", "''")))
            End If
            If workType <> EnumAttendaceWorkType.所有 Then
                ' Converting to Integer puts the enum's numeric value into the SQL; formatting the
                ' enum directly would write its member name.
                Dim work As Integer = workType
                strList.Add(String.Format(" workType={0} ", work))
            End If
            If attendanceStatus <> EnumAttendanceStatus.所有 Then
                Dim status As Integer = attendanceStatus
                strList.Add(String.Format(" attendanceStatus={0} ", status))
            End If
            ' The date filter applies only when beginDate and endDate differ. Equal values, even
            ' at the same instant, mean no date filter. Otherwise both ends widen to whole days:
            ' begin 15:30 becomes 00:00:00 on that day, end 08:00 becomes the midnight that starts
            ' the next day, which is excluded. The bounds are written in an invariant ISO 8601 format.
            If beginDate <> endDate Then
                Dim d As New DateTime(beginDate.Year, beginDate.Month, beginDate.Day, 0, 0, 0)
                Dim h As DateTime = New DateTime(endDate.Year, endDate.Month, endDate.Day, 0, 0, 0).AddDays(1)
                strList.Add(String.Format(" createDate>='{0}' and createDate<'{1}' ", d.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture), h.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture)))
            End If
            ' Conditions are joined with and, and with none set the query returns every row. For
            ' example, workCardID "A1" with a date range gives select * from attendanceLog  where
            ' workCardID='A1'  and  createDate>='...'  and createDate<'...'.
            If strList.Count > 0 Then
                Dim strWhere As String = String.Join(" and ", strList)
                sqlStr += " where " + strWhere
            End If
            Dim classList As New List(Of ClassAttendanceLog)
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassAttendanceLogManager_ GetListBy")
                While reader.Read
                    Dim aClass As ClassAttendanceLog = GetClassFromReader(reader)
                    ' Rows that GetClassFromReader could not map come back as Nothing and are left
                    ' out, so one bad row does not fail the whole list.
                    If aClass IsNot Nothing Then
                        classList.Add(aClass)
                    End If
                End While
            End Using
            Return classList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the overload that takes one. A failure to connect
    ''' or open is logged and returns -1.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception

            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ Insert")
        End Try
        Return -1

    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Insert
        Try

            ' The createDate of t is ignored, and the row gets the current local time, formatted
            ' invariantly. sn is not in the column list.
            With t
                Dim w As Integer = .workType
                Dim c As Integer = .attendanceStatus

                Dim sqlStr As String = String.Format("INSERT INTO attendanceLog  (workCardID, humanName, createDate, workType, attendanceStatus, memo) " &
               " VALUES ('{0}','{1}','{2}',{3},{4},'{5}')",
                    Replace(Trim(.workCardID), "'", "''"),
                    Replace(Trim(.humanName), "'", "''"),
                     Now.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture),
                    w,
                    c,
              Replace(Trim(.memo), "'", "''"))
                ' Passes on whatever SqlExecuteNonQuery returns; the -1 below is returned only
                ' after a caught exception.
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Finds the row by sn and rewrites every other column. createDate is reset to the current time
    ''' instead of taken from t, so every update also changes the record's timestamp. With the
    ''' default sn of -1, the WHERE clause matches only a row whose sn is -1.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassAttendanceLog) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceLog).Update

        Try

            With t
                Dim w As Integer = .workType
                Dim c As Integer = .attendanceStatus
                Dim sqlStr As String = String.Format("UPDATE attendanceLog  SET workCardID ='{0}', humanName ='{1}', createDate ='{2}', workType ={3}, attendanceStatus ={4}, memo ='{5}' where sn={6}",
                    Replace(Trim(.workCardID), "'", "''"),
                    Replace(Trim(.humanName), "'", "''"),
                    Now.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture),
                    w,
                    c,
                    Replace(Trim(.memo), "'", "''"),
                    .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassAttendanceLogManager_ Update")
        End Try
        Return -1


    End Function


End Class
''' <summary>
''' Holds one attendanceLog row. String properties start empty so that the Trim and Replace calls in
''' Insert and Update always get a value. Both enums start at 未知, sn starts at -1, and createDate
''' holds the time the object was constructed.
''' </summary>
Public Class ClassAttendanceLog
    Property memo As String = ""
    Property attendanceStatus As EnumAttendanceStatus = EnumAttendanceStatus.未知
    Property workType As EnumAttendaceWorkType = EnumAttendaceWorkType.未知
    Property createDate As Date = Now
    Property humanName As String = ""
    Property workCardID As String = ""
    Property sn As Integer = -1
End Class
