' Stores and reads rows of the ProcTasksHumanAct table, each recording one person's passage
' through a task: in and out of a work door and a zone, the current state, and the card used.
' ClassProcTasksHumanActManager builds SQL text by formatting values into strings, with SqlStr
' doubling quotes in text values, and runs it through SqlGetReader and SqlExecuteNonQuery.
' ClassProcTasksHumanAct is the row object it maps to and from. Most operations come in pairs: the
' dbStr overload opens and disposes its own connection and hands it to the IDbConnection overload,
' which a caller can also use with a connection it already holds open. Exceptions are logged and
' turned into -1 or Nothing instead of propagating.
Imports CommonDll, NetLibrary, System.Data.SqlClient, System.IO, System.Text.RegularExpressions, System.Configuration, System.Xml, System.Text
Public Class ClassProcTasksHumanActManager
    Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct)

    ''' <summary>
    ''' Doubles each single quote so a text value can sit inside a '...' literal; for example, it's
    ''' becomes it''s. Numbers and dates are formatted in directly and do not pass through here.
    ''' </summary>
    Private Shared Function SqlStr(ByVal v As String) As String
        Return Replace(v, "'", "''")
    End Function

    ''' <summary>
    ''' Passes on whatever the connection overload returns, or -1 if opening the connection fails.
    ''' The Using block disposes the connection on every path, including the early Return.
    ''' </summary>
    Function Delete(ByVal dbStr As String, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Delete

        Try : Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Delete")
        End Try
        Return -1

    End Function
    Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Delete
        Try
            ' Matches only on sn, written unquoted as a number. An object built in code and never
            ' read from the table still has its default sn of -1.
            Dim s As String = String.Format("delete from ProcTasksHumanAct where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Delete")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Despite the interface name, the integer passed is treated as sn, and the matching row is
    ''' deleted exactly as Delete would.
    ''' </summary>
    Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).DeleteByFlag
        Try : Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ DeleteBySn")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Returns what SqlExecuteNonQuery reports for the delete, or -1 when it throws.
    ''' </summary>
    Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try
            Dim s As String = String.Format("delete from ProcTasksHumanAct where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ DeleteBySn")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Private interface member that only forwards to DeleteBySn, so code using the class directly
    ''' calls DeleteBySn.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

    Function GetClassByFlag(ByVal dbStr As String, ByVal humanName As String) As ClassProcTasksHumanAct Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByNotUse(sqlCon As IDbConnection, humanName As String) As ClassProcTasksHumanAct

        Return Nothing
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, humanName As String) As ClassProcTasksHumanAct Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetClassByFlag
        Return GetClassByNotUse(sqlCon, humanName)
    End Function

    Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As Integer) As ClassProcTasksHumanAct
        Return Nothing
    End Function

    Private Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassProcTasksHumanAct Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetClassByFlag
        Return GetClassByFlagNotUse(dbStr, flag)
    End Function

    Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassProcTasksHumanAct
        Return Nothing
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassProcTasksHumanAct Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function
    ''' <summary>
    ''' Maps the current reader row by column name. CInt, CStr and CDate throw on a NULL column;
    ''' that exception is caught, so the row comes back as Nothing instead of failing the whole
    ''' read. currentState is read as an integer and stored as EnumProcTasksHumanActState.
    ''' </summary>
    Function GetClassFromReader(ByVal r As IDataReader) As ClassProcTasksHumanAct Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetClassFromReader
        Try
            Dim t As New ClassProcTasksHumanAct
            t.currentState = CInt(r("currentState"))
            t.humanName = CStr(r("humanName"))
            t.inWorkDoorDate = CDate(r("inWorkDoorDate"))
            t.inZoneDate = CDate(r("inZoneDate"))
            t.outWorkDoorDate = CDate(r("outWorkDoorDate"))
            t.outZoneDate = CDate(r("outZoneDate"))
            t.sn = CInt(r("sn"))
            t.taskName = CStr(r("taskName"))
            t.taskNo = CStr(r("taskNo"))
            t.orgCode = CStr(r("orgCode"))
            t.cardID = CStr(r("cardID"))


            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Delete")
        End Try
        Return Nothing
    End Function
    Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassProcTasksHumanAct) Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetListByFlag
        Return Nothing
    End Function
    Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassProcTasksHumanAct)

        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassProcTasksHumanAct) Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    ''' <summary>
    ''' Opens a connection for the lookup. A Nothing result means an error occurred, while an empty
    ''' list means no rows matched.
    ''' </summary>
    Function GetListByTaskNo(ByVal dbStr As String, ByVal taskNo As String) As List(Of ClassProcTasksHumanAct)

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetListByTaskNo")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Private interface member taking a string key; it forwards to GetListByTaskNo, which is what
    ''' code using the class calls.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, taskNo As String) As List(Of ClassProcTasksHumanAct) Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetListByFlag
        Return GetListByTaskNo(dbStr, taskNo)
    End Function
    ''' <summary>
    ''' Lists every row whose taskNo equals the given value exactly. Unlike the other lookups, the
    ''' value is not trimmed, so any surrounding spaces must match the stored text.
    ''' </summary>
    Function GetListByTaskNo(sqlCon As IDbConnection, taskNo As String) As List(Of ClassProcTasksHumanAct)
        Try
            Dim s As String = String.Format("select * from ProcTasksHumanAct where taskNo='{0}'", SqlStr(taskNo))
            Dim l As New List(Of ClassProcTasksHumanAct)
            Using r As IDataReader = SqlGetReader(sqlCon, s, "ClassProcTasksHumanActManager_ GetListByTaskNo")
                Do While r.Read
                    Dim t As ClassProcTasksHumanAct = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not map are left out rather than stopping
                    ' the loop.
                    If t Is Nothing = False Then l.Add(t)
                Loop
            End Using
            Return l
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function


    Private Function GetListByFlag(sqlCon As IDbConnection, taskNo As String) As List(Of ClassProcTasksHumanAct) Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).GetListByFlag
        Return GetListByTaskNo(sqlCon, taskNo)
    End Function


    ''' <summary>
    ''' Opens its own connection for one insert and passes on the inner result, or -1 if the
    ''' connection cannot be opened.
    ''' </summary>
    Function Insert(ByVal dbStr As String, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Insert
        Try : Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Insert")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Adds one row. sn is not in the column list, so its value comes from the database side, and
    ''' the object's own sn is left unchanged. Text fields are trimmed and quote-escaped. The four
    ''' dates go in through String.Format's default conversion, so the database must accept the
    ''' current culture's date text.
    ''' </summary>
    Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Insert

        Try

            With t
                ' Converts the enum to Integer first so {7} prints its number; formatting the enum
                ' itself would print its member name.
                Dim currentState As Integer = t.currentState
                Dim s As String = String.Format("INSERT INTO ProcTasksHumanAct " _
                    & " (taskNo, taskName, humanName, inWorkDoorDate, outWorkDoorDate, inZoneDate,  " _
                    & " outZoneDate,currentState, orgCode,cardID) " _
                    & " VALUES ('{0}','{1}','{2}','{3}','{4}','{5}', " _
                    & " '{6}',{7},'{8}','{9}')", _
                    SqlStr(Trim(.taskNo)), SqlStr(Trim(.taskName)), SqlStr(Trim(.humanName)), .inWorkDoorDate, .outWorkDoorDate, .inZoneDate, .outZoneDate,
                    currentState, SqlStr(Trim(.orgCode)), SqlStr(Trim(.cardID)))
                Return SqlExecuteNonQuery(sqlCon, s)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Insert")
        End Try
        Return -1



    End Function

    Function GetClassByTaskNoHumanName(ByVal dbStr As String, ByVal taskNo As String, ByVal humanName As String) As ClassProcTasksHumanAct
        Try : Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTaskNoHumanName(sqlCon, taskNo, humanName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetClassByTaskNoHumanName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the row for one person in one task, trimming both keys first.
    ''' </summary>
    Function GetClassByTaskNoHumanName(ByVal sqlCon As IDbConnection, ByVal taskNo As String, ByVal humanName As String) As ClassProcTasksHumanAct

        Try
            Dim s As String = String.Format("select * from ProcTasksHumanAct where taskNo='{0}' and humanName='{1}' ",
                                            SqlStr(Trim(taskNo)), SqlStr(Trim(humanName)))
            Dim l As New List(Of ClassProcTasksHumanAct)
            Using r As IDataReader = SqlGetReader(sqlCon, s, "ClassProcTasksHumanActManager_ GetClassByTaskNoHumanName")
                ' Returns the first matching row as soon as it is read, and ignores any further
                ' duplicates. With no match the loop ends and Nothing is returned, the same result
                ' as on an error.
                Do While r.Read
                    Return GetClassFromReader(r)
                Loop
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetClassByTaskNoHumanName")
        End Try
        Return Nothing
    End Function
    Function GetListBy(ByVal dbStr As String, ByVal taskNo As String, ByVal taskName As String, ByVal humanName As String,
                       ByVal beginDate As Date, ByVal endDate As Date, ByVal currentState As EnumProcTasksHumanActState, ByVal orgCode As String) As List(Of ClassProcTasksHumanAct)

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, taskNo, taskName, humanName, beginDate, endDate, currentState, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetListBy")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds a filtered query. orgCode is always a condition, even when empty, in which case it
    ''' matches only rows whose orgCode is ''. Each other filter is added only when set: a non-empty
    ''' taskNo, taskName or humanName, a state other than 所有状态, or a date range whose ends differ. A
    ''' Nothing string throws at .Length, which is caught and gives Nothing.
    ''' </summary>
    Function GetListBy(ByVal sqlCon As IDbConnection, ByVal taskNo As String, ByVal taskName As String, ByVal humanName As String,
                       ByVal beginDate As Date, ByVal endDate As Date, ByVal currentState As EnumProcTasksHumanActState, ByVal orgCode As String) As List(Of ClassProcTasksHumanAct)
        Try

            Dim state As Integer = currentState
            Dim s As String = String.Format("select * from ProcTasksHumanAct where orgCode='{0}' ", SqlStr(Trim(orgCode)))

            Dim sb As New List(Of String)

            If taskNo.Length > 0 Then sb.Add(String.Format(" taskNo='{0}' ", SqlStr(Trim(taskNo))))
            If taskName.Length > 0 Then sb.Add(String.Format(" taskName='{0}' ", SqlStr(Trim(taskName))))
            If humanName.Length > 0 Then sb.Add(String.Format(" humanName='{0}' ", SqlStr(Trim(humanName))))
            If currentState <> EnumProcTasksHumanActState.所有状态 Then sb.Add(String.Format(" currentState={0} ", state))
            ' Applies an inclusive range on inWorkDoorDate only. Passing the same date twice turns
            ' the date filter off: beginDate = endDate returns rows of any date, while 08:00 to
            ' 17:00 on one day keeps only that span.
            If beginDate <> endDate Then sb.Add(String.Format(" inWorkDoorDate>='{0}' and inWorkDoorDate<='{1}' ", beginDate, endDate))
            If sb.Count > 0 Then
                ' The base query already has a where clause, so the collected conditions are
                ' joined with and then appended to it.
                If s.Contains("where") Then
                    s = String.Format(" {0} and {1} ", s, String.Join(" and ", sb))
                Else
                    s = String.Format(" {0} where {1} ", s, String.Join(" and ", sb))
                End If
            End If
            Dim l As New List(Of ClassProcTasksHumanAct)
            Using r As IDataReader = SqlGetReader(sqlCon, s, "ClassProcTasksHumanActManager_ GetListBy")
                Do While r.Read
                    Dim t As ClassProcTasksHumanAct = GetClassFromReader(r)
                    If t Is Nothing = False Then l.Add(t)
                Loop
            End Using
            Return l
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Function UpdateActDate(ByVal dbStr As String, ByVal taskNo As String, ByVal humanName As String,
                        ByVal currentState As EnumProcTasksHumanActState, ByVal actDate As Date) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateActDate(sqlCon, taskNo, humanName, currentState, actDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ UpdateActDate")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Records one movement. The state chooses which of the four date columns receives actDate, and
    ''' the same statement sets currentState to that state. Any other state returns -1 without
    ''' touching the database. Rows are matched by taskNo and humanName as given, untrimmed, so
    ''' every row sharing that pair is updated.
    ''' </summary>
    Function UpdateActDate(ByVal sqlCon As IDbConnection, ByVal taskNo As String, ByVal humanName As String,
                        ByVal currentState As EnumProcTasksHumanActState, ByVal actDate As Date) As Integer
        Try

            Dim state As Integer = currentState
            Dim s As String = String.Format("")
            ' For example, 进围栏 writes inZoneDate and leaves the other three dates as they were.
            Select Case currentState
                Case EnumProcTasksHumanActState.出围栏
                    s = String.Format(" UPDATE ProcTasksHumanAct  SET  outZoneDate ='{0}',   currentState ={1} where taskNo='{2}' and humanName='{3}'", actDate, state, SqlStr(taskNo), SqlStr(humanName))

                Case EnumProcTasksHumanActState.进围栏
                    s = String.Format(" UPDATE ProcTasksHumanAct  SET  inZoneDate ='{0}',   currentState ={1} where taskNo='{2}' and humanName='{3}'", actDate, state, SqlStr(taskNo), SqlStr(humanName))
                Case EnumProcTasksHumanActState.出作业门
                    s = String.Format(" UPDATE ProcTasksHumanAct  SET  outWorkDoorDate ='{0}',   currentState ={1} where taskNo='{2}' and humanName='{3}'", actDate, state, SqlStr(taskNo), SqlStr(humanName))
                Case EnumProcTasksHumanActState.进作业门
                    s = String.Format(" UPDATE ProcTasksHumanAct  SET  inWorkDoorDate ='{0}',   currentState ={1} where taskNo='{2}' and humanName='{3}'", actDate, state, SqlStr(taskNo), SqlStr(humanName))
                Case Else
                    Return -1
            End Select
            Return SqlExecuteNonQuery(sqlCon, s)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ UpdateActDate")
        End Try
        Return -1

    End Function


    Function Update(ByVal dbStr As String, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Update")
        End Try
        Return -1


    End Function


    ''' <summary>
    ''' Rewrites every column of the row whose sn equals t.sn and passes on what SqlExecuteNonQuery
    ''' reports. Values are trimmed, escaped and formatted the same way as in Insert, so the same
    ''' date-text rule applies.
    ''' </summary>
    Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksHumanAct) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksHumanAct).Update
        Try
            With t
                Dim currentState As Integer = t.currentState
                Dim s As String = String.Format(" UPDATE ProcTasksHumanAct " _
                    & " SET taskNo ='{0}', taskName ='{1}', humanName ='{2}', inWorkDoorDate ='{3}', " _
                    & " outWorkDoorDate ='{4}', inZoneDate ='{5}', outZoneDate ='{6}', currentState ={7}, " _
                    & " orgCode='{8}',cardID='{9}'" _
                    & " where sn={10}",
                    SqlStr(Trim(.taskNo)), SqlStr(Trim(.taskName)), SqlStr(Trim(.humanName)), .inWorkDoorDate, .outWorkDoorDate, .inZoneDate, .outZoneDate, currentState,
                    SqlStr(Trim(.orgCode)), SqlStr(Trim(.cardID)), .sn)
                Return SqlExecuteNonQuery(sqlCon, s)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksHumanActManager_ Update")
        End Try
        Return -1

    End Function

End Class
''' <summary>
''' One row of ProcTasksHumanAct. A new instance has empty strings, sn -1, all four dates set to its
''' creation time and the 未知 state; GetClassFromReader overwrites each of these from the table.
''' </summary>
Public Class ClassProcTasksHumanAct
    Public Property cardID() As String = ""
    Public Property orgCode() As String = ""
    Public Property sn As Integer = -1
    Public Property taskNo() As String = ""
    Public Property taskName() As String = ""
    Public Property humanName() As String = ""
    ''' <summary>
    ''' Each instance reads the clock when it is constructed, so an unset date holds that instant
    ''' rather than a fixed empty value.
    ''' </summary>
    Public Property inWorkDoorDate() As Date = Now
    Public Property outWorkDoorDate() As Date = Now
    Public Property inZoneDate() As Date = Now
    Public Property outZoneDate() As Date = Now
    Public Property currentState() As EnumProcTasksHumanActState = EnumProcTasksHumanActState.未知
End Class
