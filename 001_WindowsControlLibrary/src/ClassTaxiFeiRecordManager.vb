' Reads taxi fee records from the TaxiFeiRecord table, inserts new ones, and moves their driver
' and passenger pay status forward, all through SQL text run by SqlGetReader and
' SqlExecuteNonQuery. Most operations come in pairs. The overload that takes a connection string
' opens a connection, delegates to the overload that takes an already open IDbConnection, and
' disposes the connection afterwards. Each result row becomes a ClassTaxiFeiRecord through
' GetClassFromReader, and list queries join _Grouping and Vehicle to filter by center and to add
' the vehicle number. Every exception is written with WriteException and swallowed, so callers see
' Nothing or -1 instead.
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog
''' <summary>
''' Several interface members are implemented more than once, by a string-connection form and an
''' open-connection form. The open-connection forms are the ones that build and run SQL, so a caller
''' that already holds an open connection can chain several calls on it.
''' </summary>
Public Class ClassTaxiFeiRecordManager
    Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord)
#Region "非用接口"
    '非用接口
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Delete
    End Function
    ''' <summary>
    ''' Takes an IDbConnection in place of a connection string, matching the open-connection half of
    ''' the paired interface members.
    ''' </summary>
    Function DeleteNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Delete

    End Function

    '非用接口
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).DeleteByFlag
    End Function
    ''' <summary>
    ''' Takes an open connection, like the other paired forms, and is the connection-based
    ''' counterpart of the flag delete above.
    ''' </summary>
    Function DeleteByFlagNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).DeleteByFlag

    End Function
    '非用接口
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal id As Integer) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
        ' The id is passed straight on as the row ID. Failures are logged under the GetClassByID
        ' tag, the same one the open-connection lookup uses.
        Try
            ' The connection is disposed when Using ends, including on the early Return on the
            ' next lines.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Returns whatever the open-connection lookup returns, so a missing row gives
                ' Nothing here as well.
                Return GetClassByID(sqlCon, id)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByID")
        End Try
        ' Reached only after an exception, because the Using block always returns.
        Return Nothing

    End Function
    ''' <summary>
    ''' Takes the flag as a String rather than an Integer and returns Nothing without querying.
    ''' </summary>
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Treats flag as the row ID. Because it is an Integer, it is concatenated into the SQL as
    ''' plain digits with no quoting. The batch pay-status updates call this for each row ID they
    ''' receive.
    ''' </summary>
    Public Function GetClassByID(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag

        Try
            ' Selects from TaxiFeiRecord alone, so no vehicleno column is in the result.
            Dim sql As String = "select * from taxifeirecord where ID=" & flag

            ' The open-connection form expects sqlCon to be open already. The reader is disposed
            ' when the Return inside the loop leaves the Using block.
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetClassByID")
                ' Only the first row is used, because the loop returns on its first pass. With no
                ' rows, the loop body never runs and the method falls through to return Nothing.
                While r.Read
                    ' isContainsVno is False because this query has no vehicleno column to read.
                    Return GetClassFromReader(r, False)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByID")
        End Try
        ' Nothing means either that no row matched or that an exception was logged, and callers
        ' cannot tell the two apart.
        Return Nothing
    End Function
    '非用接口
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
        ' Returns Nothing without querying.
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the two-argument overload, this form always reads vehicleno, so it only suits readers
    ''' from the joined queries that select vehicle.vehicleno.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassFromReader
        '此方法在日后的添加及删除中应该保持正确
        Try
            ' Each column is converted with CStr, CDec, CDbl, CInt, CDate or CByte. A DBNull value
            ' or a missing column makes the conversion or the lookup throw, and the whole row then
            ' becomes Nothing. companyId and operateUser are trimmed, while the other strings are
            ' kept as stored.
            Dim _t As New ClassTaxiFeiRecord With {
            .companyId = Trim(CStr(r("companyId"))),
            .fei = CDec(r("fei")),
            .feiType = CType(CByte(r("feiType")), EnumTaxiFeiType),
            .operateUser = Trim(CStr(r("operateUser"))),
            .oprDate = CDate(r("oprDate")),
            .oprIp = CStr(r("oprIp")),
            .tid = CStr(r("tid")),
            .yuE = CDbl(r("yuE")),
            .vno = CStr(r("vehicleno")),
            .addr = CStr(r("addr")),
            .callID = CInt(r("callID")),
            .driverPayStatus = CType(CByte(r("driverPayStatus")), EnumPayStatus),
            .passengerPayStatus = CType(CByte(r("passengerPayStatus")), EnumPayStatus),
            .id = CInt(r("id"))
            }
            ' ackCount and callPhone are not set here, so they keep the ClassTaxiFeiRecord
            ' defaults.
            Return _t

        Catch ex As Exception
            ' Swallowing the exception lets list builders skip a bad row instead of aborting the
            ' whole list.
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The flag exists because the single-table queries select no vehicleno column, while the
    ''' joined queries add vehicle.vehicleno. Pass True only for readers that carry that column.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader, ByVal isContainsVno As Boolean) As ClassTaxiFeiRecord
        '此方法在日后的添加及删除中应该保持正确
        Try

            ' Only the columns common to both query shapes are set in the initializer. vno is set
            ' conditionally below, and the remaining fields follow.
            Dim _t As New ClassTaxiFeiRecord With {
                .companyId = Trim(CStr(r("companyId"))),
                .fei = CDec(r("fei")),
                .feiType = CType(CByte(r("feiType")), EnumTaxiFeiType),
                .operateUser = Trim(CStr(r("operateUser"))),
                .oprDate = CDate(r("oprDate")),
                .oprIp = CStr(r("oprIp")),
                .tid = CStr(r("tid")),
                .yuE = CDbl(r("yuE"))
            }
            ' When the flag is False, vno keeps its default instead of throwing on the missing
            ' column.
            If isContainsVno Then
                _t.vno = CStr(r("vehicleno"))
            End If
            ' These columns are read for both query shapes, so they must exist in TaxiFeiRecord
            ' itself.
            _t.addr = CStr(r("addr"))
            _t.callID = CInt(r("callID"))
            _t.driverPayStatus = CType(CByte(r("driverPayStatus")), EnumPayStatus)
            _t.passengerPayStatus = CType(CByte(r("passengerPayStatus")), EnumPayStatus)
            ' id is what the pay-status updates later use in their WHERE id = clause.
            _t.id = CInt(r("id"))
            Return _t

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetClassFromReader")
        End Try
        ' Nothing marks a row that failed to convert. Every caller checks for it before using the
        ' result.
        Return Nothing
    End Function
    '获得队所有支付信息

    Public Function GetListByCentersnDateType(ByVal dbStr As String, centersn As Integer, startTime As Date, endTime As Date, ft As EnumTaxiFeiType, tidList As String) As List(Of ClassTaxiFeiRecord)
        ' The result is Nothing only if opening the connection or the query fails.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersnDateType(sqlCon, centersn, startTime, endTime, ft, tidList)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersnDateType")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersnDateType(sqlCon As IDbConnection, centersn As Integer, startTime As Date, endTime As Date, ft As EnumTaxiFeiType, tidList As String) As List(Of ClassTaxiFeiRecord)
        Try

            ' The two inner joins keep only fee records whose TID matches a vehicle's TerminalID,
            ' and only vehicles in a group of the given center. The date range includes both
            ' endpoints.
            Dim sql As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN " &
                    " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " &
                    " TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " &
                    " WHERE     (_Grouping.CenterSN = " & centersn & ") and (oprDate>='" & startTime & "' and oprDate<='" & endTime & "')"
            ' The enum's numeric value is appended to the SQL, not its name.
            Dim feiTypeByte As Byte = ft
            Select Case ft
                ' 充值, 扣费 and 在线评价 each filter on that one type. 所有, and any value above
                ' 在线评价, adds no type filter, so every type in the period is returned.
                Case EnumTaxiFeiType.充值, EnumTaxiFeiType.扣费, EnumTaxiFeiType.在线评价
                    sql = sql & " and TaxiFeiRecord.feiType=" & feiTypeByte
                Case EnumTaxiFeiType.所有

            End Select

            ' tidList must not be Nothing, because Length would throw here and the method would
            ' return Nothing. An empty string means no terminal filter.
            If tidList.Length > 0 Then
                Dim tidStr As String = ""
                Dim tids() As String = tidList.Split(",")
                For Each tid As String In tids
                    ' Each id is trimmed and has its single quotes doubled, so a value a'b becomes
                    ' 'a''b' in the literal.
                    tidStr += " or Vehicle.TerminalID='" & Replace(Trim(tid), "'", "''") & "'"
                Next
                If tidStr.Length > 0 Then
                    ' Mid from position 4 drops the leading " or" from the first clause. For
                    ' example, tidList "A, B" builds " or Vehicle.TerminalID='A' or
                    ' Vehicle.TerminalID='B'", which becomes " Vehicle.TerminalID='A' or
                    ' Vehicle.TerminalID='B'" and is wrapped in parentheses so the ORs stay inside
                    ' the AND.
                    tidStr = Mid(tidStr, 4)
                    sql = sql & " and (" & tidStr & ")"
                End If
            End If


            ' An empty list means the query ran but found no rows, while Nothing from the Catch
            ' means it failed.
            Dim lst As New List(Of ClassTaxiFeiRecord)
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetListByCentersnDateType")
                While r.Read
                    ' True because this query selects vehicle.vehicleno. Rows that fail to convert
                    ' are skipped.
                    Dim _t As ClassTaxiFeiRecord = GetClassFromReader(r, True)
                    If _t IsNot Nothing Then
                        lst.Add(_t)
                    End If

                End While
            End Using
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersnDateType")
        End Try
        Return Nothing



    End Function
    ''' <summary>
    ''' 获得每个车辆完成工单的次数
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centersn"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <returns></returns>
    Public Function GetCallTotalByCentersnDateType(dbStr As String, centersn As Integer, startTime As Date, endTime As Date) As List(Of ClassTaxiFeiRecord)
        ' The connection is opened here and handed to the open-connection overload, which does the
        ' counting.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetCallTotalByCentersnDateType(sqlCon, centersn, startTime, endTime)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetCallTotalByCentersnDateType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获得每个车辆完成工单的次数
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <returns></returns>
    Public Function GetCallTotalByCentersnDateType(sqlCon As IDbConnection, centersn As Integer, startTime As Date, endTime As Date) As List(Of ClassTaxiFeiRecord)
        Try

            ' Uses the same center and date join as GetListByCentersnDateType.
            Dim sql As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN " &
                    " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " &
                    " TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " &
                    " WHERE     (_Grouping.CenterSN = " & centersn & ") and (oprDate>='" & startTime & "' and oprDate<='" & endTime & "')"
            ' The count is fixed to one fee type, so only 在线评价 records are counted.
            Dim feiTypeByte As Byte = EnumTaxiFeiType.在线评价
            sql = sql & " and TaxiFeiRecord.feiType=" & feiTypeByte

            Dim lst As New List(Of ClassTaxiFeiRecord)
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetCallTotalByCentersnDateType")
                While r.Read
                    Dim _t As ClassTaxiFeiRecord = GetClassFromReader(r, True)
                    If _t IsNot Nothing Then
                        lst.Add(_t)
                    End If

                End While
            End Using
            '选择每个车辆的单号次数
            Dim sLst As New List(Of ClassTaxiFeiRecord)
            If lst.Count > 0 Then
                ' Each distinct terminal is handled once, in the order its first record was read.
                For Each tid As String In lst.Select(Function(ctfr) ctfr.tid).Distinct.ToList
                    ' GetClassFromReader never sets ackCount, so every record has the same sort
                    ' key. Because LINQ ordering is stable, tSelects(0) is that terminal's first
                    ' row as the reader returned it. For example, three rows for T1 and one for T2
                    ' give two results: T1 with ackCount 3 and T2 with ackCount 1.
                    Dim tSelects As List(Of ClassTaxiFeiRecord) = lst.Select(Function(ctfr) ctfr).Where(Function(ctfr) ctfr.tid = tid).OrderByDescending(Function(ctfr) ctfr.ackCount).ToList
                    If tSelects IsNot Nothing Then
                        If tSelects.Count > 1 Then
                            ' The count for a terminal is the number of its records, one for each
                            ' completed order. The result is written into the first record, and
                            ' that record is returned.
                            Dim number As Integer = tSelects.Count
                            '记录条数即完成工单次数
                            tSelects(0).ackCount = number
                            sLst.Add(tSelects(0))
                        Else
                            ' Reached with exactly one record, because each tid came from lst and
                            ' so matches at least one entry.
                            tSelects(0).ackCount = 1
                            sLst.Add(tSelects(0))
                        End If
                    Else
                        Dim _tf As New ClassTaxiFeiRecord With {.tid = tid,
                         .ackCount = 0}
                        sLst.Add(_tf)
                    End If

                Next
                ' Returns one record per terminal rather than the raw rows.
                Return sLst
            End If

            ' Reached only when lst is empty, so the caller gets an empty list rather than
            ' Nothing.
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetCallTotalByCentersnDateType")
        End Try
        Return Nothing
    End Function

#End Region
    '获得队所有支付信息
    Public Function GetListByFlag(ByVal dbStr As String, centersn As Integer) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Tags its log entries with GetListByCentersn, the name of the method it delegates
                ' to.
                Return GetListByCentersn(sqlCon, centersn)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    '获得队所有支付信息
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag

        Try

            ' This has no date or type filter, so it returns every fee record of every vehicle
            ' grouped under the center.
            Dim sql As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN " &
                    " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " &
                    " TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " &
                    " WHERE     (_Grouping.CenterSN = " & centersn & ") "
            Dim lst As New List(Of ClassTaxiFeiRecord)
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetListByCentersn")
                While r.Read
                    ' True because vehicle.vehicleno is selected.
                    Dim _t As ClassTaxiFeiRecord = GetClassFromReader(r, True)
                    If _t IsNot Nothing Then
                        lst.Add(_t)
                    End If

                End While
            End Using
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersn")
        End Try
        Return Nothing



    End Function

    '获得用户所有支付信息
    Public Function GetListByUserName(ByVal dbStr As String, userName As String) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserName(sqlCon, userName)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function
    '获得用户所有支付信息
    Public Function GetListByUserName(sqlCon As IDbConnection, userName As String) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
        Try
            ' The center comes from the UserInfo row whose UserName matches, so the result is
            ' every center record reachable from that user. The name has its single quotes doubled
            ' before it is inserted into the literal.
            Dim sql As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN " &
                    " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " &
                    " TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID INNER JOIN " &
                    " UserInfo ON _Grouping.CenterSN = UserInfo.Centersn " &
                    " WHERE     (UserInfo.UserName = '" & Replace(userName, "'", "''") & "')"
            Dim lst As New List(Of ClassTaxiFeiRecord)
            ' The reader is tagged GetListByCentersn, which is the label that will appear in
            ' SqlGetReader's logs.
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetListByCentersn")
                While r.Read
                    Dim _t As ClassTaxiFeiRecord = GetClassFromReader(r, True)
                    If _t IsNot Nothing Then
                        lst.Add(_t)
                    End If

                End While
            End Using
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the value from the open-connection Insert, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ Insert")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' The ID and both pay-status columns are not inserted, so their values are left to the table's
    ''' defaults.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Insert
        Try
            With t
                ' oprDate is taken from the current clock, not from t.oprDate, and is written in
                ' the invariant "yyyy-MM-dd HH:mm:ss" form. The string fields have their single
                ' quotes doubled. The numeric fields yuE, fei and callID and the feiType byte are
                ' appended unquoted.
                Dim sql As String = "INSERT INTO TaxiFeiRecord " _
                                    & " (TID, companyId, yuE, operateUser, oprDate, oprIp, fei, feiType, addr, callID, callPhone) " _
                                    & " VALUES     ('" & Replace(Trim(.tid), "'", "''") & "','" & Replace(Trim(.companyId), "'", "''") & "'," & .yuE & _
                                     ",'" & Replace(.operateUser, "'", "''") & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Replace(Trim(.oprIp), "'", "''") & "'," & _
                                     .fei & "," & CByte(.feiType) & ",'" & Replace(.addr, "'", "''") & "'," & .callID & ",'" & Replace(t.callPhone, "'", "''") & "')"

                ' Returns SqlExecuteNonQuery's result as is. -1 below marks a caught exception.
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ Insert")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The logging tag GetClassByID1 tells this four-key lookup apart from the ID lookup.
    ''' </summary>
    Public Function GetClassByID(dbStr As String, companyID As String, callID As Integer, callPhone As String, tid As String) As ClassTaxiFeiRecord
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByID(sqlCon, companyID, callID, callPhone, tid)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByID1")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByID(sqlCon As IDbConnection, companyID As String, callID As Integer, callPhone As String, tid As String) As ClassTaxiFeiRecord

        Try

            ' A record is identified by four keys together: terminal, company, call ID and call
            ' phone. Each string key has its single quotes doubled.
            Dim sql As String = " SELECT * FROM TaxiFeiRecord " _
                                & " WHERE    (TID = '" & Replace(tid, "'", "''") & "') AND (companyId = '" & Replace(companyID, "'", "''") & "') AND (callId = " & callID & ") AND (callPhone = '" & Replace(callPhone, "'", "''") & "')"
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetClassByID1")
                While r.Read
                    ' The first match is used even if several rows share these four keys.
                    ' isContainsVno is False because only TaxiFeiRecord is selected.
                    Return GetClassFromReader(r, False)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByID1")
        End Try
        Return Nothing
    End Function
    Public Function UpdatePassengerPayStatus(dbStr As String, companyID As String, callID As Integer, callPhone As String, pstatus As EnumPayStatus, tid As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdatePassengerPayStatus(sqlCon, companyID, callID, callPhone, pstatus, tid)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdatePassengerPayStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is re-read first, so the status check uses the stored value. The lookup's reader is
    ''' closed before the UPDATE runs on the same connection.
    ''' </summary>
    Public Function UpdatePassengerPayStatus(sqlCon As IDbConnection, companyID As String, callID As Integer, callPhone As String, pstatus As EnumPayStatus, tid As String) As Integer
        Try
            Dim t As ClassTaxiFeiRecord = GetClassByID(sqlCon, companyID, callID, callPhone, tid)
            ' The only transition allowed is from status 0 to 已结款. A missing record, a status that
            ' is already set, or any other pstatus skips the write and returns -1.
            If t IsNot Nothing AndAlso CByte(t.passengerPayStatus) = 0 AndAlso pstatus = EnumPayStatus.已结款 Then
                Dim sql As String = "UPDATE    TaxiFeiRecord " _
                                    & " SET   passengerPayStatus =  " & CByte(pstatus) & _
                                    " WHERE    id = " & t.id

                ' The update targets the row by the id read from it, not by the four keys again.
                Return SqlExecuteNonQuery(sqlCon, sql)
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdatePassengerPayStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Passes the list of row IDs to the open-connection overload on one connection.
    ''' </summary>
    Public Function UpdatePassengerPayStatus(dbStr As String, dbSnList As List(Of Integer), pstatus As EnumPayStatus) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdatePassengerPayStatus(sqlCon, dbSnList, pstatus)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdatePassengerPayStatus")
        End Try
        Return -1
    End Function


    Public Function UpdatePassengerPayStatus(sqlCon As IDbConnection, dbSnList As List(Of Integer), pstatus As EnumPayStatus) As Integer
        Try
            Dim uCount As Integer = 0
            ' Each ID is checked and updated on its own. An ID that is missing or already paid is
            ' skipped without stopping the loop.
            For Each sn As Integer In dbSnList
                Dim t As ClassTaxiFeiRecord = GetClassByID(sqlCon, sn)
                If t IsNot Nothing AndAlso CByte(t.passengerPayStatus) = 0 AndAlso pstatus = EnumPayStatus.已结款 Then
                    Dim sql As String = "UPDATE    TaxiFeiRecord " _
                                        & " SET   passengerPayStatus =  " & CByte(pstatus) & _
                                        " WHERE    id =" & t.id

                    uCount += SqlExecuteNonQuery(sqlCon, sql)
                End If
            Next
            ' Zero updates, including an empty list, return -1, the same value as an exception.
            If uCount > 0 Then
                Return uCount
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdatePassengerPayStatus")
        End Try
        Return -1
    End Function

    Public Function UpdateDriverPayStatus(dbStr As String, companyID As String, callID As Integer, callPhone As String, pstatus As EnumPayStatus, tid As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriverPayStatus(sqlCon, companyID, callID, callPhone, pstatus, tid)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateDriverPayStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Like the passenger update, this re-reads the row by its four keys before deciding whether to
    ''' write.
    ''' </summary>
    Public Function UpdateDriverPayStatus(sqlCon As IDbConnection, companyID As String, callID As Integer, callPhone As String, pstatus As EnumPayStatus, tid As String) As Integer
        Try
            Dim t As ClassTaxiFeiRecord = GetClassByID(sqlCon, companyID, callID, callPhone, tid)
            ' The driver status may only advance one step at a time. For example, stored 1 with
            ' pstatus 2 writes 2, but stored 0 with pstatus 2 does not. CByte(pstatus) - 1 is
            ' computed as an Integer, so pstatus 0 gives -1 rather than overflowing, and pstatus 0
            ' never writes.
            If t IsNot Nothing AndAlso CByte(t.driverPayStatus) = CByte(pstatus) - 1 AndAlso CByte(pstatus) <> 0 Then
                Dim sql As String = "UPDATE    TaxiFeiRecord " _
                                    & " SET   driverPayStatus =  " & CByte(pstatus) & _
                                    " WHERE    id=" & t.id

                ' A status that is not exactly one step ahead falls through to return -1 without
                ' writing.
                Return SqlExecuteNonQuery(sqlCon, sql)
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateDriverPayStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Passes the list to the open-connection overload, so every row is checked and updated on one
    ''' connection.
    ''' </summary>
    Public Function UpdateDriverPayStatus(dbStr As String, dbSnList As List(Of Integer), pstatus As EnumPayStatus) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDriverPayStatus(sqlCon, dbSnList, pstatus)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateDriverPayStatus")
        End Try
        Return -1
    End Function

    Public Function UpdateDriverPayStatus(sqlCon As IDbConnection, dbSnList As List(Of Integer), pstatus As EnumPayStatus) As Integer
        Try
            ' An empty list returns -1 before any query runs.
            If dbSnList.Count = 0 Then
                Return -1
            End If
            Dim uCount As Integer = 0

            ' Each ID is re-read by GetClassByID before its update, and that reader is closed
            ' before the UPDATE runs.
            For Each sn As Integer In dbSnList
                Dim t As ClassTaxiFeiRecord = GetClassByID(sqlCon, sn)
                ' The one-step rule is the same as in the single-record form, checked here before
                ' the comparison.
                If t IsNot Nothing AndAlso CByte(pstatus) <> 0 AndAlso CByte(t.driverPayStatus) = CByte(pstatus) - 1 Then
                    Dim sql As String = "UPDATE    TaxiFeiRecord " _
                                        & " SET   driverPayStatus =  " & CByte(pstatus) & _
                                        " WHERE    id =" & sn

                    Dim count As Integer = SqlExecuteNonQuery(sqlCon, sql)
                    uCount += count
                End If
            Next
            ' Unlike the passenger batch, this returns the count even when it is 0, so 0 means
            ' nothing qualified and -1 means an empty list or an exception.
            Return uCount
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateDriverPayStatus")
        End Try
        Return -1
    End Function

#Region "非用接口"
    '非用接口
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Update
    End Function
    ''' <summary>
    ''' Takes an open connection, matching the other connection-based interface forms.
    ''' </summary>
    Function UpdateNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Update

    End Function
#End Region

End Class
