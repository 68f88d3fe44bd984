' Reads and updates call-message rows stored in tables whose names GetTableName derives from a
' date. Most operations come as a pair: the dbStr overload opens a connection in a Using block and
' hands it to the IDbConnection overload, which does the work, so callers that already hold an
' open connection can reuse it. An update picks one table from the given sendDate. It returns -1
' when that table does not exist, and otherwise returns the row count from SqlExecuteNonQuery. A
' lookup steps back one day at a time from now, or from endDate, for up to _maxQueryDays days, and
' skips dates with no table. It then stops at the first hit or collects every match. The SQL is
' built by string formatting, with single quotes doubled in text values.
Imports NetLibrary
Imports NetLibrary.ModuleEnum
Imports NetLibrary.ModulePublicFunction
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports WindowsControlLibrary.Voice

Partial Public Class ClassTaxiMsgManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg)


    ''' <summary>
    ''' The number of days the backward searches cover. The constructor overwrites the default of
    ''' 10.
    ''' </summary>
    Dim _maxQueryDays As Integer = 10

    Sub New(maxQueryDays As Integer)
        _maxQueryDays = maxQueryDays
    End Sub

    ''' <summary>
    ''' Opens a connection, delegates to the connection overload, and disposes the connection when
    ''' the Using block exits.
    ''' </summary>
    Public Function UpdateTaxiMsgAck(dbStr As String, taxiMsgNo As String, ackTid As String, callPhone As String, sendDate As Date) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            UpdateTaxiMsgAck = UpdateTaxiMsgAck(sqlCon, taxiMsgNo, ackTid, callPhone, sendDate)
        End Using
    End Function

    ''' <summary>
    ''' The table is chosen from sendDate, but rows are matched by phone, message number and a
    ''' senddate no more than 120 seconds before the current time. For example, a call at 10:05:00
    ''' only touches rows sent at or after 10:03:00, and an older match returns 0. runstate is
    ''' always written as 1.
    ''' </summary>
    Public Function UpdateTaxiMsgAck(sqlCon As IDbConnection, taxiMsgNo As String, ackTid As String, callPhone As String, sendDate As Date) As Integer
        Dim runstate As Byte = 1
        Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
        If CheckIsTableExist(tableName, sqlCon) = False Then
            UpdateTaxiMsgAck = -1
            Exit Function
        Else
            ' ackTid, phone and message number are trimmed and have single quotes doubled before
            ' they are embedded. The dates are formatted by String.Format using the current
            ' culture's date format.
            Dim cmdtext As String = String.Format(" UPDATE {0} SET ackDate ='{1}', ackTid ='{2}',runstate={3}   
 where Phone ='{4}' and taxiMsgNo ='{5}' and senddate>='{6}'",
                                 tableName, Now, Replace(Trim(ackTid), "'", "''"), runstate, Replace(Trim(callPhone), "'", "''"), Replace(Trim(taxiMsgNo), "'", "''"), DateAdd(DateInterval.Second, -120, Now))
            UpdateTaxiMsgAck = SqlExecuteNonQuery(sqlCon, cmdtext)
        End If
    End Function

    Public Function UpdateRunState(dbStr As String, taxiMsgNo As String, callPhone As String, state As Voice.EnumTaxiCallAckResult, sendDate As Date) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            UpdateRunState = UpdateRunState(sqlCon, taxiMsgNo, callPhone, state, sendDate)
        End Using
    End Function
    ''' <summary>
    ''' The enum is narrowed to Byte, so its value must lie between 0 and 255. Only this overload
    ''' logs a missing table. Rows qualify when senddate is at least 120 minutes before the given
    ''' sendDate: a sendDate of 10:00 matches rows from 08:00 onward. This differs from the
    ''' 120-second window measured from the current time in UpdateTaxiMsgAck.
    ''' </summary>
    Public Function UpdateRunState(sqlCon As IDbConnection, taxiMsgNo As String, callPhone As String, state As Voice.EnumTaxiCallAckResult, sendDate As Date) As Integer
        Dim runstate As Byte = state
        Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
        If CheckIsTableExist(tableName, sqlCon) = False Then
            ClassMyLog.WriteEntry($"表{tableName}不存在")
            UpdateRunState = -1
            Exit Function
        Else
            Dim cmdtext As String = String.Format(" UPDATE {0} SET runstate={1}   
 where Phone ='{2}' and taxiMsgNo ='{3}'  and senddate>='{4}'",
                                 tableName, runstate, Replace(Trim(callPhone), "'", "''"), Replace(Trim(taxiMsgNo), "'", "''"), DateAdd(DateInterval.Minute, -120, sendDate))
            UpdateRunState = SqlExecuteNonQuery(sqlCon, cmdtext)
        End If
    End Function


    Public Function UpdateTaxiMsgAckById(dbStr As String, ackTid As String, id As Integer, sendDate As Date) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            UpdateTaxiMsgAckById = UpdateTaxiMsgAckById(sqlCon, ackTid, id, sendDate)
        End Using
    End Function
    ''' <summary>
    ''' Matches on the integer id alone with no time window, and sets ackDate to now and ackTid.
    ''' runstate is left unchanged.
    ''' </summary>
    Public Function UpdateTaxiMsgAckById(sqlCon As IDbConnection, ackTid As String, id As Integer, sendDate As Date) As Integer
        Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
        If CheckIsTableExist(tableName, sqlCon) = False Then
            UpdateTaxiMsgAckById = -1
            Exit Function
        Else
            Dim cmdtext As String = String.Format(" UPDATE {0}  SET ackDate ='{1}', ackTid ='{2}'   where id ={3} ",
                                tableName, Now, Replace(Trim(ackTid), "'", "''"), id)
            UpdateTaxiMsgAckById = SqlExecuteNonQuery(sqlCon, cmdtext)
        End If
    End Function

    Public Function UpdateTaxiMsgVoiceFileDir(dbStr As String, taxiMsgNo As String, voiceFileDir As String, callPhone As String, ByRef sqlCmd As String, sendDate As Date) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            UpdateTaxiMsgVoiceFileDir = UpdateTaxiMsgVoiceFileDir(sqlCon, taxiMsgNo, voiceFileDir, callPhone, sqlCmd, sendDate)
        End Using
    End Function

    ''' <summary>
    ''' Has no time filter, so every row in the sendDate table with this phone and message number is
    ''' updated. sqlCmd receives the SQL text before it runs, so the caller can log it. When the
    ''' table is missing, sqlCmd is left as it was and -1 is returned.
    ''' </summary>
    Public Function UpdateTaxiMsgVoiceFileDir(sqlCon As IDbConnection, taxiMsgNo As String, voiceFileDir As String, callPhone As String, ByRef sqlCmd As String, sendDate As Date) As Integer
        Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
        If CheckIsTableExist(tableName, sqlCon) = False Then
            UpdateTaxiMsgVoiceFileDir = -1
            Exit Function
        Else
            Dim cmdtext As String = String.Format(" UPDATE  {0}  SET voiceFileDir ='{1}'  
 where Phone ='{2}' and taxiMsgNo ='{3}'",
                                 tableName, Replace(Trim(voiceFileDir), "'", "''"), Replace(Trim(callPhone), "'", "''"), Replace(Trim(taxiMsgNo), "'", "''"))
            sqlCmd = cmdtext
            UpdateTaxiMsgVoiceFileDir = SqlExecuteNonQuery(sqlCon, cmdtext)
        End If
    End Function

    Public Function UpdateTaxiMsgVoiceFileDirByID(dbStr As String, voiceFileDir As String, id As Integer, sendDate As Date) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            UpdateTaxiMsgVoiceFileDirByID = UpdateTaxiMsgVoiceFileDirByID(sqlCon, voiceFileDir, id, sendDate)
        End Using
    End Function
    ''' <summary>
    ''' Sets voiceFileDir on the single row with this id in the sendDate table.
    ''' </summary>
    Public Function UpdateTaxiMsgVoiceFileDirByID(sqlCon As IDbConnection, voiceFileDir As String, id As Integer, sendDate As Date) As Integer
        Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
        If CheckIsTableExist(tableName, sqlCon) = False Then
            UpdateTaxiMsgVoiceFileDirByID = -1
            Exit Function
        Else
            Dim cmdtext As String = String.Format(" UPDATE {0}  SET voiceFileDir ='{1}'   where id ={2} ", tableName, Replace(Trim(voiceFileDir), "'", "''"), id)
            UpdateTaxiMsgVoiceFileDirByID = SqlExecuteNonQuery(sqlCon, cmdtext)
        End If
    End Function

    Public Function GetTaxiMsg(dbStr As String, callPhone As String, msgNo As String) As ClassTaxiMsg
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            GetTaxiMsg = GetTaxiMsg(sqlCon, callPhone, msgNo)
        End Using
    End Function
    ''' <summary>
    ''' Walks back from today one day per pass. errTableNum grows both when a table is missing and
    ''' when a table has no match, so each date is tried once. Only the phone is trimmed; msgNo is
    ''' used as given.
    ''' </summary>
    Public Function GetTaxiMsg(sqlCon As IDbConnection, callPhone As String, msgNo As String) As ClassTaxiMsg
        callPhone = Trim(callPhone)
        Dim errTableNum As Integer = 0
        Dim sendDate As Date = DateAdd(DateInterval.Day, 0 - errTableNum, Now)
        Dim startDate As Date = DateAdd(DateInterval.Day, 0 - _maxQueryDays, Now)
        While sendDate >= startDate
            sendDate = DateAdd(DateInterval.Day, 0 - errTableNum, Now)
            Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
            If CheckIsTableExist(tableName, sqlCon) = False Then
                errTableNum += 1
                Continue While
            Else
                ' Every table is also filtered on senddate >= startDate, the current time minus
                ' _maxQueryDays days.
                Dim cmdtext As String = String.Format("select * from {0} where Phone='{1}' and taxiMsgNo='{2}' and senddate>='{3}'", tableName, Replace(callPhone, "'", "''"), Replace(msgNo, "'", "''"), startDate)
                Dim maxobj = GetClassFromReader(sqlCon, cmdtext, "GetTaxiMsg")
                ' The first non-Nothing result ends the search, so a match in a newer table wins
                ' over older ones.
                If Not maxobj Is Nothing Then
                    GetTaxiMsg = maxobj
                    Exit Function
                End If
                errTableNum += 1
            End If
        End While
        ' Returns Nothing when no table in the range holds a match.
        GetTaxiMsg = Nothing
    End Function

    Public Function GetTaxiMsgList(dbStr As String, startDate As Date, endDate As Date, callPhone As String, ackTid As String, msgNo As String, callType As EnumTaxiCallType) As List(Of ClassTaxiMsg)
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            GetTaxiMsgList = GetTaxiMsgList(sqlCon, startDate, endDate, callPhone, ackTid, msgNo, callType)
        End Using
    End Function

    ''' <summary>
    ''' When startDate equals endDate, no range is treated as given. The search then covers
    ''' _maxQueryDays days back from endDate, and the per-table date condition is dropped. For
    ''' example, with 10 days and both dates set to the same day E, the tables for E, E-1 and so on
    ''' are each read without a sendDate filter. Otherwise every table is filtered to the exact
    ''' startDate..endDate range.
    ''' </summary>
    Public Function GetTaxiMsgList(sqlCon As IDbConnection, startDate As Date, endDate As Date, callPhone As String, ackTid As String, msgNo As String, callType As EnumTaxiCallType) As List(Of ClassTaxiMsg)
        Try
            Dim re As New List(Of ClassTaxiMsg)
            Dim areDaysFirst As Boolean = False
            If startDate = endDate Then
                areDaysFirst = True
                startDate = DateAdd(DateInterval.Day, 0 - _maxQueryDays, endDate)
            End If
            callPhone = Trim(callPhone)
            ackTid = Trim(ackTid)
            Dim errTableNum As Integer = 0
            Dim sendDate As Date = endDate
            While sendDate >= startDate
                ' Table dates are derived from endDate minus the number of days already tried, not
                ' from the current time.
                sendDate = DateAdd(DateInterval.Day, 0 - errTableNum, endDate)
                Dim tableName As String = GetTableName(sendDate, EnumTableName.taximsg, 1)
                If CheckIsTableExist(tableName, sqlCon) = False Then
                    errTableNum += 1
                    Continue While
                Else
                    ' The inner join keeps only rows whose ackTid matches a Vehicle.TerminalID,
                    ' and it fills ackVno from VehicleNO. Rows without a matching vehicle are not
                    ' returned.
                    Dim cmdtext As String = $"SELECT   {tableName}.*, Vehicle.VehicleNO as ackVno 
