' Reads and writes taxi call records in the taxiCallMsg table and in the taxiCallMsgTmp staging
' table. Most operations come in pairs. The overload that takes a connection string opens a
' connection through GetIDbConntion and hands it to the overload that takes an open IDbConnection,
' which builds the SQL, runs it and maps each row with GetClassFromReader, or with
' GetClassFromReaderTmp for the staging table. GetParamCommand binds values supplied as name/value
' pairs. Every failure is logged through ClassMyLog.WriteException and becomes Nothing for reads
' or -1 for writes, so callers must check for those values rather than catch exceptions.
Imports System.Data.SqlClient
Imports NetLibrary
Imports CommonDll

Public Class ClassTaxiCallMsgManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallMsg)

    ''' <summary>
    ''' Builds a command on the caller's connection and reads nameValues as alternating name and
    ''' value items. The caller owns the returned command and disposes it with Using. An empty list
    ''' gives a command with no parameters.
    ''' </summary>
    Private Function GetParamCommand(ByVal sqlCon As IDbConnection, ByVal strSql As String, ByVal ParamArray nameValues() As Object) As IDbCommand
        Dim cmd As IDbCommand = sqlCon.CreateCommand()
        cmd.CommandText = strSql
        ' The bound Length - 2 with Step 2 visits only the name positions. With five items, i
        ' takes the values 0 and 2, so pairs (0,1) and (2,3) are added and the unpaired item 4 is
        ' ignored. The names must be strings because of CStr.
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            AddIdbSQLParameter(CStr(nameValues(i)), nameValues(i + 1), cmd)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Connection-string wrapper. The Using block disposes the connection even though the inner
    ''' call returns from inside it. Nothing here can mean either "no call for this phone" or "the
    ''' lookup failed", because errors are logged and also end as Nothing.
    ''' </summary>
    Public Function GetLastCallByPhone(ByVal dbStr As String, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastCallByPhone(sqlCon, callPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetLastCallByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the newest call for the phone. "top 1" combined with "order by callDate desc" keeps
    ''' only the latest callDate. A Nothing phone is bound as an empty string, so the parameter
    ''' always has a value. Unlike most lookups here, the phone is not trimmed first.
    ''' </summary>
    Public Function GetLastCallByPhone(ByVal sqlCon As IDbConnection, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Dim strSql As String
            strSql = "SELECT top 1 * FROM  taxiCallMsg where callPhone =@callPhone order by callDate desc"

            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", If(callPhone, ""))
                Using reader As IDataReader = cmd.ExecuteReader()
                    ' The While acts as an If: the first row is mapped and returned at once. When
                    ' there is no row the loop never runs and execution falls through to Return
                    ' Nothing. A row that fails to map also yields Nothing, because
                    ' GetClassFromReader returns Nothing on error.
                    While reader.Read()
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetLastCallByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取电话的呼叫记录,按照时间降序排列;
    ''' </summary>
    Public Function GetCallListByPhone(ByVal dbStr As String, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        ' Opens a connection for the call-history query below and disposes it when that query
        ' returns. On any failure it logs and returns Nothing, never an empty list.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetCallListByPhone(sqlCon, callPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetCallListByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the billing history for a phone. Each call is joined to its acknowledgement row
    ''' (matched on call id, phone and company) and then to its fee row (matched on acknowledging
    ''' terminal, company and call id). Only acknowledgements made within three minutes of the
    ''' call's creation are kept. DATEDIFF(MINUTE, ...) counts minute boundaries crossed, not
    ''' elapsed time. A call created at 10:00:59 and acknowledged at 10:02:01 counts as 2 and is
    ''' kept. One created at 10:00:00 and acknowledged at 10:03:00 counts as 3 and is dropped.
    ''' </summary>
    Public Function GetCallListByPhone(ByVal sqlCon As IDbConnection, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        Try
            ''选择三分钟内,回执过的数据,为了计费
            Dim strSql As String = "SELECT     taxiCallMsg.*, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiFeiRecord.passengerPayStatus, " & _
                                    "  TaxiFeiRecord.driverPayStatus, TaxiFeiRecord.fei, TaxiFeiRecord.id as feiDbSn " & _
            " FROM         taxiCallMsg INNER JOIN " & _
                              " TaxiCallAckSms ON taxiCallMsg.callID = TaxiCallAckSms.callId AND taxiCallMsg.callPhone = TaxiCallAckSms.callPhone AND  " & _
                              " taxiCallMsg.companyId = TaxiCallAckSms.companyID INNER JOIN " & _
                              " TaxiFeiRecord ON TaxiCallAckSms.ackTid = TaxiFeiRecord.TID AND TaxiCallAckSms.companyID = TaxiFeiRecord.companyId AND  " & _
                              " TaxiCallAckSms.callId = TaxiFeiRecord.callId " & _
            " WHERE     (taxiCallMsg.callPhone = @callPhone) AND (DATEDIFF(MINUTE, taxiCallMsg.createDate, TaxiCallAckSms.createDate) < 3) order by TaxiCallAckSms.createDate desc "

            ' The phone is trimmed before binding so that padded input still matches the stored
            ' values.
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", Trim(callPhone))
                Using reader As IDataReader = cmd.ExecuteReader()
                    ' This list is returned empty when no acknowledged call matches. Nothing is
                    ' returned only when an exception was caught.
                    Dim rt As New List(Of ClassTaxiCallMsg)
                    While reader.Read()
                        ' Rows that GetClassFromReader cannot map come back as Nothing and are
                        ' skipped. The acknowledgement and fee columns are copied onto each mapped
                        ' record afterwards, because the shared mapper reads only taxiCallMsg
                        ' columns.
                        Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            t.ackVno = reader("ackVno") '附加的需要显示的级线路,时间段相同的只有一个,说明一个时间段只有一个
                            t.ackPhone = reader("ackDriverPhone") '司机电话,多次调度员紧急联系司机时候,回执司机不是一个的情况
                            t.fei = reader("fei") '出租车费用
                            ' The two pay-status columns are stored as numbers and converted to
                            ' EnumPayStatus. An exception in any of these assignments leaves the
                            ' loop, so the whole call returns Nothing instead of a partial list.
                            t.driverPayStatus = CType(reader("driverPayStatus"), EnumPayStatus)
                            t.passengerPayStatus = CType(reader("passengerPayStatus"), EnumPayStatus)
                            t.feiDbSn = reader("feiDbSn")
                            rt.Add(t)
                        End If
                    End While
                    '根据时间排序
                    rt.Sort(Function(c1, c2) c2.callDate.CompareTo(c1.callDate))
                    ' The SQL orders rows by acknowledgement time, but the list has just been
                    ' re-sorted by callDate with newest first. The comparator swaps c1 and c2 to
                    ' get descending order, so a call at 10:00 comes before one at 9:00. List.Sort
                    ' is not stable, so entries with equal callDate may appear in any order.
                    Return rt
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetCallListByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for reading the staging table. It returns Nothing on failure.
    ''' </summary>
    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every row of taxiCallMsgTmp with no filter or ordering, through GetClassFromReaderTmp.
    ''' The result is an empty list when the staging table is empty.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiCallMsg)
        Try
            Dim strSql As String
            strSql = "select * from taxiCallMsgTmp"
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "ClassTaxiCallMsgManager_ GetListFromTmp")
                Dim list As New List(Of ClassTaxiCallMsg)
                While reader.Read
                    Dim o As ClassTaxiCallMsg = GetClassFromReaderTmp(reader)
                    ' Staging rows that fail to map are skipped. The other rows are still
                    ' collected.
                    If o IsNot Nothing Then
                        o.oprState = reader("oprState")
                        list.Add(o)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for clearing the staging table. It returns -1 if opening the
    ''' connection or the truncate fails.
    ''' </summary>
    Public Function TruncateTmpTable(ByVal dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return TruncateTmpTable(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ TruncateTmpTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes every staging row at once. GetListFromTmp and GetClassBySnFromTmp find nothing after
    ''' this until rows are written to the staging table again. The value returned is whatever
    ''' SqlExecuteNonQuery reports, or -1 after a logged exception.
    ''' </summary>
    Public Function TruncateTmpTable(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim strSql As String
            strSql = "truncate table taxiCallMsgTmp"
            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ TruncateTmpTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for deleting one record. It returns -1 on failure.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the row whose sn equals t.sn and returns the number of rows removed, which is 0 when
    ''' no row has that sn. If t is Nothing, reading t.sn throws. That exception is logged and the
    ''' method returns -1.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Delete
        Dim n As Integer

        Try
            Dim strSql As String = "delete from taxiCallMsg where sn=" & t.sn
            n = SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Delete")
            ' The jump skips Return n, so a failure gives -1. This keeps an error distinct from
            ' the 0 that a delete matching no row returns.
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

    ''' <summary>
    ''' Implements the interface's integer DeleteByFlag by deleting on callID. The log tag names
    ''' DeleteByCallID, the method it delegates to.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal callID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByCallID(sqlCon, callID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ DeleteByCallID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row with this callID and returns how many were removed. A call id can have
    ''' several rows, each with its own sn, so the count can be greater than 1. It returns -1 after
    ''' a logged failure.
    ''' </summary>
    Public Function DeleteByCallID(ByVal sqlCon As IDbConnection, ByVal callID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).DeleteByFlag
        Dim n As Integer

        Try
            Dim strSql As String = "delete from taxiCallMsg where callID=" & callID
            n = SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ DeleteByCallID")
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

    ''' <summary>
    ''' Implements the interface's integer GetClassByFlag by looking up a call by callID through
    ''' GetClassByCallIDNotUse.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal callID As Integer) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCallIDNotUse(sqlCon, callID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row with the given callID. The query has no ORDER BY, so when several rows
    ''' share a callID, the database decides which one is returned. Use the callID-plus-phone lookup
    ''' or the sn lookups to pin down a single row.
    ''' </summary>
    Public Function GetClassByCallIDNotUse(ByVal sqlCon As IDbConnection, ByVal callID As Integer) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Try
            Dim strSql As String = "select * from taxiCallMsg where callID=" & callID
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "GetClassByCallID")
                While reader.Read()
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the lookup by call id and phone. It returns Nothing on failure
    ''' or when no row matches.
    ''' </summary>
    Public Function GetClassByCallIDCallPhone(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCallIDCallPhone(sqlCon, callID, callPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Narrows the callID lookup to one caller by adding the trimmed phone as a bound parameter.
    ''' The call id is an Integer, so it is written into the SQL text as digits. Only the first
    ''' matching row is returned.
    ''' </summary>
    Public Function GetClassByCallIDCallPhone(ByVal sqlCon As IDbConnection, ByVal callID As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Dim strSql As String = "select * from taxiCallMsg where callID=" & callID & " and callPhone=@callPhone"
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", Trim(callPhone))
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the lookup by sn.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one record by sn, the same key that Delete and the full Update use. The log label
    ''' passed to SqlGetReader is shared with the callID lookup.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Dim strSql As String = "select * from taxiCallMsg where sn=" & sn
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "GetClassByCallID")
                While reader.Read()
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as GetClassBySn, narrowed by phone. It also passes the SQL text back through
    ''' sqlStr.
    ''' </summary>
    Public Function GetClassBySnCallPhone(ByVal dbStr As String, ByVal sn As Integer, ByVal callPhone As String, ByRef sqlStr As String) As ClassTaxiCallMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySnCallPhone(sqlCon, sn, callPhone, sqlStr)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnCallPhone")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySnCallPhone(ByVal sqlCon As IDbConnection, ByVal sn As Integer, ByVal callPhone As String, ByRef sqlStr As String) As ClassTaxiCallMsg
        Try
            Dim strSql As String = "select * from taxiCallMsg where sn=" & sn & " and callPhone=@callPhone"
            sqlStr = strSql
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", Trim(callPhone))
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for reading one staging row by sn.
    ''' </summary>
    Public Function GetClassBySnFromTmp(ByVal dbStr As String, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySnFromTmp(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one staging row by sn with the staging mapper. The result carries oprState but no
    ''' acknowledgement or company fields.
    ''' </summary>
    Public Function GetClassBySnFromTmp(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Dim strSql As String = "select * from taxiCallMsgTmp where sn=" & sn
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "GetClassBySnFromTmp")
                While reader.Read()
                    Return GetClassFromReaderTmp(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload and the next one implement the interface's string-keyed GetClassByFlag. Both
    ''' always return Nothing without touching the database.
    ''' </summary>
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row to a record. It reads columns by name, so the query must
    ''' return every column listed here; the "select *" queries on taxiCallMsg do. The text columns
    ''' are trimmed. isAcked is converted to Voice.EnumTaxiCallAckResult. If any column is missing
    ''' or fails to convert, the error is logged and Nothing is returned, which every list builder
    ''' in this class skips.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassFromReader
        Try
            Return New ClassTaxiCallMsg With _
            { _
                .callContent = Trim(r("callContent")), _
                .callDate = r("callDate"), _
                .callID = r("callID"), _
                .callLat = r("callLat"), _
                .callLng = r("callLng"), _
                .callPhone = Trim(r("callPhone")), _
                .callSrc = r("callSrc"), _
                .callType = r("callType"), _
                .createDate = r("createDate"), _
                .depAddr = Trim(r("depAddr")), _
                .depLat = r("depLat"), _
                .depLng = r("depLng"), _
                .destAddr = Trim(r("destAddr")), _
                .sn = r("sn"), _
                .xiaoFei = r("xiaoFei"), _
                .destLat = r("destLat"), _
                .destLng = r("destLng"), _
                .isAcked = CType(r("isAcked"), Voice.EnumTaxiCallAckResult), _
                .ackDate = r("ackDate"), _
                .companyID = r("companyID") _
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Staging-table mapper. It reads the same call columns as GetClassFromReader plus oprState.
    ''' isAcked, ackDate and companyID are not set here. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As IDataReader) As ClassTaxiCallMsg
        Try
            Return New ClassTaxiCallMsg With _
            { _
                .callContent = Trim(r("callContent")), _
                .callDate = r("callDate"), _
                .callID = r("callID"), _
                .callLat = r("callLat"), _
                .callLng = r("callLng"), _
                .callPhone = Trim(r("callPhone")), _
                .callSrc = r("callSrc"), _
                .callType = r("callType"), _
                .createDate = r("createDate"), _
                .depAddr = Trim(r("depAddr")), _
                .depLat = r("depLat"), _
                .depLng = r("depLng"), _
                .destAddr = Trim(r("destAddr")), _
                .sn = r("sn"), _
                .xiaoFei = r("xiaoFei"), _
                .destLat = r("destLat"), _
                .destLng = r("destLng"), _
                .oprState = r("oprState") _
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Implements the interface's integer GetListByFlag by filtering on callType.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal callType As Integer) As System.Collections.Generic.List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCallType(sqlCon, callType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns every record of one call type, in no set order. The result is an empty list when
    ''' none match and Nothing only after a logged failure. Rows that fail to map are left out.
    ''' </summary>
    Public Function GetListByCallType(ByVal sqlCon As IDbConnection, ByVal callType As Integer) As System.Collections.Generic.List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Try
            Dim strSql As String
            strSql = "select * from taxiCallMsg where callType=" & callType
            Dim list As New List(Of ClassTaxiCallMsg)
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "GetListByCallType")
                While reader.Read()
                    Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                    If t IsNot Nothing Then
                        list.Add(t)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the call-type query limited by creation time.
    ''' </summary>
    Public Function GetListByCallType(ByVal dbStr As String, ByVal callType As Integer, ByVal startTime As Date, ByVal endTime As Date) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCallType(sqlCon, callType, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both ends of the range are inclusive (&gt;= and &lt;=). A row created exactly at startTime
    ''' or at endTime is included. The dates are converted to text by the &amp; operator and quoted
    ''' inside the SQL.
    ''' </summary>
    Public Function GetListByCallType(ByVal sqlCon As IDbConnection, ByVal callType As Integer, ByVal startTime As Date, ByVal endTime As Date) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        Try
            Dim strSql As String = "select * from taxiCallMsg where callType=" & callType & " and createDate>='" & startTime & "' and createDate<='" & endTime & "'"
            Dim list As New List(Of ClassTaxiCallMsg)
            Using reader As IDataReader = SqlGetReader(sqlCon, strSql, "GetListByCallType")
                While reader.Read()
                    Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                    If t IsNot Nothing Then
                        list.Add(t)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the report by call source, time range and company.
    ''' </summary>
    Public Function GetListByCallSrc(ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCallSrc(sqlCon, callSrc, startTime, endTime, companyID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallSrc")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Always filters by creation time (both ends inclusive) and by company. A Nothing companyID is
    ''' bound as an empty string, which matches only rows with an empty company id.
    ''' </summary>
    Public Function GetListByCallSrc(ByVal sqlCon As IDbConnection, ByVal callSrc As EnumAccessDeviceType, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        Try
            Dim strSql As String = "select * from taxiCallMsg where createDate>='" & startTime & "' and createDate<='" & endTime & "' and companyID=@companyID"
            ' The 所有 value adds no source condition, so that company's calls from every source in
            ' the range are returned. Any other value appends an equality test on callsrc.
            Select Case callSrc
                Case EnumAccessDeviceType.所有
                Case Else
                    strSql += " and callsrc=" & callSrc
            End Select

            Dim list As New List(Of ClassTaxiCallMsg)
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@companyID", If(companyID, ""))
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                End Using
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallSrc")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Implements the interface's string GetListByFlag as a search by caller phone.
    ''' </summary>
    Public Function GetListByCallPhone(ByVal dbStr As String, ByVal callPhone As String) As System.Collections.Generic.List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCallPhone(sqlCon, callPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every record for the trimmed phone, with no time limit and no ordering. The result
    ''' is an empty list when the phone has no calls.
    ''' </summary>
    Public Function GetListByCallPhone(ByVal sqlCon As IDbConnection, ByVal callPhone As String) As System.Collections.Generic.List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Try
            Dim strSql As String = "select * from taxiCallMsg where callPhone=@callPhone"
            Dim list As New List(Of ClassTaxiCallMsg)
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", Trim(callPhone))
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                End Using
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the phone query limited by time range.
    ''' </summary>
    Public Function GetListByCallPhone(ByVal dbStr As String, ByVal callPhone As String, ByVal startTime As Date, ByVal endTime As Date) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCallPhone(sqlCon, callPhone, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 按时间顺序排列
    ''' </summary>
    Public Function GetListByCallPhone(ByVal sqlCon As IDbConnection, ByVal callPhone As String, ByVal startTime As Date, ByVal endTime As Date) As System.Collections.Generic.List(Of ClassTaxiCallMsg)
        ' Filters by phone and an inclusive createDate range and orders the rows newest first.
        ' Unlike the unbounded overload, a Nothing phone is bound as an empty string and the phone
        ' is not trimmed.
        Try
            Dim strSql As String = "select * from taxiCallMsg where callPhone=@callPhone and createDate>='" & startTime & "' and createDate<='" & endTime & "' order by createDate desc"
            Dim list As New List(Of ClassTaxiCallMsg)
            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@callPhone", If(callPhone, ""))
                Using reader As IDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim t As ClassTaxiCallMsg = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                End Using
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return [Insert](sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts through the taxiCallMsgInsert stored procedure. Because it creates a SqlCommand and
    ''' assigns sqlCon to it, the connection must be a SqlConnection; any other IDbConnection fails
    ''' the assignment and the method returns -1. sn, isAcked, ackDate and companyID are not passed
    ''' to the procedure.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Insert
        Try
            Using sqlComm As New SqlCommand()
                sqlComm.CommandText = "taxiCallMsgInsert"
                sqlComm.Connection = sqlCon
                ' CommandType.StoredProcedure makes CommandText a procedure name, and the
                ' parameters bind by name to the procedure's arguments.
                sqlComm.CommandType = CommandType.StoredProcedure
                With sqlComm
                    AddIdbSQLParameter("@depAddr", Trim(t.depAddr), sqlComm)
                    AddIdbSQLParameter("@depLng", t.depLng, sqlComm)
                    AddIdbSQLParameter("@depLat", t.depLat, sqlComm)
                    AddIdbSQLParameter("@destAddr", Trim(t.destAddr), sqlComm)
                    AddIdbSQLParameter("@callPhone", Trim(t.callPhone), sqlComm)
                    AddIdbSQLParameter("@callContent", Trim(t.callContent), sqlComm)
                    AddIdbSQLParameter("@callType", t.callType, sqlComm)
                    AddIdbSQLParameter("@callDate", t.callDate, sqlComm)
                    AddIdbSQLParameter("@createDate", t.createDate, sqlComm)
                    AddIdbSQLParameter("@callSrc", t.callSrc, sqlComm)
                    AddIdbSQLParameter("@callLng", t.callLng, sqlComm)
                    AddIdbSQLParameter("@callLat", t.callLat, sqlComm)
                    AddIdbSQLParameter("@xiaoFei", t.xiaoFei, sqlComm)
                    AddIdbSQLParameter("@callID", t.callID, sqlComm)
                    AddIdbSQLParameter("@destLat", t.destLat, sqlComm)
                    AddIdbSQLParameter("@destLng", t.destLng, sqlComm)

                    ' With direction ReturnValue, this parameter receives the procedure's RETURN
                    ' value whatever its name is. It can be read only after ExecuteNonQuery has
                    ' run. That value becomes the method's result, and -1 is used only for caught
                    ' exceptions.
                    .Parameters.Add("@output", SqlDbType.Int)
                    .Parameters("@output").Direction = ParameterDirection.ReturnValue
                    sqlComm.ExecuteNonQuery()
                    Return .Parameters("@output").Value
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the full record update.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites the descriptive fields of the row whose sn equals t.sn and returns the number of
    ''' rows changed, which is 0 when that sn does not exist. callID, isAcked, ackDate and companyID
    ''' are left unchanged. A Nothing t throws inside the Try and gives -1.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Update
        Dim n As Integer
        Try
            With t
                ' The coordinates, fee and dates are passed as parameters, so the current culture
                ' does not change how they reach the server.
                Dim strSql As String = "UPDATE    taxiCallMsg  SET depAddr =@depAddr, depLng =@depLng, depLat =@depLat, destAddr =@destAddr, " & _
                "callPhone =@callPhone, callContent =@callContent, callType =" & CType(.callType, Integer) & ", callDate =@callDate, createDate =@createDate, " & _
                "callSrc =" & CType(.callSrc, Integer) & ", callLng =@callLng, callLat =@callLat, xiaoFei =@xiaoFei, destLat=@destLat, destLng=@destLng where  sn=" & t.sn

                ' The text fields, coordinates, fee and dates go through parameters. The values must
                ' stay in the same order as their names.
                Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@depAddr", Trim(.depAddr), "@destAddr", Trim(.destAddr), "@callPhone", Trim(.callPhone), "@callContent", Trim(.callContent), _
                    "@depLng", .depLng, "@depLat", .depLat, "@callDate", .callDate, "@createDate", .createDate, _
                    "@callLng", .callLng, "@callLat", .callLat, "@xiaoFei", .xiaoFei, "@destLat", .destLat, "@destLng", .destLng)
                    ' Every placeholder in strSql has a matching pair in the list above. callType
                    ' and callSrc need no pair because they are written into the text as integers.
                    n = cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

    ''' <param name="sn">指定修改的地址,避免多个地址</param>
    Public Function Update(ByVal dbStr As String, ByVal callID As Integer, ByVal sn As Integer, ByVal depAddr As String) As Integer
        ' Opens a connection for the sn-targeted update that re-links a record to a call id and
        ' replaces its departure address.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, callID, sn, depAddr)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets callID and the trimmed departure address on the single row chosen by sn. It also resets
    ''' createDate to the local time at the moment of the update. The invariant "yyyy-MM-dd
    ''' HH:mm:ss" pattern uses a 24-hour clock, so 2:05 pm is written as 14:05:00 whatever the
    ''' current culture. After this update, the three-minute window in GetCallListByPhone and the
    ''' time-range queries measure from the new createDate.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal callID As Integer, ByVal sn As Integer, ByVal depAddr As String) As Integer
        Dim n As Integer
        Try
            Dim strSql As String = "UPDATE    taxiCallMsg  SET callID=" & callID & ",depAddr=@depAddr,createDate='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' where  sn=" & sn

            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@depAddr", Trim(depAddr))
                n = cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

    ''' <summary>
    ''' 设置响应结果
    ''' </summary>
    ''' <param name="companyId">一般是出租车</param>
    Public Function Update(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String) As Integer
        ' Connection-string wrapper for recording an acknowledgement result on a call identified
        ' by call id and phone.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, callID, callPhone, isAcked, ackDate, companyId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, ByVal callID As Integer, ByVal callPhone As String, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String) As Integer
        Dim n As Integer
        Try
            ' Sets the acknowledgement result, its time and the company on every row matching both
            ' callID and phone, so more than one row can change. The result is the number of rows
            ' changed. Nothing values for companyId or callPhone are bound as empty strings.
            ' isAcked and ackDate are written into the text, with the date quoted.
            Dim strSql As String = "UPDATE    taxiCallMsg  SET " & _
                     " isAcked=" & isAcked & ",ackDate='" & ackDate & "',companyId=@companyId where  callID=" & callID & " and callPhone=@callPhone"

            Using cmd As IDbCommand = GetParamCommand(sqlCon, strSql, "@companyId", If(companyId, ""), "@callPhone", If(callPhone, ""))
                n = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for recording an acknowledgement on one row chosen by sn.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal sn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, isAcked, ackDate, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal sn As Integer) As Integer
        Dim n As Integer
        Try
            ' Updates only isAcked and ackDate on the row with this sn. It leaves companyId alone,
            ' unlike the call-id-and-phone overload. The SQL has no parameters, so it runs through
            ' SqlExecuteNonQuery.
            Dim strSql As String = "UPDATE    taxiCallMsg  SET " & _
                     " isAcked=" & isAcked & ",ackDate='" & ackDate & "' where  sn=" & sn

            n = SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
            ' As in the other writes, the jump returns -1 after a logged failure so that it is
            ' never confused with 0 rows updated.
            GoTo err
        End Try

        Return n
err:
        Return -1
    End Function

End Class
