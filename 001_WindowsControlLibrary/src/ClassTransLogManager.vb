' Reads and writes transport log records in the transLog table and attaches each record's detail
' rows. Most operations come in pairs. The overload that takes a connection string opens its own
' connection, passes it to the overload that takes an open IDbConnection, and disposes it
' afterwards. Every public method catches its own exceptions, writes them to the log and then
' returns -1 for counts and ids or Nothing for records and lists, so callers must test for these
' values instead of catching errors. List and single-record reads first map rows with
' GetClassFromReader, close the reader, and then load the detail rows for each record through the
' shared ClassTransLogDetailsManager on the same connection.
Imports NetLibrary.ModuleSql
Imports System.Data.SqlClient
Imports CommonDll.ClassMyLog

Public Class ClassTransLogManager
    Implements InterfaceSqlCommon(Of ClassTransLog)
    ''' <summary>
    ''' One detail manager per instance, used only by GetTransLogDetails to fill logDetails on
    ''' records that have already been read.
    ''' </summary>
    Private transLogDetailsManager As New ClassTransLogDetailsManager

    ''' <summary>
    ''' The connection exists only inside the Using block. The -1 below is returned only when
    ''' opening the connection or the inner call throws, because the inner call catches its own
    ''' errors.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Delete
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return Delete(sqlCon, t)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Delete")
        End Try

        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Delete
        Try

            ' The key comes from t.sn; a record never saved keeps whatever sn it was built with,
            ' so no row may match and the count can be zero.
            Dim strSql As String = "delete from transLog where sn=" & t.sn

            Return SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Despite its interface name, this deletes by sn and returns the result of DeleteBySn, or -1
    ''' when the connection cannot be opened.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).DeleteByFlag
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return DeleteBySn(sqlCon, sn)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ DeleteBySn")
        End Try

        Return -1
    End Function

    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).DeleteByFlag
        Try

            Dim strSql As String = "delete from transLog where sn=" & sn

            Return SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ DeleteBySn")
        End Try

        Return -1
    End Function

    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassTransLog Implements InterfaceSqlCommon(Of ClassTransLog).GetClassByFlag
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetClassBySn(sqlCon, sn)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassBySn")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Always returns Nothing without touching the database, whatever flag is passed; lookups by
    ''' flag are not served here.
    ''' </summary>
    Public Function GetClassByFlagNotUse(dbStr As String, flag As String) As ClassTransLog Implements InterfaceSqlCommon(Of ClassTransLog).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the first row returned and returns at once; when the sn matches no row the loop never
    ''' runs and the method falls through to Nothing. No detail rows are loaded here, so logDetails
    ''' stays as ClassTransLog leaves it.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassTransLog Implements InterfaceSqlCommon(Of ClassTransLog).GetClassByFlag
        Try

            Dim strSql As String = "select * from transLog where sn=" & sn

            Using r = SqlGetReader(sqlCon, strSql, "GetClassBySn")
                While (r.Read())
                    Return GetClassFromReader(r, sqlCon)
                End While
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassBySn")
        End Try

        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassTransLog Implements InterfaceSqlCommon(Of ClassTransLog).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps only the twelve base columns and leaves the four coordinate properties unset. Any error
    ''' while mapping, such as a column missing from the reader, is logged and yields Nothing rather
    ''' than a partial record.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTransLog Implements InterfaceSqlCommon(Of ClassTransLog).GetClassFromReader
        Try

            Return New ClassTransLog With
                {
                    .createDate = r("createDate"),
                    .distance = r!distance,
                    .loadDate = r!loadDate,
                    .loadSite = r!loadSite,
                    .materialDensity = r!materialDensity,
                    .materialName = r!materialName,
                    .sn = r!sn,
                    .totalPrice = r!totalPrice,
                    .unloadDate = r!unloadDate,
                    .unLoadSite = r!unLoadSite,
                    .vehicleNo = r!vehicleNo,
                    .weight = r!weight
                }

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Same mapping plus the load and unload coordinates, so the reader must include loadLng,
    ''' loadLat, unloadLng and unloadLat. The sqlCon argument is not used in the body. Every read
    ''' path in this class calls this overload.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader, sqlCon As IDbConnection) As ClassTransLog
        Try
            Return New ClassTransLog With
                {
                    .createDate = r("createDate"),
                    .distance = r!distance,
                    .loadDate = r!loadDate,
                    .loadSite = r!loadSite,
                    .materialDensity = r!materialDensity,
                    .materialName = r!materialName,
                    .sn = r!sn,
                    .totalPrice = r!totalPrice,
                    .unloadDate = r!unloadDate,
                    .unLoadSite = r!unLoadSite,
                    .vehicleNo = r!vehicleNo,
                    .weight = r!weight,
                    .loadLng = r!loadLng,
                    .loadLat = r!loadLat,
                    .unloadLng = r!unloadLng,
                    .unloadLat = r!unloadLat
                }

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without querying; lists by vehicle are served by GetListByVehicleNo.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassTransLog) Implements InterfaceSqlCommon(Of ClassTransLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassTransLog) Implements InterfaceSqlCommon(Of ClassTransLog).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByVehicleNo(dbStr As String, vehicleNo As String) As List(Of ClassTransLog) Implements InterfaceSqlCommon(Of ClassTransLog).GetListByFlag
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetListByVehicleNo(sqlCon, vehicleNo)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetListByVehicleNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Rows that fail to map come back as Nothing and are skipped, so the list can be shorter than
    ''' the row count. No match gives an empty list, while an exception gives Nothing.
    ''' </summary>
    Public Function GetListByVehicleNo(sqlCon As IDbConnection, vehicleNo As String) As List(Of ClassTransLog) Implements InterfaceSqlCommon(Of ClassTransLog).GetListByFlag
        Try

            Dim strSql As String = "select * from transLog where vehicleNo=@vehicleNo"
            Dim list As New List(Of ClassTransLog)
            Using sqlCmd = sqlCon.CreateCommand()
                sqlCmd.CommandText = strSql
                AddIdbSQLParameter("@vehicleNo", vehicleNo, sqlCmd)
                ' The reader is closed by the end of this Using block before the detail queries
                ' below run on the same connection, which would otherwise still be busy with the
                ' open reader.
                Using r = sqlCmd.ExecuteReader()
                    While (r.Read())
                        Dim tm = GetClassFromReader(r, sqlCon)
                        If tm IsNot Nothing Then list.Add(tm)
                    End While
                End Using
            End Using
            ' Runs one detail query per record, so a list of 50 records causes 50 more queries on
            ' this connection.
            GetTransLogDetails(list, sqlCon)

            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetListByVehicleNo")
        End Try

        Return Nothing
    End Function

    Public Function GetListByVehicleNo(dbStr As String, vehicleNoListStr As String,
                                       st As Date, et As Date) As List(Of ClassTransLog)
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetListByVehicleNo(sqlCon, vehicleNoListStr, st, et)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetListByVehicleNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the records loaded in the inclusive range st to et, optionally limited to the
    ''' vehicles in a comma-separated list, sorted by vehicle and then by load date, each with its
    ''' detail rows attached.
    ''' </summary>
    Public Function GetListByVehicleNo(sqlCon As IDbConnection,
                                       vehicleNoListStr As String,
                                       st As Date, et As Date) As List(Of ClassTransLog)
        Try

            ' Splits and trims the list and drops blank entries; for example " A1, ,B2" becomes A1
            ' and B2. A Nothing or all-blank list leaves this empty, so no vehicle filter is added
            ' and every vehicle in the date range is returned.
            Dim vehicleNos As New List(Of String)
            If vehicleNoListStr IsNot Nothing Then
                For Each item In vehicleNoListStr.Split(","c)
                    If Trim(item).Length > 0 Then vehicleNos.Add(Trim(item))
                Next
            End If
            ' The dates are written into the SQL text through Visual Basic's default
            ' Date-to-String conversion, so the database must be able to parse that text. Both
            ' bounds use >= and <=, so loads at exactly st or et are included.
            Dim strSql As String = "select * from transLog where loadDate>='" &
                        st & "' and loadDate<='" &
                        et & "' "
            Dim list As New List(Of ClassTransLog)
            Using sqlCmd = sqlCon.CreateCommand()
                If vehicleNos.Count > 0 Then
                    Dim paramNames As New List(Of String)
                    ' Builds one numbered parameter per vehicle; with A1 and B2 the filter becomes
                    ' "vehicleNo in (@vehicleNo0,@vehicleNo1)" with the values bound separately.
                    For i As Integer = 0 To vehicleNos.Count - 1
                        Dim paramName = "@vehicleNo" & i
                        paramNames.Add(paramName)
                        AddIdbSQLParameter(paramName, vehicleNos(i), sqlCmd)
                    Next
                    strSql = strSql & " and vehicleNo in (" & String.Join(",", paramNames) & ") "
                End If
                ' Sorting by vehicle first keeps each vehicle's trips together and in load order.
                strSql += " order by vehicleNo,loadDate asc "
                sqlCmd.CommandText = strSql
                Using r = sqlCmd.ExecuteReader()
                    While (r.Read())
                        Dim tm = GetClassFromReader(r, sqlCon)
                        If tm IsNot Nothing Then list.Add(tm)
                    End While
                End Using
            End Using
            GetTransLogDetails(list, sqlCon)

            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetListByVehicleNo")
        End Try

        Return Nothing
    End Function

    Public Function GetClassByVehicleNo(dbStr As String, vehicleNo As String,
                                        loadDate As Date, unloadDate As Date) As ClassTransLog
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetClassByVehicleNo(sqlCon, vehicleNo, loadDate, unloadDate)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassByVehicleNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the trip of one vehicle whose load and unload times match exactly; the vehicle number
    ''' is trimmed before binding, and the dates are inlined as text like the range query.
    ''' </summary>
    Public Function GetClassByVehicleNo(sqlCon As IDbConnection, vehicleNo As String,
                                        loadDate As Date, unloadDate As Date) As ClassTransLog
        Try
            Dim strSql = "select * from transLog where vehicleNo=@vehicleNo" &
                " and loadDate='" & loadDate &
                "' and unloadDate='" & unloadDate & "'"
            Dim tm As ClassTransLog = Nothing
            Using sqlCmd = sqlCon.CreateCommand()
                sqlCmd.CommandText = strSql
                AddIdbSQLParameter("@vehicleNo", Trim(vehicleNo), sqlCmd)
                Using r = sqlCmd.ExecuteReader()
                    ' When several rows match, each one overwrites tm, so the last row read is the
                    ' one returned.
                    While (r.Read())
                        tm = GetClassFromReader(r, sqlCon)

                    End While
                End Using
            End Using
            ' Details are queried only after the reader is closed and only when a row was found;
            ' with no match the method returns Nothing without a detail query.
            If tm IsNot Nothing Then
                GetTransLogDetails(tm, sqlCon)
            End If

            Return tm
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ GetClassByVehicleNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces logDetails on each record with whatever the detail manager returns for that
    ''' record's sn; a Nothing list is ignored.
    ''' </summary>
    Private Sub GetTransLogDetails(tlList As List(Of ClassTransLog), sqlCon As IDbConnection)
        If tlList IsNot Nothing Then
            For Each tl In tlList
                tl.logDetails = transLogDetailsManager.GetListByTransLogIndex(sqlCon, tl.sn)
            Next
        End If
    End Sub

    Private Sub GetTransLogDetails(tl As ClassTransLog, sqlCon As IDbConnection)
        If tl IsNot Nothing Then
            tl.logDetails = transLogDetailsManager.GetListByTransLogIndex(sqlCon, tl.sn)
        End If
    End Sub

    Public Function Insert(dbStr As String, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Insert
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return Insert(sqlCon, t)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Insert")
        End Try

        Return -1
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Insert
        Try

            Using sqlCmd As New SqlCommand
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCmd.CommandText = "transLogInsert"

                AddIdbSQLParameter("@createDate", t.createDate, sqlCmd)
                AddIdbSQLParameter("@distance", t.distance, sqlCmd)
                AddIdbSQLParameter("@loadDate", t.loadDate, sqlCmd)
                ' Text fields are trimmed before storing, so leading and trailing spaces never
                ' reach the table.
                AddIdbSQLParameter("@loadSite", Trim(t.loadSite), sqlCmd)
                AddIdbSQLParameter("@materialDensity", t.materialDensity, sqlCmd)
                AddIdbSQLParameter("@materialName", Trim(t.materialName), sqlCmd)
                AddIdbSQLParameter("@totalPrice", t.totalPrice, sqlCmd)
                AddIdbSQLParameter("@unloadDate", t.unloadDate, sqlCmd)
                AddIdbSQLParameter("@unLoadSite", Trim(t.unLoadSite), sqlCmd)
                AddIdbSQLParameter("@vehicleNo", Trim(t.vehicleNo), sqlCmd)
                AddIdbSQLParameter("@weight", t.weight, sqlCmd)
                AddIdbSQLParameter("@loadLng", t.loadLng, sqlCmd)
                AddIdbSQLParameter("@loadLat", t.loadLat, sqlCmd)
                AddIdbSQLParameter("@unloadLng", t.unloadLng, sqlCmd)
                AddIdbSQLParameter("@unloadLat", t.unloadLat, sqlCmd)

                ' Declared with ReturnValue direction, so it receives the procedure's RETURN
                ' value, not an output parameter or a result set.
                sqlCmd.Parameters.Add("@identity", SqlDbType.Int)
                sqlCmd.Parameters("@identity").Direction = ParameterDirection.ReturnValue

                sqlCmd.ExecuteNonQuery()

                Return CInt(sqlCmd.Parameters("@identity").Value)

            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Insert")
        End Try

        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Update
        Try

            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return Update(sqlCon, t)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Update")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn and returns the affected row count:
    ''' zero when no such row exists, -1 on error. No detail rows are written here.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTransLog) As Integer Implements InterfaceSqlCommon(Of ClassTransLog).Update
        Try

            With t

                ' Only the four text fields go through parameters; dates and numbers are put into
                ' the SQL as text through Visual Basic's default conversions, and createDate is
                ' turned into text by Trim before quoting.
                Dim strSql As String = "UPDATE    transLog  SET " _
                     & " vehicleNo =@vehicleNo," _
                     & " loadSite =@loadSite," _
                     & " loadDate ='" & .loadDate & "'," _
                     & " unLoadSite =@unLoadSite," _
                     & " unloadDate ='" & .unloadDate & "'," _
                     & " materialName =@materialName," _
                     & " distance =" & .distance & "," _
                     & " weight =" & .weight & "," _
                     & " materialDensity =" & .materialDensity & "," _
                     & " totalPrice =" & .totalPrice & "," _
                     & " createDate ='" & Trim(.createDate) & "'," _
                     & " loadLng=" & .loadLng & " ," _
                     & " loadLat=" & .loadLat & " ," _
                     & " unloadLng=" & .unloadLng & " ," _
                     & " unloadLat=" & .unloadLat _
                     & " where sn=" & .sn

                ' The parameters are bound after CommandText is set but before execution, and each
                ' name must match a placeholder in the text above.
                Using sqlCmd = sqlCon.CreateCommand()
                    sqlCmd.CommandText = strSql
                    AddIdbSQLParameter("@vehicleNo", Trim(.vehicleNo), sqlCmd)
                    AddIdbSQLParameter("@loadSite", Trim(.loadSite), sqlCmd)
                    AddIdbSQLParameter("@unLoadSite", Trim(.unLoadSite), sqlCmd)
                    AddIdbSQLParameter("@materialName", Trim(.materialName), sqlCmd)

                    Return sqlCmd.ExecuteNonQuery()
                End Using

            End With

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransLogManager_ Update")
        End Try

        Return -1
    End Function

End Class
