Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading.Interlocked
Imports System.Data
Imports NetLibrary.ModuleSql
Imports NetLibrary
Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleMem
Imports System.Threading
Imports System.Timers
''' <summary>
''' Data access for message-log rows stored in dated tables, whose names come from GetTableName
''' using a date, EnumTableName.多媒体传输表 and EnumTableStoreType.数据表. Most operations come in pairs:
''' the overload taking a connection string opens a connection, delegates and disposes it, while the
''' overload taking an IDbConnection builds and runs the SQL text. Errors are logged through
''' ClassMyLog and turned into -1 or Nothing instead of being thrown. The class also queues records
''' in memory per msgSender through Add, and a timer flushes them in bulk with SqlBulkCopy.
''' </summary>
Public Class ClassMultiLogManager
    Implements InterfaceSqlCommon(Of ClassMultiLog)

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example
    ''' O'Neil becomes O''Neil. A Nothing input is returned as Nothing, and String.Format renders a
    ''' Nothing argument as an empty string.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr and hands it to the IDbConnection overload. The Using block
    ''' disposes the connection even though Return runs inside it. A failure to connect or any
    ''' thrown error is logged and gives -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Delete
        Try
            Dim dr As ClassMultiLog = t
            ' The table is chosen from the record's own createDate, so the delete targets the
            ' dated table the row was filed under. SN is an integer, so it is concatenated without
            ' quotes.
            Dim tableName As String = GetTableName(dr.createDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = "delete from " & tableName & " where SN=" & dr.sn
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Delete")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Treats the interface's flag argument as a serial number and routes it to the DeleteBySn
    ''' overload that takes no date.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try
            ' The table is chosen from the current time, so this overload can only match rows held
            ' in the table that covers now; the overload that takes dDate reaches rows in other
            ' dated tables.
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = "delete from " & tableName & " where SN=" & sn
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' A private interface implementation that forwards to the public DeleteBySn, so the interface
    ''' member is exposed publicly under that name.
    ''' </summary>
    Private Function DeleteByFlag1(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Same connection handling as the other string overloads: open, delegate to the IDbConnection
    ''' overload with the same dDate, and return -1 on any exception.
    ''' </summary>
    Public Function DeleteBySn(ByVal dbStr As String, ByVal sn As Integer, ByVal dDate As Date) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn, dDate)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer, ByVal dDate As Date) As Integer
        Try
            ' dDate only selects which dated table is searched; the WHERE clause filters on SN
            ' alone.
            Dim tableName As String = GetTableName(dDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = "delete from " & tableName & " where SN=" & sn
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassMultiLog Implements InterfaceSqlCommon(Of ClassMultiLog).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassMultiLog
        Return Nothing
    End Function
    ''' <summary>
    ''' Private interface implementations here and below only forward to the matching public method
    ''' whose name ends in NotUse.
    ''' </summary>
    Private Function GetClassByFlag1(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassMultiLog Implements InterfaceSqlCommon(Of ClassMultiLog).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassMultiLog
        Return Nothing
    End Function
    Private Function GetClassByFlag1(ByVal dbStr As String, ByVal flag As String) As ClassMultiLog Implements InterfaceSqlCommon(Of ClassMultiLog).GetClassByFlag
        Return GetClassByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassMultiLog
        Return Nothing
    End Function
    Private Function GetClassByFlag1(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As ClassMultiLog Implements InterfaceSqlCommon(Of ClassMultiLog).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function
    ''' <summary>
    ''' Builds a record from the current reader row by column name. CDate, CStr, CInt and CBool
    ''' throw on DBNull, so a row with a null value in any of these twelve columns is logged and
    ''' returned as Nothing. GetList skips such rows rather than adding Nothing to its result.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassMultiLog Implements InterfaceSqlCommon(Of ClassMultiLog).GetClassFromReader
        Try
            Dim vin As New ClassMultiLog With {.createDate = CDate(r("createDate")), .msgContent = CStr(r("msgContent")), .msgReceiver = CStr(r("msgReceiver")), .msgReceiverName = CStr(r("msgReceiverName")), .msgSender = CStr(r("msgSender")), .msgType = CInt(r("msgType")), .rcvDeviceNum = CStr(r("rcvDeviceNum")), .sendDeviceNum = CStr(r("sendDeviceNum")), .sn = CInt(r("sn")), .subMsgType = CInt(r("subMsgType")), .tag = CStr(r("tag")), .isRead = CBool(r("isread"))}
            Return vin
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassMultiLog) Implements InterfaceSqlCommon(Of ClassMultiLog).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassMultiLog)
        Return Nothing
    End Function
    Private Function GetListByFlag1(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassMultiLog) Implements InterfaceSqlCommon(Of ClassMultiLog).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassMultiLog)
        Return Nothing
    End Function
    Private Function GetListByFlag1(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassMultiLog) Implements InterfaceSqlCommon(Of ClassMultiLog).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassMultiLog)
        Return Nothing
    End Function
    Private Function GetListByFlag1(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassMultiLog) Implements InterfaceSqlCommon(Of ClassMultiLog).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    ''' <summary>
    ''' Opens a connection and delegates to the IDbConnection overload; returns Nothing if opening
    ''' or the lookup throws.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal createDate As Date, ByVal sn As Integer) As ClassMultiLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, createDate, sn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal createDate As Date, ByVal sn As Integer) As ClassMultiLog
        Try
            ' createDate is used only to pick the dated table; the row itself is found by sn.
            Dim tableName As String = GetTableName(createDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = String.Format("select * from {0} where sn={1} ", tableName, sn)
            Using r As IDataReader = SqlGetReader(sqlCon, cmdtxt, "ClassMultiLogManager_ GetClassBySn")
                ' Returns on the first row read, and the Using block disposes the reader on the
                ' way out. If no row matches, the loop never runs and the method falls through to
                ' return Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the filtered query and delegates with every filter unchanged; returns
    ''' Nothing when the connection or the query throws.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String, ByVal msgSenderList As String, ByVal sendDeviceNumList As String, ByVal msgContent As String, ByVal rcvDeviceNumList As String, ByVal msgReceiverList As String, ByVal msgTypeList As String, ByVal msgReceiverNameList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal subMsgTypeList As String, ByVal userinfo As ClassUserInfo, ByVal isContainsRead As Boolean) As List(Of ClassMultiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon, msgSenderList, sendDeviceNumList, msgContent, rcvDeviceNumList, msgReceiverList, msgTypeList, msgReceiverNameList, startTime, endTime, subMsgTypeList, userinfo, isContainsRead)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds one SELECT per dated table and per requested msgType and concatenates all rows into
    ''' one list. Each comma-separated list parameter that is non-empty adds an IN condition. The
    ''' sender condition depends on the message type, and userinfo supplies the user name or
    ''' CenterSN that some types need.
    ''' </summary>
    Public Function GetList(ByVal sqlCon As IDbConnection, ByVal msgSenderList As String, ByVal sendDeviceNumList As String, ByVal msgContent As String, ByVal rcvDeviceNumList As String, ByVal msgReceiverList As String, ByVal msgTypeList As String, ByVal msgReceiverNameList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal subMsgTypeList As String, ByVal userinfo As ClassUserInfo, ByVal isContainsRead As Boolean) As List(Of ClassMultiLog)
        Try
            ' The end of the range is clamped to the current time so that no period after now is
            ' requested.
            If endTime > Now Then
                endTime = Now
            End If
            ' VB's Trim returns an empty string for Nothing, so the Length checks below work even
            ' when a caller passes Nothing for these filters.
            msgSenderList = Trim(msgSenderList)
            sendDeviceNumList = Trim(sendDeviceNumList)
            msgContent = Trim(msgContent)
            rcvDeviceNumList = Trim(rcvDeviceNumList)
            msgTypeList = Trim(msgTypeList)
            msgReceiverList = Trim(msgReceiverList)
            msgReceiverNameList = Trim(msgReceiverNameList)
            Dim dtlist As New List(Of DateInMonth)
            ' GetMonthStr fills dtlist with DateInMonth entries for the requested range. Each
            ' entry supplies a StartDate, which picks the table, and an EndDate; the two together
            ' bound the createDate filter for that table.
            GetMonthStr(startTime, endTime, dtlist, EnumTableStoreType.数据表)
            Dim result As New List(Of ClassMultiLog)
            For Each dt As DateInMonth In dtlist
                Dim tableName As String = GetTableName(dt.StartDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
                ' msgTypeList is parsed as comma-separated integers with empty items dropped. An
                ' empty or blank list yields no types, so no query runs and an empty list is
                ' returned. The number of queries is tables × types: two DateInMonth entries with
                ' "1,3" give four queries.
                Dim l2 = ConvertStringSplitWithDouHao2ListOfInteger(msgTypeList, StringSplitOptions.RemoveEmptyEntries)
                For Each msgTypeValue As Integer In l2
                    Dim mType As EnumMultiLogType = msgTypeValue
                    Dim sqlList As New List(Of String)
                    Dim sourceStr As String = ""
                    ' The first element holds the SELECT together with the date range, and every
                    ' later element is a bare condition. String.Join with " and " then produces,
                    ' for example, "select ... <= '...'  and  msgType = (3) ".
                    sqlList.Add(String.Format("select * from {0} where createDate>='{1}' and createDate<='{2}' ", tableName, dt.StartDate, dt.EndDate))
                    sqlList.Add(String.Format(" msgType = ({0}) ", msgTypeValue))
                    ' The sender filter depends on the type. EnumMultiLogType.操作日志 always
                    ' restricts to userinfo.UserName and ignores msgSenderList.
                    ' EnumMultiLogType.报警日志 uses msgSenderList when one is given, otherwise a
                    ' subquery of Vehicle.VehicleNO joined through _Grouping on userinfo.CenterSN.
                    ' Every other type filters on sender only when a list is supplied.
                    Select Case mType
                        Case EnumMultiLogType.操作日志
                            sqlList.Add(String.Format(" msgSender='{0}' ", SqlEscape(userinfo.UserName)))
                        Case EnumMultiLogType.报警日志
                            If msgSenderList.Length > 0 Then
                                sourceStr = GetSQLStatementsSplitWithComma(msgSenderList)
                                sqlList.Add(String.Format(" msgSender in ({0}) ", sourceStr))
                            Else
                                sqlList.Add(String.Format(" msgSender in (SELECT     Vehicle.VehicleNO 
FROM         Vehicle INNER JOIN 
                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
where  _Grouping.CenterSN={0}) ", userinfo.CenterSN))
                            End If
                        Case Else
                            If msgSenderList.Length > 0 Then
                                sourceStr = GetSQLStatementsSplitWithComma(msgSenderList)
                                sqlList.Add(String.Format(" msgSender in ({0}) ", sourceStr))
                            End If
                    End Select
                    ' This and the following blocks each add a condition only when their filter is
                    ' non-empty. GetSQLStatementsSplitWithComma turns the comma list into the text
                    ' placed inside IN (...).
                    If sendDeviceNumList.Length > 0 Then
                        sourceStr = GetSQLStatementsSplitWithComma(sendDeviceNumList)
                        sqlList.Add(String.Format(" sendDeviceNum in ({0}) ", sourceStr))
                    End If
                    If msgContent.Length > 0 Then
                        ' msgContent is a substring match: the escaped text is wrapped in % on
                        ' both sides of a LIKE.
                        sqlList.Add(String.Format(" msgContent like '%{0}%'", SqlEscape(msgContent)))
                    End If
                    If rcvDeviceNumList.Length > 0 Then
                        sourceStr = GetSQLStatementsSplitWithComma(rcvDeviceNumList)
                        sqlList.Add(String.Format(" rcvDeviceNum in ({0}) ", sourceStr))
                    End If
                    If msgReceiverList.Length > 0 Then
                        sourceStr = GetSQLStatementsSplitWithComma(msgReceiverList)
                        sqlList.Add(String.Format(" msgReceiver in ({0}) ", sourceStr))
                    End If
                    If msgReceiverNameList.Length > 0 Then
                        sourceStr = GetSQLStatementsSplitWithComma(msgReceiverNameList)
                        sqlList.Add(String.Format(" msgReceiverName in ({0}) ", sourceStr))
                    End If
                    ' When read records are excluded, only rows whose isRead compares equal to
                    ' 'false' are returned.
                    If Not isContainsRead Then
                        sqlList.Add(String.Format(" isRead='false' "))
                    End If
                    If subMsgTypeList.Length > 0 Then
                        sourceStr = GetSQLStatementsSplitWithComma(subMsgTypeList)
                        sqlList.Add(String.Format(" subMsgType in ({0}) ", sourceStr))
                    End If
                    ' This inner Try isolates each query, so one failing table or type is logged
                    ' and skipped while the remaining months and types still add their rows.
                    Try
                        Dim sql As String = String.Join(" and ", sqlList)
                        Using r As IDataReader = SqlGetReader(sqlCon, sql, "ClassMultiLogManager_ GetList")
                            While r.Read
                                Dim l = GetClassFromReader(r)
                                If l IsNot Nothing Then
                                    result.Add(l)
                                End If
                            End While
                        End Using
                    Catch ex As Exception
                        CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetList1")
                    End Try
                Next
            Next
            ' The rows are grouped by table, then by the order of msgTypeList, and are not sorted
            ' further. Nothing is returned only when something outside the per-query Try throws.
            Return result
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ GetList")
        End Try
        Return Nothing
    End Function
    'funCommit:插入
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Insert
        ' Opens a connection and inserts the record through the IDbConnection overload; -1 on any
        ' failure.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Insert
        Try
            Dim dr As ClassMultiLog = t
            Dim msgType As Integer = dr.msgType
            ' The target table is chosen from the current time, not from dr.createDate, although
            ' dr.createDate is still written as the row's createDate value.
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' sn and isRead are not in the column list, so the table supplies their values.
            ' Trim(dr.createDate) turns the date into text using the current culture before it is
            ' embedded. String fields are trimmed and escaped, while msgType and subMsgType go in
            ' as bare numbers.
            Dim cmdtxt As String = String.Format("INSERT INTO {0} (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, 
msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     
('{1}','{2}','{3}','{4}',
'{5}',{6},'{7}','{8}',{9},'{10}')", tableName, SqlEscape(Trim(dr.msgSender)), SqlEscape(Trim(dr.sendDeviceNum)), SqlEscape(Trim(dr.msgContent)), SqlEscape(Trim(dr.rcvDeviceNum)), SqlEscape(Trim(dr.msgReceiver)), msgType, SqlEscape(Trim(dr.msgReceiverName)), Trim(dr.createDate), dr.subMsgType, SqlEscape(Trim(dr.tag)))
            ' Returns whatever SqlExecuteNonQuery reports for the INSERT; the catch below turns
            ' exceptions into -1.
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Insert")
        End Try
        Return -1
    End Function
    'funCommit:插入操作日志
    Public Function InsertOprLog(ByVal dbStr As String, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As EnumWsPacketType, ByVal tag As String) As Integer
        ' Opens a connection and delegates; -1 if opening or the insert throws.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertOprLog(sqlCon, msgSender, sendDeviceNum, msgContent, subMsgType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertOprLog")
        End Try
        Return -1
    End Function
    Public Function InsertOprLog(ByVal sqlCon As IDbConnection, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As EnumWsPacketType, ByVal tag As String) As Integer
        Try
            ' msgType is fixed to EnumMultiLogType.操作日志, which is the same value GetList uses to
            ' restrict rows to the current user's name.
            Dim msgType As Integer = EnumMultiLogType.操作日志
            Dim st As Integer = CInt(subMsgType)
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' rcvDeviceNum, msgReceiver and msgReceiverName are written as empty strings.
            ' createDate is the current time, and subMsgType stores the numeric value of the
            ' EnumWsPacketType.
            Dim cmdtxt As String = String.Format("INSERT INTO {0} (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, 
msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     
('{1}','{2}','{3}','',
'',{4},'','{5}',{6},'{7}')", tableName, SqlEscape(Trim(msgSender)), SqlEscape(Trim(sendDeviceNum)), SqlEscape(Trim(msgContent)), msgType, Now, st, SqlEscape(Trim(tag)))
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertOprLog")
        End Try
        Return -1
    End Function
    'funCommit:插入报警日志
    Public Function InsertAlertLog(ByVal dbStr As String, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As EnumGBAlarm, ByVal tag As String, Optional ByVal receiverName As String = "") As Integer
        ' Opens a connection and delegates; receiverName defaults to an empty string when omitted.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertAlertLog(sqlCon, msgSender, sendDeviceNum, msgContent, subMsgType, tag, receiverName)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertAlertLog")
        End Try
        Return -1
    End Function
    Public Function InsertAlertLog(ByVal sqlCon As IDbConnection, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As EnumGBAlarm, ByVal tag As String, Optional ByVal receiverName As String = "") As Integer
        Try
            ' msgType is fixed to EnumMultiLogType.報警日志 in name form EnumMultiLogType.报警日志, the
            ' type whose sender filter in GetList can fall back to the CenterSN vehicle subquery.
            Dim msgType As Integer = EnumMultiLogType.报警日志
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim st As Integer = CInt(subMsgType)
            ' Same layout as InsertOprLog, except that receiverName fills msgReceiverName.
            ' subMsgType stores the EnumGBAlarm value.
            Dim cmdtxt As String = String.Format("INSERT INTO {0} (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, 
msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     
('{1}','{2}','{3}','',
'',{4},'{5}','{6}',{7},'{8}')", tableName, SqlEscape(Trim(msgSender)), SqlEscape(Trim(sendDeviceNum)), SqlEscape(Trim(msgContent)), msgType, SqlEscape(Trim(receiverName)), Now, st, SqlEscape(Trim(tag)))
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertAlertLog")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Builds an EnumMultiLogType.报警日志 record and queues it in the in-memory cache instead of
    ''' writing it now. The row reaches the database on the next flush. Add overwrites the
    ''' createDate set here.
    ''' </summary>
    Public Sub AddAlertLog(ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As EnumGBAlarm, ByVal tag As String)
        Dim cd As New ClassMultiLog
        cd.createDate = Now
        cd.msgContent = msgContent
        cd.msgReceiver = ""
        cd.msgReceiverName = ""
        cd.msgSender = msgSender
        cd.msgType = EnumMultiLogType.报警日志
        cd.rcvDeviceNum = ""
        cd.sendDeviceNum = sendDeviceNum
        cd.subMsgType = subMsgType
        cd.tag = tag
        Me.Add(cd)
    End Sub
    ''' <summary>
    ''' Copies a ClassMsg into a record and queues it through Add. The Select Case maps each handled
    ''' EnumMsgCmd to its EnumMultiLogType. An unhandled command is logged with its text, but the
    ''' record is still queued with msgType left at its default value.
    ''' </summary>
    Public Sub AddMsgLog(ByVal msg As NetLibrary.ClassMsg, ByVal srcStr As String)
        Dim cd As New ClassMultiLog
        With cd
            .createDate = msg.dt
            .msgContent = srcStr
            .msgReceiver = msg.dst
            .msgReceiverName = msg.rst
            .msgSender = msg.src
            Select Case msg.cmd
                Case EnumMsgCmd.公交到站预警
                    .msgType = EnumMultiLogType.公交到站预警
                Case EnumMsgCmd.公交站点查询公交车
                    .msgType = EnumMultiLogType.公交站点查询线路
                Case EnumMsgCmd.公交车查询公交车到站线路
                    .msgType = EnumMultiLogType.公交车查询线路
                Case EnumMsgCmd.公众信息
                    .msgType = EnumMultiLogType.公众信息
                Case EnumMsgCmd.聊天消息
                    .msgType = EnumMultiLogType.聊天信息
                Case EnumMsgCmd.司机审核通知
                    .msgType = EnumMultiLogType.司机审核通知
                Case EnumMsgCmd.用户审核通知
                    .msgType = EnumMultiLogType.用户审核通知
                Case EnumMsgCmd.车辆审核通知
                    .msgType = EnumMultiLogType.车辆审核通知
                Case EnumMsgCmd.通知消息
                    .msgType = EnumMultiLogType.通知消息
                Case EnumMsgCmd.运力池通知消息
                    .msgType = EnumMultiLogType.运力池通知消息
                Case EnumMsgCmd.运力池图表创建
                    .msgType = EnumMultiLogType.运力池图表
                Case Else
                    CommonDll.ClassMyLog.WriteEntry(String.Format("添加的消息类型未处理，{0},{1}", msg.cmd, srcStr))
            End Select
            .rcvDeviceNum = msg.gid
            .sendDeviceNum = msg.guid
            .subMsgType = msg.conType
            .tag = msg.tag
        End With
        Me.Add(cd)
    End Sub
    'funCommit:插入操作日志
    Public Function InsertDoorLog(ByVal dbStr As String, ByVal doorName As String, ByVal oprMan As String, ByVal procTaskId As String, ByVal doorType As EnumDoorType, ByVal tag As String, ByVal jdqStatus As EnumJdqStatus, ByVal flowNodeName As String) As Integer
        ' Opens a connection and delegates every argument in order; -1 on failure.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertDoorLog(sqlCon, doorName, oprMan, procTaskId, doorType, tag, jdqStatus, flowNodeName)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertDoorLog")
        End Try
        Return -1
    End Function
    Public Function InsertDoorLog(ByVal sqlCon As IDbConnection, ByVal doorName As String, ByVal oprMan As String, ByVal procTaskId As String, ByVal doorType As EnumDoorType, ByVal tag As String, ByVal jdqStatus As EnumJdqStatus, ByVal flowNodeName As String) As Integer
        Try
            ' Column reuse for this type: doorName goes to msgSender, oprMan to sendDeviceNum,
            ' procTaskId to msgContent, flowNodeName to msgReceiver, the byte value of jdqStatus
            ' as text to msgReceiverName, and the door type number to subMsgType.
            Dim msgType As Integer = EnumMultiLogType.门禁操作日志
            Dim dType As Integer = CInt(doorType)
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = String.Format("INSERT INTO {0} (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, 
msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     
('{1}','{2}','{3}','',
'{4}',{5},'{6}','{7}',{8},'{9}')", tableName, SqlEscape(Trim(doorName)), SqlEscape(Trim(oprMan)), SqlEscape(Trim(procTaskId)), SqlEscape(Trim(flowNodeName)), msgType, Trim(CByte(jdqStatus)), Now, dType, SqlEscape(Trim(tag)))
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertDoorLog")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Arguments are passed by position, so doorName lands in the oprMan parameter of the
    ''' connection overload and is stored as msgSender.
    ''' </summary>
    Public Function InsertProcLog(ByVal dbStr As String, ByVal doorName As String, ByVal deviceRfid As String, ByVal oprContent As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertProcLog(sqlCon, doorName, deviceRfid, oprContent, doorType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertProcLog")
        End Try
        Return -1
    End Function
    Public Function InsertProcLog(ByVal sqlCon As IDbConnection, ByVal oprMan As String, ByVal deviceRfid As String, ByVal oprContent As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        Try
            ' msgType is EnumMultiLogType.工序流转日志. oprMan, deviceRfid and oprContent fill sender,
            ' device number and content, the receiver fields stay empty, and doorType becomes
            ' subMsgType.
            Dim msgType As Integer = EnumMultiLogType.工序流转日志
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim dType As Integer = doorType
            Dim cmdtxt As String = String.Format("INSERT INTO {0} (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, 
msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     
('{1}','{2}','{3}','',
'',{4},'','{5}',{6},'{7}')", tableName, SqlEscape(Trim(oprMan)), SqlEscape(Trim(deviceRfid)), SqlEscape(Trim(oprContent)), msgType, Now, dType, SqlEscape(Trim(tag)))
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertToolsLog")
        End Try
        Return -1
    End Function
    'funCommit:插入操作日志
    Public Function InsertToolsLog(ByVal dbStr As String, ByVal doorName As String, ByVal deviceRfid As String, ByVal deviceName As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        ' Opens a connection and delegates; -1 on failure.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertToolsLog(sqlCon, doorName, deviceRfid, deviceName, doorType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertToolsLog")
        End Try
        Return -1
    End Function
    Public Function InsertToolsLog(ByVal sqlCon As IDbConnection, ByVal doorName As String, ByVal deviceRfid As String, ByVal deviceName As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        Try
            Dim msgType As Integer = EnumMultiLogType.刀具操作日志
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim dType As Integer = CInt(doorType)
            ' The table name is placeholder {10} and comes last in the argument list, so {0} to
            ' {9} follow the column order. rcvDeviceNum, msgReceiver and msgReceiverName are
            ' Trim("") and therefore always empty.
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',{5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(doorName)), SqlEscape(Trim(deviceRfid)), SqlEscape(Trim(deviceName)), Trim(""), Trim(""), msgType, Trim(""), Now, dType, SqlEscape(Trim(tag)), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertToolsLog")
        End Try
        Return -1
    End Function
    'funCommit:插入操作日志
    Public Function InsertMaterialLog(ByVal dbStr As String, ByVal doorName As String, ByVal materialRfid As String, ByVal materialName As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        ' Opens a connection and delegates; -1 on failure.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertMaterialLog(sqlCon, doorName, materialRfid, materialName, doorType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertMaterialLog")
        End Try
        Return -1
    End Function
    Public Function InsertMaterialLog(ByVal sqlCon As IDbConnection, ByVal doorName As String, ByVal materialRfid As String, ByVal materialName As String, ByVal doorType As EnumDoorType, ByVal tag As String) As Integer
        Try
            Dim msgType As Integer = EnumMultiLogType.流转卡操作日志
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' Same shape as InsertToolsLog but with msgType EnumMultiLogType.流转卡操作日志. materialRfid
            ' goes to sendDeviceNum and materialName to msgContent.
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',{5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(doorName)), SqlEscape(Trim(materialRfid)), SqlEscape(Trim(materialName)), Trim(""), Trim(""), msgType, Trim(""), Now, CInt(doorType), SqlEscape(Trim(tag)), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertMaterialLog")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only a connection overload exists, so the caller owns opening and closing sqlCon. The
    ''' sender's centre number goes to sendDeviceNum, the receiver's centre number to rcvDeviceNum,
    ''' and msgReceiverName to both msgReceiver and msgReceiverName. ConvertBooleanToByte(isRead)
    ''' supplies both subMsgType and isRead.
    ''' </summary>
    Public Function InsertTongZhi(ByVal sqlCon As IDbConnection, ByVal msgType As EnumMultiLogType, ByVal sender As String, ByVal senderCentersn As Integer, ByVal msgReceiverName As String, ByVal msgReceiverCentersn As Integer, ByVal content As String, ByVal isRead As Boolean, ByVal tag As String) As Integer
        Try
            Dim messageType As Integer = msgType
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' Unlike the other inserts, isRead is in the column list here, so the stored read flag
            ' comes from the caller.
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver,
                  msgType, msgReceiverName, createDate, subMsgType, tag, isRead)  VALUES     ('{0}','{1}','{2}','{3}','{4}',
                  {5},'{6}','{7}',{8},'{9}','{11}')", SqlEscape(Trim(sender)), senderCentersn, SqlEscape(Trim(content)), msgReceiverCentersn, SqlEscape(msgReceiverName), messageType, SqlEscape(msgReceiverName), Now, ConvertBooleanToByte(isRead), SqlEscape(Trim(tag)), tableName, ConvertBooleanToByte(isRead))
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertTongZhi")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only a connection overload exists. msgSender fills both msgSender and sendDeviceNum, and
    ''' msgReceiver fills rcvDeviceNum, msgReceiver and msgReceiverName; only msgSender is trimmed.
    ''' msgType is fixed to EnumMultiLogType.应用事件日志.
    ''' </summary>
    Public Function InsertAppCrash(ByVal sqlCon As IDbConnection, ByVal msgSender As String, ByVal msgReceiver As String, ByVal msgContent As String, ByVal subMsgType As Byte, ByVal tag As String) As Integer
        Try
            Dim messageType As Integer = EnumMultiLogType.应用事件日志
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver,
                  msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',
                  {5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(msgSender)), SqlEscape(msgSender), SqlEscape(Trim(msgContent)), SqlEscape(msgReceiver), SqlEscape(msgReceiver), messageType, SqlEscape(msgReceiver), Now, subMsgType, SqlEscape(Trim(tag)), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertAppCrash")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and delegates; -1 on failure.
    ''' </summary>
    Public Function InsertSensorLog(ByVal dbStr As String, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As Integer, ByVal tag As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertSensorLog(sqlCon, msgSender, sendDeviceNum, msgContent, subMsgType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertSensorLog")
        End Try
        Return -1
    End Function
    Public Function InsertSensorLog(ByVal sqlCon As IDbConnection, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal subMsgType As Integer, ByVal tag As String) As Integer
        Try
            Dim messageType As Integer = EnumMultiLogType.传感器
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' msgType is EnumMultiLogType.传感器, the three receiver columns are empty, and
            ' subMsgType is taken directly from the integer argument.
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',{5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(msgSender)), SqlEscape(Trim(sendDeviceNum)), SqlEscape(Trim(msgContent)), Trim(""), Trim(""), messageType, Trim(""), Now, subMsgType, SqlEscape(Trim(tag)), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertSensorLog")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and delegates, passing cmdTxt ByRef so the caller receives the generated
    ''' SQL text.
    ''' </summary>
    Public Function InsertIPayLog(ByVal dbStr As String, ByVal callPhone As String, ByVal callID As String, ByVal startTime As Date, ByVal endTime As Date, ByVal ackVno As String, ByVal yingYunZheng As String, ByVal yingYunId As Integer, ByVal payResult As String, ByVal iPay As ClassIPayNow, ByVal distance As Decimal, ByRef cmdTxt As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertIPayLog(sqlCon, callPhone, callID, startTime, endTime, ackVno, yingYunZheng, yingYunId, payResult, iPay, distance, cmdTxt)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertIPayLog")
        End Try
        Return -1
    End Function
    Public Function InsertIPayLog(ByVal sqlCon As IDbConnection, ByVal callPhone As String, ByVal callID As String, ByVal startTime As Date, ByVal endTime As Date, ByVal ackVno As String, ByVal yingYunZheng As String, ByVal yingYunId As Integer, ByVal payResult As String, ByVal iPay As ClassIPayNow, ByVal distance As Decimal, ByRef cmdTxt As String) As Integer
        Try
            Dim messageType As Integer = EnumMultiLogType.乘客缴费记录
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' cmdTxt is assigned before the statement runs, so the caller sees the SQL even when
            ' execution fails. msgContent is a formatted sentence whose amount is iPay.mhtOrderAmt
            ' / 100; the / operator yields a Double, so 1250 becomes 12.5. yingYunZheng goes to
            ' rcvDeviceNum, yingYunId to msgReceiver, ackVno to msgReceiverName, payResult to tag,
            ' and subMsgType is 0.
            cmdTxt = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',{5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(callPhone)), SqlEscape(Trim(callID)), SqlEscape(String.Format("{0}于{1}到{2}乘坐{3}车行驶{4}公里费用为{5}元", callPhone, startTime, endTime, ackVno, distance, iPay.mhtOrderAmt / 100)), SqlEscape(yingYunZheng), yingYunId, messageType, SqlEscape(ackVno), Now, 0, SqlEscape(payResult), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ InsertIPayLog")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal rcvDeviceNum As String, ByVal msgReceiver As String, ByVal msgType As EnumMultiLogType, ByVal msgReceiverName As String, Optional ByVal subMsgType As Integer = 0, Optional ByVal tag As String = "") As Integer
        ' General-purpose insert by fields: opens a connection and delegates; subMsgType defaults
        ' to 0 and tag to empty.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, subMsgType, tag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal msgSender As String, ByVal sendDeviceNum As String, ByVal msgContent As String, ByVal rcvDeviceNum As String, ByVal msgReceiver As String, ByVal msgType As EnumMultiLogType, ByVal msgReceiverName As String, Optional ByVal subMsgType As Integer = 0, Optional ByVal tag As String = "") As Integer
        Try
            Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            ' The enum is converted to its integer so that it formats as a bare number in the
            ' VALUES list.
            Dim mType As Integer = msgType
            ' createDate is always the current time here; callers cannot choose it.
            Dim cmdtxt As String = String.Format("INSERT INTO {10}  (msgSender, sendDeviceNum, msgContent, rcvDeviceNum, msgReceiver, msgType, msgReceiverName, createDate, subMsgType, tag)  VALUES     ('{0}','{1}','{2}','{3}','{4}',{5},'{6}','{7}',{8},'{9}')", SqlEscape(Trim(msgSender)), SqlEscape(Trim(sendDeviceNum)), SqlEscape(Trim(msgContent)), SqlEscape(Trim(rcvDeviceNum)), SqlEscape(Trim(msgReceiver)), mType, SqlEscape(Trim(msgReceiverName)), Now, subMsgType, SqlEscape(Trim(tag)), tableName)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and delegates with uDate; -1 on failure.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassMultiLog, ByVal uDate As Date) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t, uDate)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassMultiLog, ByVal uDate As Date) As Integer
        Try
            Dim dr As ClassMultiLog = t
            ' uDate alone selects the table, independently of t.createDate, so the caller decides
            ' which dated table holds the row with SN equal to dr.sn.
            Dim tableName As String = GetTableName(uDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim mType As Integer = dr.msgType
            ' Every column, including createDate and isRead, is overwritten with the object's
            ' values. isRead is formatted from the Boolean, so it is written as the text True or
            ' False.
            Dim cmdtxt As String = String.Format("UPDATE    {11}  SET msgSender ='{0}', sendDeviceNum ='{1}', msgContent ='{2}', rcvDeviceNum ='{3}', msgReceiver ='{4}', 
                    msgType ={5}, msgReceiverName ='{6}', createDate ='{7}', subMsgType ={8}, tag ='{9}',isRead='{12}' where SN={10}", SqlEscape(Trim(dr.msgSender)), SqlEscape(Trim(dr.sendDeviceNum)), SqlEscape(Trim(dr.msgContent)), SqlEscape(Trim(dr.rcvDeviceNum)), SqlEscape(Trim(dr.msgReceiver)), mType, SqlEscape(Trim(dr.msgReceiverName)), Trim(dr.createDate), dr.subMsgType, SqlEscape(Trim(dr.tag)), dr.sn, tableName, dr.isRead)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and delegates to the overload that uses the record's own createDate; -1
    ''' on failure.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassMultiLog) As Integer Implements InterfaceSqlCommon(Of ClassMultiLog).Update
        Try
            Dim dr As ClassMultiLog = t
            ' The table comes from t.createDate, so an update reaches the same dated table that
            ' Delete(sqlCon, t) would use for this record.
            Dim tableName As String = GetTableName(t.createDate, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
            Dim mType As Integer = dr.msgType
            Dim cmdtxt As String = String.Format("UPDATE    {11}  SET msgSender ='{0}', sendDeviceNum ='{1}', msgContent ='{2}', rcvDeviceNum ='{3}', msgReceiver ='{4}', 
                    msgType ={5}, msgReceiverName ='{6}', createDate ='{7}', subMsgType ={8}, tag ='{9}',isRead='{12}' where SN={10}", SqlEscape(Trim(dr.msgSender)), SqlEscape(Trim(dr.sendDeviceNum)), SqlEscape(Trim(dr.msgContent)), SqlEscape(Trim(dr.rcvDeviceNum)), SqlEscape(Trim(dr.msgReceiver)), mType, SqlEscape(Trim(dr.msgReceiverName)), Trim(dr.createDate), dr.subMsgType, SqlEscape(Trim(dr.tag)), dr.sn, tableName, dr.isRead)
            Return SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMultiLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Pending records grouped by msgSender, each key holding a List(Of ClassMultiLog) in arrival
    ''' order. BatchAlertdataStore replaces the whole Hashtable on every flush, so the field itself
    ''' changes and not only its contents.
    ''' </summary>
    Dim mainCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Held by Add while it reads and extends a sender's list, and by BatchAlertdataStore while it
    ''' swaps mainCache. Each record therefore lands either in the table being flushed or in the new
    ''' one, and is never lost between them.
    ''' </summary>
    Private ReadOnly cacheLock As New Object
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so flushes run concurrently with
    ''' callers of Add.
    ''' </summary>
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' The file name is the current day in yyyyMMdd form followed by failalertMulti.Mem, in the
    ''' application base directory. All failed flushes on the same day are appended to one file.
    ''' </summary>
    Public Function GetFailFile() As String
        Dim dt As Date = Now
        Return AppDomain.CurrentDomain.BaseDirectory & "\" & dt.ToString("yyyyMMdd") & "failalertMulti.Mem"
    End Function
    ''' <summary>
    ''' The timer starts and databaseConStr is set only when interval is above zero. With zero or
    ''' less, records queued by Add stay in memory until BatchAlertdataStore is called, and the bulk
    ''' copy has no connection string of its own.
    ''' </summary>
    Sub New(ByVal interval As Integer, ByVal dbStr As String)
        If interval > 0 Then
            With checkTimer
                .Interval = interval
                .Start()
            End With
            databaseConStr = dbStr
        End If
    End Sub
    ''' <summary>
    ''' Connection string used only by the SqlBulkCopy writes. The per-call methods take their own
    ''' dbStr or connection.
    ''' </summary>
    Dim databaseConStr As String
    ''' <summary>
    ''' Appends a record under its sender and rewrites its createDate. The first record in a
    ''' sender's list gets Now, and each later one gets the previous record's time plus one second.
    ''' Three quick calls for one sender therefore get T, T+1s and T+2s. These distinct times keep
    ''' the (createDate, sender) keys used during the flush from colliding.
    ''' </summary>
    Public Sub Add(ByVal sm As ClassMultiLog)
        Try
            ' A Nothing record is ignored. A Nothing msgSender makes the Hashtable lookup throw,
            ' and the catch below logs it and drops the record.
            If sm IsNot Nothing Then
                SyncLock cacheLock
                    Dim cl = CType(mainCache(sm.msgSender), List(Of ClassMultiLog))
                    If cl Is Nothing Then
                        cl = New List(Of ClassMultiLog)
                        sm.createDate = Now
                        cl.Add(sm)
                        mainCache.Add(sm.msgSender, cl)
                    Else
                        Dim lastGps As ClassMultiLog = cl.Item(cl.Count - 1)
                        sm.createDate = DateAdd(DateInterval.Second, 1, lastGps.createDate)
                        cl.Add(sm)
                        mainCache.Item(sm.msgSender) = cl
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddalertMulti")
        End Try
    End Sub
    ''' <summary>
    ''' Collects the first-per-sender records whose trigger-firing bulk write failed. They are saved
    ''' to the fail file and then cleared within the same flush.
    ''' </summary>
    Dim failCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Each tick flushes the queued records.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchAlertdataStore()
    End Sub
    ''' <summary>
    ''' Flushes queued records to the database in two bulk writes. The first record of each sender
    ''' is written with FireTriggers; every later record is written with default options. Whatever
    ''' cannot be written is appended to the daily fail file.
    ''' </summary>
    Public Sub BatchAlertdataStore()
        Try
            ' Nothing is queued, so there is nothing to swap or write. This read happens outside
            ' the lock and only decides whether to proceed.
            If mainCache.Count = 0 Then
                Return
            End If
            Dim oldCache As Hashtable = Hashtable.Synchronized(New Hashtable)
            ' Under the lock, the live table is detached and replaced with an empty one. From here
            ' on no other thread can reach oldCache, so it is read without locking.
            SyncLock cacheLock
                oldCache = mainCache
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock
            Dim ie As IEnumerator = oldCache.GetEnumerator
            ' This first table only checks that a DataTable can be built; if it cannot, the
            ' detached records are discarded with a log entry. A fresh table is built before each
            ' write.
            Dim dt As DataTable = GetInitTable()
            If dt Is Nothing Then
                oldCache = Nothing
                CommonDll.ClassMyLog.WriteEntry("datatable出错，退出")
                Return
            End If
            ' uniClassDict keeps one record per sender, the first in its list. slassNameDict keys
            ' every later record by a (createDate, msgSender) pair. Example: sender A with three
            ' queued records puts record one in uniClassDict and records two and three in
            ' slassNameDict.
            Dim uniClassDict As New Dictionary(Of String, ClassMultiLog)
            Dim slassNameDict As Hashtable = Hashtable.Synchronized(New Hashtable)
            While ie.MoveNext
                Dim d As DictionaryEntry = ie.Current
                Dim l As List(Of ClassMultiLog) = d.Value
                If l IsNot Nothing Then
                    For Each classValue In l
                        Try
                            If Not uniClassDict.ContainsKey(classValue.msgSender) Then
                                uniClassDict.Add(classValue.msgSender, classValue)
                            Else
                                ' Hashtable.Add throws on a duplicate key. The per-item catch logs
                                ' such a record and drops it while the loop continues with the
                                ' rest.
                                slassNameDict.Add(New KeyValuePair(Of Date, String)(classValue.createDate, classValue.msgSender), classValue)
                            End If
                        Catch ex As Exception
                            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchalertMultiDataStore2")
                        End Try

                    Next
                End If
            End While
            ie = uniClassDict.GetEnumerator
            dt = GetInitTable()
            ' The first-per-sender records are written with triggers fired. If the write fails,
            ' every one of them is copied into failCache by sender so it can be persisted.
            If Not BeginWriteTri(ie, dt, SqlBulkCopyOptions.FireTriggers, "trig") Then
                For Each kv As KeyValuePair(Of String, ClassMultiLog) In uniClassDict
                    failCache(kv.Key) = kv.Value
                Next
            End If
            If failCache.Count > 0 Then
                ' Failed records are appended to the daily fail file, and failCache is cleared so
                ' the next flush starts empty.
                SaveMemFileFromHashtable(GetFailFile, failCache, "BatchalertMultiDataStore1", FileMode.Append)
                failCache.Clear()
            End If
            ie.Reset()
            ie = slassNameDict.GetEnumerator
            dt = GetInitTable()
            ' The remaining records go through BeginWrite, which expects DictionaryEntry items as
            ' produced by a Hashtable enumerator. On failure, the whole slassNameDict is appended
            ' to the fail file.
            If Not BeginWrite(ie, dt, SqlBulkCopyOptions.Default, "default") Then
                SaveMemFileFromHashtable(GetFailFile, slassNameDict, "BatchalertMultiDataStore2", FileMode.Append)
            End If
            ' References to the detached data are dropped once both writes have been attempted.
            slassNameDict = Nothing
            uniClassDict = Nothing
            oldCache = Nothing
            dt = Nothing
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchalertMultiDataStore")
        End Try
    End Sub
    ''' <summary>
    ''' Expects an enumerator of KeyValuePair(Of String, ClassMultiLog), as produced by a
    ''' Dictionary. It fills dt through SetValue and bulk-copies all rows in one batch using
    ''' databaseConStr and copyMode. An empty table returns True without connecting. The bulk copy
    ''' returns False when it fails, and any other exception also ends in False. src only labels the
    ''' log entries.
    ''' </summary>
    Public Function BeginWriteTri(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions, ByVal src As String) As Boolean
        Try
            While ie.MoveNext
                Dim d As KeyValuePair(Of String, ClassMultiLog) = ie.Current
                Dim cd As ClassMultiLog = d.Value
                SetValue(cd, dt)
            End While
            '先写SQLSERVER
            If dt.Rows.Count > 0 Then
                Try
                    Using sbc As New System.Data.SqlClient.SqlBulkCopy(databaseConStr, copyMode)
                        ' The destination is chosen from the flush time, not from each record's
                        ' createDate.
                        Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
                        sbc.DestinationTableName = tableName
                        sbc.BatchSize = dt.Rows.Count
                        ' Columns are mapped by name, so the DataTable's column order, which puts
                        ' tag before msgReceiverName, does not need to match the server table.
                        sbc.ColumnMappings.Add("msgSender", "msgSender")
                        sbc.ColumnMappings.Add("sendDeviceNum", "sendDeviceNum")
                        sbc.ColumnMappings.Add("msgContent", "msgContent")
                        sbc.ColumnMappings.Add("rcvDeviceNum", "rcvDeviceNum")
                        sbc.ColumnMappings.Add("msgReceiver", "msgReceiver")
                        sbc.ColumnMappings.Add("tag", "tag")
                        sbc.ColumnMappings.Add("msgReceiverName", "msgReceiverName")
                        sbc.ColumnMappings.Add("msgType", "msgType")
                        sbc.ColumnMappings.Add("createDate", "createDate")
                        sbc.ColumnMappings.Add("subMsgType", "subMsgType")
                        sbc.ColumnMappings.Add("isRead", "isRead")
                        sbc.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BeginWritealertMulti src11:" & src)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWritealertMulti.BeginWrite src11:" & src)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Identical to BeginWriteTri except for the item type: each enumerated item is a
    ''' DictionaryEntry whose Value is cast to ClassMultiLog, which matches the Hashtable built in
    ''' BatchAlertdataStore.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions, ByVal src As String) As Boolean
        Try
            While ie.MoveNext
                Dim d As DictionaryEntry = ie.Current
                Dim cd As ClassMultiLog = CType(d.Value, ClassMultiLog)
                SetValue(cd, dt)
            End While
            '先写SQLSERVER
            If dt.Rows.Count > 0 Then
                Try
                    Using sbc As New System.Data.SqlClient.SqlBulkCopy(databaseConStr, copyMode)
                        Dim tableName As String = GetTableName(Now, EnumTableName.多媒体传输表, EnumTableStoreType.数据表)
                        sbc.DestinationTableName = tableName
                        sbc.BatchSize = dt.Rows.Count
                        sbc.ColumnMappings.Add("msgSender", "msgSender")
                        sbc.ColumnMappings.Add("sendDeviceNum", "sendDeviceNum")
                        sbc.ColumnMappings.Add("msgContent", "msgContent")
                        sbc.ColumnMappings.Add("rcvDeviceNum", "rcvDeviceNum")
                        sbc.ColumnMappings.Add("msgReceiver", "msgReceiver")
                        sbc.ColumnMappings.Add("tag", "tag")
                        sbc.ColumnMappings.Add("msgReceiverName", "msgReceiverName")
                        sbc.ColumnMappings.Add("msgType", "msgType")
                        sbc.ColumnMappings.Add("createDate", "createDate")
                        sbc.ColumnMappings.Add("subMsgType", "subMsgType")
                        sbc.ColumnMappings.Add("isRead", "isRead")
                        sbc.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BeginWritealertMulti src12:" & src)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWritealertMulti.BeginWrite src12:" & src)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Adds one row to dt, filling columns by position. Indexes 0 to 10 must follow the column
    ''' order GetInitTable creates. A record that fails to convert is logged and left out, and the
    ''' rest of the batch is still written.
    ''' </summary>
    Public Sub SetValue(ByVal sm As ClassMultiLog, ByVal dt As DataTable)
        Try

            Dim dr As DataRow = dt.NewRow
            dr.Item(0) = sm.msgSender
            dr.Item(1) = sm.sendDeviceNum
            dr.Item(2) = sm.msgContent
            dr.Item(3) = sm.rcvDeviceNum
            dr.Item(4) = sm.msgReceiver
            dr.Item(5) = sm.tag
            dr.Item(6) = sm.msgReceiverName
            dr.Item(7) = sm.msgType
            dr.Item(8) = sm.createDate
            dr.Item(9) = sm.subMsgType
            dr.Item(10) = sm.isRead
            dt.Rows.Add(dr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetValuealertMulti")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the empty staging table for bulk copy. Its column order is the positional contract
    ''' SetValue writes to, and its names are what the SqlBulkCopy mappings refer to.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim datat As New DataTable
            datat.Columns.Add(New DataColumn("msgSender", GetType(String)))
            datat.Columns.Add(New DataColumn("sendDeviceNum", GetType(String)))
            datat.Columns.Add(New DataColumn("msgContent", GetType(String)))
            datat.Columns.Add(New DataColumn("rcvDeviceNum", GetType(String)))
            datat.Columns.Add(New DataColumn("msgReceiver", GetType(String)))
            datat.Columns.Add(New DataColumn("tag", GetType(String)))
            datat.Columns.Add(New DataColumn("msgReceiverName", GetType(String)))
            datat.Columns.Add(New DataColumn("msgType", GetType(Integer)))
            datat.Columns.Add(New DataColumn("createDate", GetType(DateTime)))
            datat.Columns.Add(New DataColumn("subMsgType", GetType(Integer)))
            datat.Columns.Add(New DataColumn("isRead", GetType(Boolean)))
            Return datat
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetInitTablealertMulti")
        End Try
        Return Nothing
    End Function
End Class
