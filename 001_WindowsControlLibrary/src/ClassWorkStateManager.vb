' Reads and writes vehicle work-state interval rows that are stored in one table per month. Each
' public query or insert has two overloads: one opens and disposes its own connection from a
' connection string, and the other does the work on a connection the caller has already opened. A
' date range is split into months with GetMonthStr, and each month's table name comes from
' GetTableName. Per-month results are then joined into one list or added into one total.
' Exceptions are logged and turned into Nothing, -1 or 0 instead of being thrown to the caller.
Imports NetLibrary
Imports NetLibrary.ModuleEnum
Imports CommonDll

Public Class ClassWorkStateManager

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Returns Nothing if the connection cannot be opened or the query fails.
    ''' </summary>
    Public Function GetWorkStateList(ByVal tidList As List(Of String), ByVal beginDate As Date, ByVal endDate As Date, ByVal dbStr As String, Optional ByVal cs As EnumCarRunState = EnumCarRunState.所有) As List(Of ClassWorkState)
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetWorkStateList(tidList, beginDate, endDate, cn, cs)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Callers must check for Nothing: an empty overall result gives Nothing, not an empty list.
    ''' </summary>
    Public Function GetWorkStateList(ByVal tidList As List(Of String), ByVal beginDate As Date, ByVal endDate As Date, ByVal sqlCon As IDbConnection, Optional ByVal cs As EnumCarRunState = EnumCarRunState.所有) As List(Of ClassWorkState)
        Try
            Dim l As New List(Of DateInMonth)
            GetMonthStr(beginDate, endDate, l, EnumTableStoreType.分月存储)
            Dim totalList As New List(Of ClassWorkState)
            For Each dm As DateInMonth In l
                Dim tmp As List(Of ClassWorkState) = GetWorkStateListSingleMonth(tidList, dm, sqlCon, cs)
                ' A month that has no rows or that failed gives Nothing and is skipped. The other
                ' months still contribute, and a failed month looks the same as an empty one.
                If tmp IsNot Nothing Then
                    totalList.AddRange(tmp)
                End If
            Next
            If totalList.Count > 0 Then
                Return totalList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins Vehicle to get VehicleNO, so interval rows whose tid has no Vehicle row are dropped.
    ''' Only intervals that both begin and end within the month's bounds are returned. The dates are
    ''' concatenated into the SQL as text literals.
    ''' </summary>
    Public Function GetWorkStateListSingleMonth(ByVal tidList As List(Of String), ByVal dm As DateInMonth, ByVal sqlCon As IDbConnection, Optional ByVal cs As EnumCarRunState = EnumCarRunState.所有) As List(Of ClassWorkState)
        Try
            Dim b As String = GetTableName(dm.StartDate, EnumTableName.ClassWorkState, EnumTableStoreType.分月存储)
            Dim sqlStr As String = "SELECT " & b & ".*, Vehicle.VehicleNO  FROM  " & b & " INNER JOIN  Vehicle ON " & b & ".tid = Vehicle.TerminalID  where " & b & ".beginDate>='" & dm.StartDate & "' and " & b & ".endDate<='" & dm.EndDate & "' "
            Using com As IDbCommand = sqlCon.CreateCommand()
            ' Each tid becomes its own parameter: three tids give "in (@tid0,@tid1,@tid2)". An
            ' empty list adds no tid filter, so every vehicle's rows are returned. A Nothing entry
            ' is sent as DBNull, which matches no row inside IN.
            If tidList.Count > 0 Then
                Dim names As New List(Of String)
                For i As Integer = 0 To tidList.Count - 1
                    Dim p As IDbDataParameter = com.CreateParameter()
                    p.ParameterName = "@tid" & i
                    p.DbType = DbType.String
                    p.Value = If(tidList(i), CObj(DBNull.Value))
                    com.Parameters.Add(p)
                    names.Add(p.ParameterName)
                Next
                sqlStr = sqlStr & " and " & b & ".tid in (" & String.Join(",", names) & ")"
            End If
            ' The default 所有 means no state filter. Any other state is compared by its numeric
            ' value.
            If cs <> EnumCarRunState.所有 Then
                Dim t As Byte = cs
                sqlStr = sqlStr & " and currentWorkState=" & t
            End If
            com.CommandText = sqlStr
            com.CommandType = CommandType.Text
            com.Connection = sqlCon
            Using r As IDataReader = com.ExecuteReader()
                Dim l As New List(Of ClassWorkState)
                Do While r.Read()
                    ' A row that cannot be mapped gives Nothing and is left out, and the remaining
                    ' rows are still read.
                    Dim w As ClassWorkState = GetClassFromReader(r)
                    If w IsNot Nothing Then
                        l.Add(w)
                    End If
                Loop
                If l.Count > 0 Then
                    Return l
                Else
                    Return Nothing
                End If
            End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateListSingleMonth")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' If opening fails, no value is returned after the Catch, so this overload gives 0, while the
    ''' connection overload gives -1.
    ''' </summary>
    Public Function Insert(ByVal ws As ClassWorkState, ByVal dbStr As String) As Integer
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Insert(ws, cn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWorkStateManager_Insert")
        End Try
    End Function
    Public Function Insert(ByVal ws As ClassWorkState, ByVal sqlCon As IDbConnection) As Integer
        Try
            ' The table is chosen by the current time, not by ws.BeginDate: it is the month of the
            ' row's createDate, by which GetWorkStateTimeByTid picks each month's rows.
            Dim b As String = NetLibrary.GetTableName(Now, EnumTableName.ClassWorkState, EnumTableStoreType.分月存储)
            With ws
                ' Only tid is quoted, with each single quote doubled. The dates and numbers are
                ' concatenated as literals, and the state and power flag are written as bytes.
                ' createDate is not in the column list.
                Dim sql As String = "INSERT INTO " & b & " (tid, beginDate, endDate, currentWorkState, speed, IsPowerOn, BeginLng, BeginLat, EndLng, EndLat, BeginDistance, EndDistance, BeginOil, EndOil)" & "VALUES ('" & Replace(.Tid, "'", "''") & "','" & .BeginDate & "','" & .EndDate & "'," & CByte(.CurrentWorkState) & "," & .speed & "," & CByte(.IsPowerOn) & "," & .BeginLng & "," & .BeginLat & "," & .EndLng & "," & .EndLat & "," & .BeginDistance & "," & .EndDistance & "," & .BeginOil & "," & .EndOil & ")"
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWorkStateManager_Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Maps columns by name with implicit conversions. The reader must include VehicleNO, as the
    ''' joined query in GetWorkStateListSingleMonth does. A DBNull in any mapped column makes the
    ''' conversion throw, and the method then logs and returns Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassWorkState
        Try
            Return New ClassWorkState With {.BeginDate = r("BeginDate"), .BeginDistance = r("BeginDistance"), .BeginLat = r("BeginLat"), .BeginLng = r("BeginLng"), .BeginOil = r("BeginOil"), .CurrentWorkState = r("CurrentWorkState"), .EndDate = r("EndDate"), .EndDistance = r("EndDistance"), .EndLat = r("EndLat"), .EndLng = r("EndLng"), .EndOil = r("EndOil"), .IsPowerOn = r("IsPowerOn"), .speed = r("speed"), .Tid = r("Tid"), .VehicleNO = r("VehicleNO")}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassFromReader_ClassWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the summed seconds spent in workState, or -1 if the connection fails.
    ''' </summary>
    Public Function GetWorkStateTimeByTid(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date, ByVal workState As EnumCarRunState) As Integer
        Try
            Using sqlConnection As IDbConnection = GetIDbConntion(dbStr)
                sqlConnection.Open()
                Return GetWorkStateTimeByTid(sqlConnection, tid, startTime, endTime, workState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only positive month totals are added, so a month that returned 0 or -1 adds nothing. For
    ''' example, month results 3600, -1 and 120 give 3720. If every month fails or is empty, the
    ''' result is 0, not -1.
    ''' </summary>
    Public Function GetWorkStateTimeByTid(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date, ByVal workState As EnumCarRunState) As Integer
        Try
            Dim l As New List(Of DateInMonth)
            GetMonthStr(startTime, endTime, l, EnumTableStoreType.分月存储)
            Dim t As Integer = 0
            For Each dm As DateInMonth In l
                Dim mt As Integer = GetWorkStateTimeByTidInMonth(sqlCon, tid, dm.StartDate, dm.EndDate, workState, GetTableName(dm.StartDate, EnumTableName.ClassWorkState, EnumTableStoreType.分月存储))
                If mt > 0 Then
                    t += mt
                End If
            Next
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTid")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sums DATEDIFF seconds from beginDate to endDate per row, using SQL Server syntax. Rows are
    ''' chosen by createDate strictly between the bounds, not by beginDate and endDate as the list
    ''' query does.
    ''' </summary>
    Private Function GetWorkStateTimeByTidInMonth(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date, ByVal workState As EnumCarRunState, ByVal monthTable As String) As Integer
        Try
            Dim sqlstr As New System.Text.StringBuilder
            sqlstr.Append(" with tmp as ( ")
            sqlstr.Append(" select DATEDIFF(second,beginDate,endDate) as stateTime " & " from " & monthTable & "  where tid='" & Replace(tid, "'", "''") & "' " & " and currentWorkState=" & workState & "  and createDate>'" & startTime & "' and createDate<'" & endTime & "' ")
            sqlstr.Append(" ) ")
            sqlstr.Append(" select  SUM(stateTime) from tmp ")


            Using com As IDbCommand = sqlCon.CreateCommand()
            com.CommandText = sqlstr.ToString
            com.CommandType = CommandType.Text
            com.Connection = sqlCon
            ' When no rows match, SUM yields NULL. Converting that DBNull to Integer throws, so
            ' the month is logged and returns -1, and GetWorkStateTimeByTid then treats it as
            ' zero.
            Return com.ExecuteScalar()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetWorkStateTimeByTidInMonth")
        End Try
        Return -1
    End Function
End Class
