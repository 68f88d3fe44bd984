' Keeps per-terminal distance-tip settings in an in-memory table and reads and writes the
' DistanceTips, distanceTipsLog and temporary tables. Init fills the cache from
' GetDistanceTipsListByCsn with no center filter. After that, GetDtFromDtListByTid serves lookups
' and UpdateByTid swaps in changed entries. Apart from Init, each query or command method comes in
' a pair: one overload takes a connection string, opens a connection through GetIDbConntion,
' delegates and disposes it, and the other runs on a connection the caller has already opened.
' Exceptions are logged through WriteException and turned into Nothing, -1 or 0 rather than
' rethrown.
Imports NetLibrary
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports CommonDll

''' <summary>
''' Each instance holds its own cache, so lookups see only what Init loaded on that same instance.
''' </summary>
Public Class DistanceTipsManager
    ''' <summary>
    ''' Maps terminalID to DistanceTips; it starts empty, and new keys enter it only through Init,
    ''' because UpdateByTid replaces existing keys only.
    ''' </summary>
    Private dtList As Hashtable


    Public Sub New()
        ' Hashtable.Synchronized returns a wrapper whose individual members lock, so single reads
        ' and writes can come from several threads.
        dtList = System.Collections.Hashtable.Synchronized(New System.Collections.Hashtable)
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example ab'c
    ''' becomes ab''c. Nothing is returned as Nothing, and concatenating Nothing with &amp; adds
    ''' nothing to the SQL text.
    ''' </summary>
    Private Shared Function SqlText(ByVal s As String) As String
        If s Is Nothing Then Return s
        Return s.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds the cache using the caller's open connection. The cache is cleared before the query
    ''' runs, so if the query fails and the list comes back as Nothing, the cache is left empty.
    ''' </summary>
    Public Sub Init(ByVal sqlCon As IDbConnection)
        Try
            dtList.Clear()
            ' Passing -1 makes GetDistanceTipsListByCsn omit its CenterSN filter, so tips for
            ' every center are loaded.
            Dim listDt As List(Of DistanceTips) = GetDistanceTipsListByCsn(sqlCon, -1)
            Dim dt As DistanceTips
            If Not listDt Is Nothing Then
                For Each dt In listDt
                    ' The join with _Grouping yields one row per grouping a vehicle belongs to, so
                    ' a terminal can appear several times; the first row read is kept, and the
                    ' later ones are skipped instead of making Add throw on a duplicate key.
                    If Not dtList.ContainsKey(dt.terminalID) Then
                        dtList.Add(dt.terminalID, dt)
                    End If
                Next
            End If
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DistanceTipsManager_init")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the cached entry for dt.terminalID with dt and touches no database; a terminal that
    ''' is not already cached is ignored.
    ''' </summary>
    Public Sub UpdateByTid(ByVal dt As DistanceTips)
        Try

            If dtList.ContainsKey(dt.terminalID) Then
                dtList.Remove(dt.terminalID)
                dtList.Add(dt.terminalID, dt)
            End If
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateByTid")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the cache only and returns Nothing for a terminal that was never loaded; the Hashtable
    ''' value is converted implicitly to DistanceTips.
    ''' </summary>
    Public Function GetDtFromDtListByTid(ByVal tid As String) As DistanceTips
        Try

            If dtList.ContainsKey(tid) Then
                Return dtList(tid)
            Else : Return Nothing
            End If
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDtFromDtListByTid")
        End Try
        ' Reached only after an exception has been logged.
        Return Nothing
    End Function

    ''' <summary>
    ''' Empties distanceTipsLogTmp through a connection made from dbStr. If opening or the call
    ''' throws, the exception is logged and the function ends without a Return, so the caller
    ''' receives the Integer default 0, not the -1 that the connection overload gives.
    ''' </summary>
    Public Function DeleteDistanceTipsLogTmp(ByVal dbStr As String) As Integer
        Try
            ' Using disposes the connection on every exit path, including a Return from inside the
            ' block; the other connection-string overloads follow the same pattern.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteDistanceTipsLogTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTipsLogTmp")
        End Try
    End Function

    ''' <summary>
    ''' TRUNCATE removes every row of the table. The value from ModuleSql.SqlExecuteNonQuery is
    ''' passed through, and -1 marks a logged exception.
    ''' </summary>
    Public Function DeleteDistanceTipsLogTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "truncate table distanceTipsLogTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTipsLogTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same shape as DeleteDistanceTipsLogTmp, applied to distanceTipsTmp: a throw ends the
    ''' function without a Return, which gives 0.
    ''' </summary>
    Public Function DeleteDistanceTipsTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteDistanceTipsTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTipsTmp")
        End Try
    End Function

    ''' <summary>
    ''' Clears distanceTipsTmp on the caller's open connection; -1 marks a logged exception.
    ''' </summary>
    Public Function DeleteDistanceTipsTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "truncate table distanceTipsTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTipsTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Nothing means that opening the connection or the query failed; an empty list means the table
    ''' had no mappable rows.
    ''' </summary>
    Public Function GetDistanceTipsLogFromTmp(ByVal dbStr As String) As List(Of ClassDistanceTipsLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsLogFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetDistanceTipsLogFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassDistanceTipsLog)
        Try
            ' There is no join here, so rows map only if the temp table itself has a vehicleNo
            ' column. Otherwise GetDistanceTipsLogFromReader logs and returns Nothing for every
            ' row, and the list comes back empty.
            Dim sql As String = "SELECT * from distanceTipsLogTmp"
            Dim listDistanceLogTips As New List(Of ClassDistanceTipsLog)
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsLogFromTmp")
                While reader.Read
                    Dim distanceTipsLog As ClassDistanceTipsLog = GetDistanceTipsLogFromReader(reader)
                    If Not distanceTipsLog Is Nothing Then
                        ' The shared mapper does not set oprState, so it is read here from the
                        ' temp row and cast to EnumDatabaseOprState. If that cast throws, the
                        ' whole read is abandoned and Nothing is returned.
                        distanceTipsLog.oprState = CType(reader.Item("oprState"), EnumDatabaseOprState)
                        listDistanceLogTips.Add(distanceTipsLog)
                    End If
                End While
            End Using
            Return listDistanceLogTips
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetDistanceTipsFromTmp(ByVal dbStr As String) As List(Of DistanceTips)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetDistanceTipsFromTmp(ByVal sqlCon As IDbConnection) As List(Of DistanceTips)
        Try
            ' The inner join with Vehicle supplies the VehicleNo column that
            ' GetDistanceTipsFromReader requires, and it drops temp rows whose terminalID has no
            ' vehicle.
            Dim sql As String = "SELECT DistanceTipsTmp.*, Vehicle.VehicleNO FROM  DistanceTipsTmp INNER JOIN  Vehicle ON DistanceTipsTmp.terminalID = Vehicle.TerminalID"
            Dim distanceTipsList As New List(Of DistanceTips)
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsFromTmp")
                While reader.Read
                    Dim distanceTips As DistanceTips = GetDistanceTipsFromReader(reader)
                    If Not distanceTips Is Nothing Then
                        ' As with the log rows, oprState comes only from the temp table and is
                        ' added after the common mapping.
                        distanceTips.oprState = CType(reader.Item("oprState"), EnumDatabaseOprState)
                        distanceTipsList.Add(distanceTips)
                    End If
                End While
            End Using
            Return distanceTipsList
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form; Nothing means the connection or the query failed.
    ''' </summary>
    Public Function GetDistanceTipsLogNoBatchByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassDistanceTipsLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsLogNoBatchByCsn(sqlCon, csn)
            End Using
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogNoBatchByCsn")
        End Try
        Return Nothing
    End Function
    Public Function GetDistanceTipsLogNoBatchByCsn(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassDistanceTipsLog)
        Try
            ' Selects log rows for terminals whose DistanceTips entry has batched = 'false' and
            ' whose vehicle belongs to center csn. The nested join, (distanceTipsLog INNER JOIN
            ' DistanceTips ON ...) ON Vehicle.TerminalID = DistanceTips.terminalID, links log, tip
            ' and vehicle by terminalID, and _Grouping narrows the result by center. csn is an
            ' Integer, so it is concatenated without quotes.
            Dim sql As String = "SELECT distanceTipsLog.terminalID, distanceTipsLog.batchTime, distanceTipsLog.displayInfo, distanceTipsLog.basicDistance," _
                                & " Vehicle.vehicleNo " _
                                & " FROM  _Grouping INNER JOIN " _
                                & " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " _
                                & " distanceTipsLog INNER JOIN " _
                                & " DistanceTips ON distanceTipsLog.terminalID = DistanceTips.terminalID ON" _
                                & " Vehicle.TerminalID = DistanceTips.terminalID " _
                                & " WHERE (DistanceTips.batched = 'false')" _
                                & " AND (_Grouping.CenterSN =" & csn & ") "
            Dim distanceTipsLogList As New List(Of ClassDistanceTipsLog)
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsLogNoBatchByCsn")
                While reader.Read
                    Dim distanceTipsLog As ClassDistanceTipsLog = GetDistanceTipsLogFromReader(reader)
                    If Not distanceTipsLog Is Nothing Then
                        distanceTipsLogList.Add(distanceTipsLog)
                    End If
                End While
            End Using
            Return distanceTipsLogList
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogNoBatchByCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the time-window log query.
    ''' </summary>
    Public Function GetDistanceTipsLogByCsn(ByVal dbStr As String, ByVal csn As Integer, ByVal st As DateTime, ByVal et As DateTime, ByVal tidList As String) As List(Of ClassDistanceTipsLog)
        Try

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsLogByCsn(sqlCon, csn, st, et, tidList)
            End Using
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogByCsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns log rows of center csn whose batchTime lies strictly between st and et, with both
    ''' bounds excluded, optionally narrowed to a comma-separated list of terminal IDs. tidList must
    ''' not be Nothing because its Length is read first; an empty string means no terminal filter.
    ''' </summary>
    Public Function GetDistanceTipsLogByCsn(ByVal sqlCon As IDbConnection, ByVal csn As Integer, ByVal st As DateTime, ByVal et As DateTime, ByVal tidList As String) As List(Of ClassDistanceTipsLog)
        Try
            ' st and et are concatenated through VB's default Date-to-String conversion, so these
            ' literals follow the current culture's format rather than the fixed yyyy-MM-dd
            ' HH:mm:ss format that the insert methods use.
            Dim sql As String = "SELECT distanceTipsLog.*, Vehicle.VehicleNO " _
                                & " FROM  distanceTipsLog INNER JOIN  Vehicle ON distanceTipsLog.terminalID = Vehicle.TerminalID INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN" _
                                & " WHERE (_Grouping.CenterSN = " & csn & ")" _
                                & " AND (distanceTipsLog.batchTime > '" & st & "')" _
                                & " AND (distanceTipsLog.batchTime < '" & et & "')"

            If tidList.Length > 0 Then
                ' Split keeps empty pieces, so "A,,B" gives three entries, the middle one empty.
                Dim tids() As String = tidList.Split(",")
                If tids.Length > 0 Then
                    sql &= " and ("
                End If

                Dim tidinfo As String = ""
                For Each s As String In tids
                    If s.Length > 0 Then
                        ' Each non-empty ID adds an " or" clause with its quotes doubled. For
                        ' "A,,B" the text becomes " or distanceTipsLog.terminalID='A'  or
                        ' distanceTipsLog.terminalID='B' ".
                        tidinfo &= " or distanceTipsLog.terminalID='" & SqlText(s) & "' "
                    End If
                Next
                If tidinfo.Length > 0 Then
                    ' Right keeps all but the first three characters, which strips the leading "
                    ' or" so that the text starts with " distanceTipsLog.terminalID='A'".
                    tidinfo = Right(tidinfo, tidinfo.Length - 3)
                End If
                If tids.Length > 0 Then
                    ' Closes the parenthesis opened above, so the result reads AND ( ... or ... )
                    ' and the ORs apply only among the terminal IDs, not against the center and
                    ' time conditions.
                    sql &= tidinfo & ")"
                End If

            End If
            ' The list is built and returned inside the Using block, so the reader is disposed
            ' only after every row has been copied.
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsLogByCsn")
                Dim distanceTipsLogList As New List(Of ClassDistanceTipsLog)
                While reader.Read
                    Dim distanceTipsLog As ClassDistanceTipsLog = GetDistanceTipsLogFromReader(reader)
                    If Not distanceTipsLog Is Nothing Then
                        distanceTipsLogList.Add(distanceTipsLog)
                    End If
                End While
                Return distanceTipsLogList
            End Using

        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogByCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one log row for terminal tid, stamped with the local time in invariant yyyy-MM-dd
    ''' HH:mm:ss form. tid and displayInfo are quote-doubled and distance is concatenated as a
    ''' number. On failure it logs and returns 0, unlike the -1 used by the DistanceTips writers.
    ''' </summary>
    Public Function InsertDistanceTipsLog(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal displayInfo As String, ByVal distance As Double) As Integer
        Try
            Dim sql As String = "INSERT INTO distanceTipsLog " _
                    & " (terminalID, batchTime, displayInfo, basicDistance)  " _
                    & " VALUES ( '" & SqlText(tid) & "','" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' ,'" & SqlText(displayInfo) & "' ," & distance & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertDistanceTipsLog")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Connection-string form; 0 also covers a failure to open the connection.
    ''' </summary>
    Public Function InsertDistanceTipsLog(ByVal dbStr As String, ByVal tid As String, ByVal displayInfo As String, ByVal distance As Double) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertDistanceTipsLog(sqlCon, tid, displayInfo, distance)
            End Using
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertDistanceTipsLog")
        End Try
        Return 0
    End Function

    Public Function InsertDistanceTips(ByVal sqlCon As IDbConnection, ByVal dt As DistanceTips) As Integer
        Try
            Dim distanceTips As DistanceTips = dt
            ' batchTime is always the current time, so dt.batchTime is ignored here, and sn is not
            ' in the column list. batched and isPhoneTips go in as quoted strings of their VB
            ' values, basicDate uses VB's default conversion, and batchType passes through CByte,
            ' which throws for a value outside 0 to 255 and sends the method to the -1 path.
            Dim sql As String = "INSERT INTO DistanceTips (terminalID, basicDistance, intervalDistance, batched, displayInfo, batchTime, isPhoneTips, basicDate, intervalTime, batchType, basicTerminalDistance, distanceCorrect) " _
                    & " VALUES('" & SqlText(distanceTips.terminalID) & "', " & distanceTips.basicDistance & ", " & distanceTips.intervalDistance & "," _
                    & "'" & distanceTips.batched & "' ,'" & SqlText(distanceTips.displayInfo) & "' ,'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' ,'" & distanceTips.isPhoneTips & "' ,'" & distanceTips.basicDate & "' ," & distanceTips.intervalTime & " ," & CByte(distanceTips.batchType) & " ," & distanceTips.basicTerminalDistance & ", " & distanceTips.distanceCorrect & ") "

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form; -1 also covers a failure to open the connection.
    ''' </summary>
    Public Function InsertDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        Try

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertDistanceTips(sqlCon, dt)

            End Using
        Catch ex As Exception

            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "InsertDistanceTips")
        End Try
        Return -1
    End Function

    Public Function DeleteDistanceTips(ByVal sqlCon As IDbConnection, ByVal dt As DistanceTips) As Integer
        Try
            ' Deletes by sn alone, without checking terminalID; -1 marks a logged exception.
            Dim sql As String = "DELETE FROM DistanceTips WHERE sn = " & dt.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)

        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTips")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of the delete by sn.
    ''' </summary>
    Public Function DeleteDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        Try

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteDistanceTips(sqlCon, dt)

            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DeleteDistanceTips")
        End Try
        Return -1
    End Function

    Public Function UpdateDistanceTips(ByVal sqlCon As IDbConnection, ByVal dt As DistanceTips) As Integer
        Try
            Dim distanceTips As DistanceTips = dt

            ' Overwrites every tip column of the row that matches both terminalID and sn, so a
            ' DistanceTips whose sn belongs to another terminal changes nothing. Unlike
            ' InsertDistanceTips, this writes dt.batchTime as given, through the default
            ' Date-to-String conversion.
            Dim sql As String = "UPDATE DistanceTips " _
                        & " SET  basicDistance =" & distanceTips.basicDistance & ", intervalDistance =" & distanceTips.intervalDistance & "," _
                        & " batched ='" & distanceTips.batched & "', displayInfo ='" & SqlText(distanceTips.displayInfo) & "', batchTime ='" & distanceTips.batchTime & "',"
            sql &= " isPhoneTips ='" & distanceTips.isPhoneTips & "', basicDate ='" & distanceTips.basicDate & "', intervalTime =" & distanceTips.intervalTime
            ' terminalID appears only in the WHERE clause, so this overload never moves a row to
            ' another terminal; batchType again passes through CByte.
            sql &= ", batchType =" & CByte(distanceTips.batchType) & ", distanceCorrect= " & distanceTips.distanceCorrect & " ,basicTerminalDistance= " & distanceTips.basicTerminalDistance & " where terminalID='" & SqlText(dt.terminalID) & "' and  sn=" & dt.sn

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the full-row update.
    ''' </summary>
    Public Function UpdateDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDistanceTips(sqlCon, dt)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Sets batched on every DistanceTips row of terminalID and stamps batchTime with the current
    ''' time in invariant format; the other columns keep their stored values.
    ''' </summary>
    Public Function UpdateDistanceTips(ByVal sqlCon As IDbConnection, ByVal terminalID As String, ByVal distance As Double, ByVal batched As Boolean) As Integer
        Try

            ' batched is a Boolean, which VB renders as True or False inside the quotes.
            Dim sql As String = "Update DistanceTips " _
             & " SET   batchTime ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', batched ='" & batched & "'" _
             & " WHERE     (terminalID = '" & SqlText(terminalID) & "') "

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the batched-flag update.
    ''' </summary>
    Public Function UpdateDistanceTips(ByVal dbStr As String, ByVal terminalId As String, ByVal distance As Double, ByVal batched As Boolean) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDistanceTips(sqlCon, terminalId, distance, batched)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

#Region "GetDistanceListByTid"

    ''' <summary>
    ''' Maps the current row to a ClassDistanceTipsLog, so the reader must expose basicDistance,
    ''' batchTime, displayInfo, terminalID and vehicleNo. A missing column or a value that cannot be
    ''' converted is logged and Nothing is returned. Every caller skips Nothing, so one bad row is
    ''' dropped without ending the loop.
    ''' </summary>
    Public Function GetDistanceTipsLogFromReader(ByVal r As IDataReader) As ClassDistanceTipsLog

        Try
            Dim distanceTipsLog As New ClassDistanceTipsLog()
            distanceTipsLog.basicDistance = r.Item("basicDistance")
            distanceTipsLog.batchTime = r.Item("batchTime")
            distanceTipsLog.displayInfo = r.Item("displayInfo")
            distanceTipsLog.terminalID = r.Item("terminalID")
            distanceTipsLog.vehicleNo = r.Item("vehicleNo")
            Return distanceTipsLog
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsLogFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current row to a DistanceTips. batchTime goes through ModuleIsDBNull.isDateDbNull,
    ''' and the other twelve columns are assigned directly, including VehicleNo, which is why every
    ''' query feeding this mapper joins Vehicle. Failure is logged and yields Nothing, which the
    ''' callers skip.
    ''' </summary>
    Public Function GetDistanceTipsFromReader(ByVal r As IDataReader) As DistanceTips
        Try
            Dim distanceTips As New DistanceTips
            distanceTips.basicDate = r.Item("basicDate")
            distanceTips.basicDistance = r.Item("basicDistance")
            distanceTips.batched = r.Item("batched")
            distanceTips.batchTime = ModuleIsDBNull.isDateDbNull(r, "batchTime")
            distanceTips.batchType = r.Item("batchType")
            distanceTips.displayInfo = r.Item("displayInfo")
            distanceTips.intervalDistance = r.Item("intervalDistance")
            distanceTips.intervalTime = r.Item("intervalTime")
            distanceTips.isPhoneTips = r.Item("isPhoneTips")
            distanceTips.sn = r.Item("sn")
            distanceTips.terminalID = r.Item("terminalID")
            distanceTips.VehicleNo = r.Item("VehicleNo")
            distanceTips.basicTerminalDistance = r.Item("basicTerminalDistance")

            Return distanceTips
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string form; Nothing means the connection or the query failed.
    ''' </summary>
    Public Function GetDistanceTipsListByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of DistanceTips)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsListByCsn(sqlCon, csn)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsListByCsn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Loads tips joined to their vehicle and grouping; a vehicle listed in several groupings
    ''' appears once per grouping, which Init accounts for.
    ''' </summary>
    Public Function GetDistanceTipsListByCsn(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of DistanceTips)
        Try
            Dim sql As String = "SELECT DistanceTips.*, Vehicle.VehicleNO, _Grouping.CenterSN " _
                                        & " FROM  DistanceTips INNER JOIN  Vehicle ON DistanceTips.terminalID = Vehicle.TerminalID INNER JOIN " _
                                        & " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN "

            ' -1 is the "all centers" value: the WHERE clause is left out entirely.
            If csn <> -1 Then
                sql &= " WHERE (_Grouping.CenterSN = " & csn & ") "
            End If


            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsListByCsn")
                ' A Nothing reader from ModuleSql.SqlGetReader comes back as Nothing, distinct
                ' from the empty list returned when the query ran but found no rows.
                If reader Is Nothing Then

                    Return Nothing
                End If
                Dim distanceTipsList As New List(Of DistanceTips)

                While reader.Read
                    Dim distanceTips As DistanceTips = GetDistanceTipsFromReader(reader)
                    If Not distanceTips Is Nothing Then
                        distanceTipsList.Add(distanceTips)
                    End If
                End While
                Return distanceTipsList
            End Using


        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsListByCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the single-terminal lookup.
    ''' </summary>
    Public Function GetDistanceTipsByTid(ByVal dbStr As String, ByVal tid As String) As DistanceTips
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDistanceTipsByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one terminal's tip directly from the database, bypassing the cache, and joins Vehicle
    ''' so that the mapper finds VehicleNo.
    ''' </summary>
    Public Function GetDistanceTipsByTid(ByVal sqlCon As IDbConnection, ByVal tid As String) As DistanceTips
        Try
            Dim sql As String = "SELECT DistanceTips.*, Vehicle.VehicleNO " _
                                & " FROM  DistanceTips INNER JOIN  Vehicle ON DistanceTips.terminalID = Vehicle.TerminalID " _
                                & "  WHERE (DistanceTips.terminalID = '" & SqlText(tid) & "')"

            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetDistanceTipsByTid")
                If reader Is Nothing Then
                    Return Nothing
                End If
                ' The Return inside the loop takes only the first row. With no rows the loop body
                ' never runs, and Nothing is returned after the Using block.
                While reader.Read
                    Return GetDistanceTipsFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetDistanceTipsByTid")
        End Try
        Return Nothing
    End Function

#End Region
End Class
