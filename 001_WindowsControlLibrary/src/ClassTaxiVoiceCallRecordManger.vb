' Reads taxi voice-call records joined with their driver acknowledgement rows from the database
' and turns each result row into a ClassTaxiVoiceCallRecord. Each query comes as a pair of
' overloads: one takes a connection string, opens a connection and hands it to the other, which
' builds the SQL text, runs it through SqlGetReader and maps rows with GetClassFromReader or
' GetClassFromReaderForCallMsg. Filter values are concatenated into the SQL after single quotes
' are doubled. Every method logs exceptions through ClassMyLog and returns Nothing, so callers
' must tell Nothing (failure) apart from an empty list (no matching rows).
Imports NetLibrary
Imports CommonDll
Imports WindowsControlLibrary.Voice
Imports System.Text
''' <summary>
''' Holds no state, so one instance can serve any number of calls; every query gets its connection
''' from the caller or opens its own.
''' </summary>
Public Class ClassTaxiVoiceCallRecordManger
    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload, and the Using block
    ''' closes it after the list is built. A failure to open is logged and gives Nothing, just as a
    ''' failed query does.
    ''' </summary>
    Public Function GetRecordListByDateAckDriverTidList(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tidList As String, ByRef sqlCmd As String, Optional ByVal hasVoiceData As Boolean = True) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetRecordListByDateAckDriverTidList(sqlcon, st, et, csn, tidList, sqlCmd, hasVoiceData)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateAckDriverTidList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds calls in the open interval (st, et) for vehicles grouped under center csn whose
    ''' acknowledging terminal id contains any one of the comma-separated ids in tidListStr. When
    ''' the center maps to a company, the rows are also limited to that company. sqlCmd receives the
    ''' final SQL text for the caller to inspect.
    ''' </summary>
    Public Function GetRecordListByDateAckDriverTidList(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tidListStr As String, ByRef sqlCmd As String, Optional ByVal hasVoiceData As Boolean = True) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim ctMgr As New ClassTaxiCompanyInfoManager
            ' A center with no company record leaves ct as Nothing, and then no companyID filter
            ' is added below.
            Dim ct As ClassTaxiCompanyInfo = ctMgr.GetClassByCentersn(sqlCon, csn)
            ' A Nothing tidListStr throws here and the method returns Nothing. An empty string
            ' still splits into one empty token, which becomes like '%%' and matches every
            ' non-null ackTid.
            Dim tidList() = tidListStr.Split(",")
            Dim sb As New StringBuilder
            sb.Append("(")
            For Each tid In tidList
                ' Doubling single quotes keeps each id inside its string literal. For "A1,B2" the
                ' loop builds "( ...ackTid like'%A1%' or  ...ackTid like'%B2%' or ".
                sb.Append(" TaxiCallAckSms.ackTid like'%" + Replace(tid, "'", "''") + "%' or ")
            Next
            ' Split always returns at least one element, so the builder always holds more than
            ' "(". Removing the last three characters drops the trailing "or " and keeps its
            ' leading space, giving "( ... like'%A1%' or ... like'%B2%' )".
            If sb.Length > 1 Then
                sb.Remove(sb.Length - 3, 3)
                sb.Append(")")
            End If

            Dim andSql = sb.ToString
            ' The clause built above is never empty, so it is always joined to the WHERE condition
            ' with " and ".
            If andSql.Length > 0 Then
                andSql = " and " + sb.ToString
            End If
            ' Vehicles are matched to acknowledgements through the last 12 characters of ackTid,
            ' and the vehicle's _Grouping row supplies the CenterSN filter. Concatenating st and
            ' et converts the dates to text in their default string form, so the database has to
            ' parse that format. Both bounds are exclusive.
            Dim cmd As String = "SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " +
" TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms, " +
"  TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName , TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, " +
"TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " +
" TaxiCallAckSms.result  " +
"FROM   Vehicle INNER JOIN " +
" _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  " +
"TaxiVoiceCallMsg INNER JOIN  TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON   " +
"Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) " +
" where TaxiVoiceCallMsg.callDate>'" + st + "' and TaxiVoiceCallMsg.callDate<'" + et + "'  " + andSql + "  and (_Grouping.CenterSN = " & csn & ") "
            ' The company id is escaped the same way as the terminal ids.
            If ct IsNot Nothing Then
                cmd += " and TaxiVoiceCallMsg.companyID='" + Replace(ct.companyID, "'", "''") + "'"
            End If
            cmd += " order by TaxiVoiceCallMsg.callDate desc"
            ' sqlCmd is assigned only after SqlGetReader returns. If building or running the query
            ' throws, the caller's sqlCmd keeps its old value.
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetRecordListByDateAckDriverTidList")
                sqlCmd = cmd
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    Dim a = GetClassFromReader(reader, hasVoiceData)
                    ' GetClassFromReader gives Nothing for a row whose columns fail to convert, so
                    ' that row is left out while the other rows are still returned.
                    If a IsNot Nothing Then list.Add(a)
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateAckDriverTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. Errors are logged
    ''' under a name that differs from this class name.
    ''' </summary>
    Public Function GetCallListByCompanyidTidlist(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String, ByVal tidListStr As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetCallListByCompanyidTidlist(sqlcon, startTime, endTime, companyID, tidListStr)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassTaxiCallMsgManager_ GetCallListByCompanyidTidlist")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Queries taxiCallMsg, not TaxiVoiceCallMsg, with no vehicle or center join. Both ends of the
    ''' date range are inclusive, and calls are limited to one companyID plus the same "any terminal
    ''' id contains" filter built in the first query method.
    ''' </summary>
    Public Function GetCallListByCompanyidTidlist(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String, ByVal tidListStr As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim tidList() = tidListStr.Split(",")
            Dim sb As New StringBuilder
            sb.Append("(")
            For Each tid In tidList
                sb.Append(" TaxiCallAckSms.ackTid like'%" + Replace(tid, "'", "''") + "%' or ")
            Next
            If sb.Length > 1 Then
                sb.Remove(sb.Length - 3, 3)
                sb.Append(")")
            End If

            Dim andSql = sb.ToString
            If andSql.Length > 0 Then
                andSql = " and " + sb.ToString
            End If
            ' The acknowledgement join also requires matching company ids. The SQL orders rows by
            ' acknowledgement time, but the list is sorted again below by call time.
            Dim cmd As String = "SELECT     taxiCallMsg.*, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " +
" TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName , TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate,  " +
" TaxiCallAckSms.result FROM         taxiCallMsg INNER JOIN " +
" TaxiCallAckSms ON taxiCallMsg.callID = TaxiCallAckSms.callId AND taxiCallMsg.callPhone = TaxiCallAckSms.callPhone AND  " +
" taxiCallMsg.companyId = TaxiCallAckSms.companyID " +
" WHERE     (taxiCallMsg.callDate >='" + startTime + "' and taxiCallMsg.callDate <='" + endTime + "') and taxiCallMsg.companyId ='" + Replace(companyID, "'", "''") + "'  " + andSql + "  " +
" order by TaxiCallAckSms.createDate desc "

            ' Voice data is not requested from the mapper, so callData is left unset on every
            ' record.
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetCallListByCompanyidTidlist")
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    ' This mapper is used because it does not read callChannel or callResult from
                    ' the row.
                    Dim a = GetClassFromReaderForCallMsg(reader, False)
                    If a IsNot Nothing Then list.Add(a)
                End While
                '最后的排序
                list.Sort(Function(c1, c2) c2.callDate.CompareTo(c1.callDate))
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassTaxiCallMsgManager_ GetCallListByCompanyidTidlist")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps one row from the taxiCallMsg query. It reads the same columns as GetClassFromReader
    ''' except callChannel and callResult, which get fixed values. Any missing column or failed
    ''' conversion is logged and gives Nothing, and callers skip that row.
    ''' </summary>
    Public Function GetClassFromReaderForCallMsg(ByVal r As IDataReader, Optional ByVal hasVoiceData As Boolean = True) As ClassTaxiVoiceCallRecord
        Try
            Dim record As New ClassTaxiVoiceCallRecord
            With record
                .AckDate = r.Item("AckDate")
                .ackAddr = r.Item("ackAddr")
                .ackDriverPhone = r.Item("ackDriverPhone")
                .ackTid = r.Item("ackTid")
                .ackVno = r.Item("ackVno")
                ' callChannel is always 0 and callResult always False for records built here,
                ' whatever the row holds.
                .callChannel = 0
                ' When hasVoiceData is False, callData keeps whatever default the record type
                ' gives it.
                If hasVoiceData Then .callData = r.Item("callData")
                .callDate = r.Item("callDate")
                .callId = r.Item("callId")
                .callPhone = r.Item("callPhone")
                .callResult = False
                .callSrc = r.Item("callSrc")
                .companyID = r.Item("companyID")
                .companyName = r.Item("companyName")
                .createDate = r.Item("createDate")
                .result = r.Item("result")
                .sendSms = r.Item("sendSms")
                .sn = r.Item("sn")
                .callSrc = r.Item("callSrc")
            End With
            ' Returned only when every column assignment above has succeeded.
            Return record

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "ClassTaxiVoiceCallRecordManger_GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. It logs and returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function GetRecordListByDateAckDriverVno(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal vno As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetRecordListByDateAckDriverVno(sqlcon, st, et, csn, vno)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateAckDriverVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds acknowledged calls in the open interval (st, et) under center csn whose acknowledging
    ''' vehicle number contains vno. Records always include voice data because GetClassFromReader is
    ''' called with its default.
    ''' </summary>
    Public Function GetRecordListByDateAckDriverVno(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal vno As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            ' vno is trimmed before it is escaped, so " 123 " matches like '%123%'. An empty or
            ' blank vno matches every non-null ackVno. Rows are grouped by vehicle number in
            ' ascending order, with the newest call first inside each group.
            Dim cmd As String = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " +
" TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms, " +
"  TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName , TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, " +
"TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " +
" TaxiCallAckSms.result  " +
"FROM   Vehicle INNER JOIN " +
" _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  " +
"TaxiVoiceCallMsg INNER JOIN  TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON   " +
"Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) " +
" where TaxiVoiceCallMsg.callDate>'" + st + "' and TaxiVoiceCallMsg.callDate<'" + et + "' and TaxiCallAckSms.ackVno like '%" + Replace(Trim(vno), "'", "''") + "%' " +
" and (_Grouping.CenterSN = " & csn & ") order by TaxiCallAckSms.ackVno asc,TaxiVoiceCallMsg.callDate desc"
            ' The reader is disposed when the list has been built or when an exception leaves the
            ' block.
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetRecordListByDateAckDriverVno")
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    Dim a = GetClassFromReader(reader)
                    If a IsNot Nothing Then list.Add(a)
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateAckDriverVno")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. It logs and returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function GetRecordListByDateCallPhone(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetRecordListByDateCallPhone(sqlcon, st, et, csn, callPhone)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same join and center filter as the other TaxiVoiceCallMsg queries, with the caller phone
    ''' matched as a trimmed substring.
    ''' </summary>
    Public Function GetRecordListByDateCallPhone(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            ' This query has no ORDER BY, so the row order is whatever the database returns.
            Dim cmd As String = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " +
" TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms, " +
"  TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, " +
"TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " +
" TaxiCallAckSms.result   FROM   Vehicle INNER JOIN " +
" _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  " +
"TaxiVoiceCallMsg INNER JOIN  TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON   " +
"Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) " +
" where TaxiVoiceCallMsg.callDate>'" + st + "' and TaxiVoiceCallMsg.callDate<'" + et + "' and TaxiVoiceCallMsg.callPhone like '%" + Replace(Trim(callPhone), "'", "''") + "%'" +
" and (_Grouping.CenterSN = " & csn & ")"
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetRecordListByDateCallPhone")
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    Dim a = GetClassFromReader(reader)
                    If a IsNot Nothing Then list.Add(a)
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDateCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. It logs and returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function GetRecordListByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetRecordListByDate(sqlcon, st, et, csn)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every acknowledged call under center csn in the open interval (st, et), with no
    ''' further filter and no ordering.
    ''' </summary>
    Public Function GetRecordListByDate(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer) As List(Of ClassTaxiVoiceCallRecord)
        Try
            ' callDate appears unqualified in the WHERE clause, unlike in the other queries.
            Dim cmd As String = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " +
" TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms, " +
"  TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr , TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, " +
"TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " +
" TaxiCallAckSms.result  " +
"FROM   Vehicle INNER JOIN " +
" _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  " +
"TaxiVoiceCallMsg INNER JOIN  TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON   " +
"Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) " +
" where callDate>'" + st + "' and callDate<'" + et + "' and (_Grouping.CenterSN = " & csn & ")"
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetRecordListByDate")
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    Dim a = GetClassFromReader(reader)
                    If a IsNot Nothing Then list.Add(a)
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the connection overload. It passes sqlCmd
    ''' through so the caller sees the SQL that was run.
    ''' </summary>
    Public Function GetRecordListByDateByTid(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tid As String, ByRef sqlCmd As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetRecordListByDateByTid(sqlcon, st, et, csn, tid, sqlCmd)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Single-id version of the terminal filter: ackTid must contain tid. tid is not trimmed, so
    ''' surrounding spaces become part of the pattern.
    ''' </summary>
    Public Function GetRecordListByDateByTid(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tid As String, ByRef sqlCmd As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            ' An empty tid gives like '%%', which leaves only the date and center conditions.
            Dim cmd As String = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " +
" TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms, " +
"  TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr , TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, " +
"TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " +
" TaxiCallAckSms.result  " +
"FROM   Vehicle INNER JOIN " +
" _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  " +
"TaxiVoiceCallMsg INNER JOIN  TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON   " +
"Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) " +
" where callDate>'" + st + "' and callDate<'" + et + "' and (_Grouping.CenterSN = " & csn & ") and TaxiCallAckSms.ackTid like '%" + Replace(tid, "'", "''") + "%'"
            Using reader As IDataReader = SqlGetReader(sqlCon, cmd, "GetRecordListByDate")
                ' Set only after the query has been started, as in the multi-id version.
                sqlCmd = cmd
                Dim list As New List(Of ClassTaxiVoiceCallRecord)
                While reader.Read
                    Dim a = GetClassFromReader(reader)
                    If a IsNot Nothing Then list.Add(a)
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, , "GetRecordListByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps one row from the TaxiVoiceCallMsg queries into a record, reading every selected column
    ''' by name. A null column value or an uncastable type throws inside the Try, is logged, and
    ''' gives Nothing for that row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader, Optional ByVal hasVoiceData As Boolean = True) As ClassTaxiVoiceCallRecord
        Try
            Dim record As New ClassTaxiVoiceCallRecord
            With record
                .AckDate = r.Item("AckDate")
                .ackAddr = r.Item("ackAddr")
                .ackDriverPhone = r.Item("ackDriverPhone")
                .ackTid = r.Item("ackTid")
                .ackVno = r.Item("ackVno")
                ' These queries select callChannel and callResult explicitly, so both are read
                ' from the row here.
                .callChannel = r.Item("callChannel")
                ' Passing False skips the voice payload column, although the query still selects
                ' it.
                If hasVoiceData Then .callData = r.Item("callData")
                .callDate = r.Item("callDate")
                .callId = r.Item("callId")
                .callPhone = r.Item("callPhone")
                .callResult = r.Item("callResult")
                .callSrc = r.Item("callSrc")
                .companyID = r.Item("companyID")
                .companyName = r.Item("companyName")
                .createDate = r.Item("createDate")
                .result = r.Item("result")
                .sendSms = r.Item("sendSms")
                .sn = r.Item("sn")
                .callSrc = r.Item("callSrc")
            End With
            Return record

        Catch ex As Exception
            ' Both mappers log under this same name, so a log entry does not show which mapper
            ' failed.
            ClassMyLog.WriteException(ex, , "ClassTaxiVoiceCallRecordManger_GetClassFromReader")
        End Try
        Return Nothing
    End Function
End Class