FROM {tableName} INNER JOIN Vehicle ON {tableName}.ackTid = Vehicle.TerminalID  "
                    Dim conditionList As New List(Of String)
                    Dim partcmd As String = ""
                    If Not areDaysFirst Then
                        partcmd = $" {tableName}.sendDate>='{startDate}' and {tableName}.sendDate<='{endDate}' "
                        conditionList.Add(partcmd)
                    End If
                    ' Phone and ackTid are partial LIKE matches, msgNo is an exact match, and
                    ' callType is compared as a Byte unless it is 所有. An empty filter string adds
                    ' no condition.
                    If callPhone.Length > 0 Then
                        partcmd = $" {tableName}.Phone like '%{Replace(callPhone, "'", "''")}%' "
                        conditionList.Add(partcmd)
                    End If
                    If ackTid.Length > 0 Then
                        partcmd = $" {tableName}.ackTid like '%{Replace(ackTid, "'", "''")}%' "
                        conditionList.Add(partcmd)
                    End If

                    If msgNo.Length > 0 Then
                        partcmd = $" {tableName}.taxiMsgNo ='{Replace(msgNo, "'", "''")}' "
                        conditionList.Add(partcmd)
                    End If
                    If callType <> EnumTaxiCallType.所有 Then
                        Dim calltypenum = CByte(callType)
                        partcmd = $" {tableName}.callType={calltypenum} "
                        conditionList.Add(partcmd)
                    End If
                    If conditionList.Count > 0 Then
                        ' Conditions are joined with a bare "and". This still yields valid SQL
                        ' because every fragment starts and ends with a space: " a " + "and" + " b
                        ' " gives " a and b ".
                        cmdtext = $"{cmdtext} where {String.Join("and", conditionList)}"
                    End If
                    Dim gotList = GetListFromReader(sqlCon, cmdtext, "GetTaxiMsgList")
                    If Not gotList Is Nothing AndAlso gotList.Count > 0 Then
                        re.AddRange(gotList)
                    End If
                    errTableNum += 1
                End If
            End While
            ' Tables are visited newest first, so the combined list is sorted ascending by
            ' SendDate across all of them.
            re.Sort(Function(a As ClassTaxiMsg, b As ClassTaxiMsg) a.SendDate.CompareTo(b.SendDate))
            GetTaxiMsgList = re
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTaxiMsgList")
            GetTaxiMsgList = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the command and maps a result row to a ClassTaxiMsg through ModuleSql, using the
    ''' caller's tag for logging.
    ''' </summary>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassTaxiMsg Implements InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassTaxiMsg)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Opens a connection and delegates to the connection overload of Insert.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassTaxiMsg) As Integer
        Using sqlCon = GetIDbConntion(dbStr)
            sqlCon.Open()
            Insert = Insert(sqlCon, t)
        End Using
    End Function

    ''' <summary>
    ''' The tag argument is ignored, and a fixed tag is passed to ModuleSql instead.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassTaxiMsg) Implements InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassTaxiMsg)(sqlConn, cmdTxt, "GetListFromReader_ taxiMsg")
    End Function

    ''' <summary>
    ''' Loops while errTableNum &lt;= _maxQueryDays, so with 10 days it checks day offsets 0 through
    ''' 10, which is 11 tables. It returns the row with the latest senddate from the newest table
    ''' holding any row for this ackTid.
    ''' </summary>
    Public Function GetTop1ByAck(sqlCon As IDbConnection, ackTid As String) As ClassTaxiMsg
        Dim errTableNum = 0
        Dim sendDate As Date = DateAdd(DateInterval.Day, 0 - errTableNum, Now)
        While errTableNum <= _maxQueryDays
            Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, 0 - errTableNum, Now), EnumTableName.taximsg, 1)
            If CheckIsTableExist(tableName, sqlCon) = False Then
                errTableNum += 1
                Continue While
            Else
                Dim cmdtext As String = String.Format("select top 1 * from {0} where acktid='{1}'  order by senddate desc", tableName, Replace(ackTid, "'", "''"))
                Dim maxobj = GetClassFromDataReader(Of ClassTaxiMsg)(sqlCon, cmdtext, "GetTop1ByAck")
                If Not maxobj Is Nothing Then
                    GetTop1ByAck = maxobj
                    Exit Function
                End If
                errTableNum += 1
            End If
        End While
        GetTop1ByAck = Nothing
    End Function


    ''' <summary>
    ''' The interface's flag lookup treats the flag as an ackTid and forwards it to GetTop1ByAck.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, ackTid As String) As ClassTaxiMsg Implements InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassByFlag
        Return GetTop1ByAck(sqlCon, ackTid)
    End Function
    ''' <summary>
    ''' Works the same way as GetTop1ByAck but matches on phone, returning the newest row for that
    ''' number within the day range.
    ''' </summary>
    Public Function GetTop1ByPhone(sqlCon As IDbConnection, phone As String) As ClassTaxiMsg
        Dim errTableNum = 0
        Dim sendDate As Date = DateAdd(DateInterval.Day, 0 - errTableNum, Now)
        While errTableNum <= _maxQueryDays
            Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, 0 - errTableNum, Now), EnumTableName.taximsg, 1)
            If CheckIsTableExist(tableName, sqlCon) = False Then
                errTableNum += 1
                Continue While
            Else
                Dim cmdtext As String = String.Format("select top 1 * from {0} where phone='{1}'  order by senddate desc", tableName, Replace(phone, "'", "''"))
                Dim maxobj = GetClassFromDataReader(Of ClassTaxiMsg)(sqlCon, cmdtext, "GetTop1ByAck")
                If Not maxobj Is Nothing Then
                    GetTop1ByPhone = maxobj
                    Exit Function
                End If
                errTableNum += 1
            End If
        End While
        GetTop1ByPhone = Nothing
    End Function

    ''' <summary>
    ''' taxiMsgNo is an Integer here, but it is compared as quoted text in the SQL. The walk covers
    ''' the same inclusive range of day offsets as GetTop1ByAck.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, taxiMsgNo As Integer) As ClassTaxiMsg Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetLast
        Dim errTableNum = 0
        Dim sendDate As Date = DateAdd(DateInterval.Day, 0 - errTableNum, Now)
        While errTableNum <= _maxQueryDays
            Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, 0 - errTableNum, Now), EnumTableName.taximsg, 1)
            If CheckIsTableExist(tableName, sqlCon) = False Then
                errTableNum += 1
                Continue While
            Else
                Dim cmdtext As String = String.Format("select top 1 * from {0} where taxiMsgNo='{1}' order by senddate desc", tableName, taxiMsgNo)
                Dim maxobj = GetClassFromReader(sqlCon, cmdtext, "GetLast")
                If Not maxobj Is Nothing Then
                    GetLast = maxobj
                    Exit Function
                End If
                errTableNum += 1
            End If
        End While
        GetLast = Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row instead of running a command.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTaxiMsg Implements InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassTaxiMsg)(r, "taxiMsg_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Opens a connection and delegates to the connection overload of Update.
    ''' </summary>
    Public Function Update(dbstr As String, t As ClassTaxiMsg) As Integer
        Using sqlCon = GetIDbConntion(dbstr)
            sqlCon.Open()
            Update = Update(sqlCon, t)
        End Using
    End Function

End Class
