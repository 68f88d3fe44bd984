' Reads and writes taxi voice-call message rows in the TaxiVoiceCallMsg table and its staging copy
' TaxiVoiceCallMsgTmp. Each operation comes as a pair of overloads. One overload takes a
' connection string, opens a connection that it disposes, and passes it to the other overload. The
' other overload runs on an open connection the caller supplies, so several calls can share one
' connection. Every row read is mapped by GetFromReader, whose flag picks the staging or
' main-table columns. Errors are logged through WriteException instead of being thrown: counting
' methods return -1 and list methods return Nothing.
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleConfig
Public Class ClassTaxiVoiceCallMsgManager

#Region "数据库相关"
    ''' <summary>
    ''' Returns the connection overload's result, or -1 if opening the connection throws.
    ''' </summary>
    Public Function TruncateTableTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return TruncateTableTmp(sqlcon)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_TruncateTableTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Empties the staging table. The return value is whatever SqlExecuteNonQuery reports, and -1
    ''' marks a failure that was logged.
    ''' </summary>
    Public Function TruncateTableTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim sqlstr As String = "truncate table TaxiVoiceCallMsgTmp"
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_TruncateTableTmp")
        End Try
        Return -1
    End Function

    Public Function GetTmpList(ByVal dbStr As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetTmpList(sqlcon)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetTmpList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every staging row with isTmp True, so oprState is filled and isAcked/ackDate are not.
    ''' Rows that GetFromReader cannot map come back as Nothing and are left out, so the list can be
    ''' shorter than the table. An empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetTmpList(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Dim sqlstr As String = "select * from TaxiVoiceCallMsgTmp "
            Using sdr As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassTaxiVoiceCallMsgManager_GetTmpList")
                Dim tlist As New List(Of ClassTaxiVoiceCallMsg)
                While sdr.Read
                    Dim t As ClassTaxiVoiceCallMsg = GetFromReader(sdr, True)
                    If t IsNot Nothing Then
                        tlist.Add(t)
                    End If
                End While
                Return tlist
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetTmpList")
        End Try
        Return Nothing
    End Function

    Public Function GetListNoACKByCompanyIDDate(ByVal dbStr As String, ByVal companyID As String, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListNoACKByCompanyIDDate(sqlcon, companyID, startTime, endTime, callPhone)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListNoACKByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both date bounds are inclusive: a row whose callDate equals startTime or endTime is
    ''' returned.
    ''' </summary>
    Public Function GetListNoACKByCompanyIDDate(ByVal sqlCon As IDbConnection, ByVal companyID As String, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                Dim sqlstr As String = "select * from TaxiVoiceCallMsg where companyID=@companyID and callDate>=@startTime and callDate<=@endTime "
                AddIdbSQLParameter("@companyID", companyID, cmd)
                AddIdbSQLParameter("@startTime", startTime, cmd)
                AddIdbSQLParameter("@endTime", endTime, cmd)
                ' callPhone must not be Nothing, because Length is read directly; Nothing throws,
                ' is logged, and the method returns Nothing. With a phone, every call from that
                ' number in the range is returned whatever its ack state. With an empty string,
                ' only rows whose isAcked is neither 1 nor 5 are returned.
                If callPhone.Length > 0 Then
                    sqlstr += " and callPhone=@callPhone"
                    AddIdbSQLParameter("@callPhone", callPhone, cmd)
                Else
                    ' The two byte values are joined into the text as plain numbers, so the clause
                    ' reads " and isAcked<>1 and isAcked<>5".
                    sqlstr += " and isAcked<>" & CByte(1) & " and isAcked<>" & CByte(5)
                End If
                ' The text is assigned only after the branch, because the branch decides its tail.
                ' The parameters were already attached to cmd and do not depend on this order.
                cmd.CommandText = sqlstr
                Using sdr As IDataReader = cmd.ExecuteReader()
                    Dim tlist As New List(Of ClassTaxiVoiceCallMsg)
                    While sdr.Read
                        ' False selects the main-table columns isAcked and ackDate.
                        Dim t As ClassTaxiVoiceCallMsg = GetFromReader(sdr, False)
                        If t IsNot Nothing Then
                            tlist.Add(t)
                        End If
                    End While
                    Return tlist
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListNoACKByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCompanyIDDate(ByVal dbStr As String, ByVal companyID As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByCompanyIDDate(sqlcon, companyID, startTime, endTime)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same inclusive date range as GetListNoACKByCompanyIDDate, but with no filter on ack state or
    ''' phone.
    ''' </summary>
    Public Function GetListByCompanyIDDate(ByVal sqlCon As IDbConnection, ByVal companyID As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from TaxiVoiceCallMsg where companyID=@companyID and callDate>=@startTime and callDate<=@endTime"
                AddIdbSQLParameter("@companyID", companyID, cmd)
                AddIdbSQLParameter("@startTime", startTime, cmd)
                AddIdbSQLParameter("@endTime", endTime, cmd)
                Using sdr As IDataReader = cmd.ExecuteReader()
                    Dim tlist As New List(Of ClassTaxiVoiceCallMsg)
                    While sdr.Read
                        Dim t As ClassTaxiVoiceCallMsg = GetFromReader(sdr, False)
                        If t IsNot Nothing Then
                            tlist.Add(t)
                        End If
                    End While
                    Return tlist
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCompanyID(ByVal dbStr As String, ByVal companyID As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByCompanyID(sqlcon, companyID)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetListByCompanyID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every row for the company, with no date limit, so the result can be large.
    ''' </summary>
    Public Function GetListByCompanyID(ByVal sqlCon As IDbConnection, ByVal companyID As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from TaxiVoiceCallMsg where companyID=@companyID"
                AddIdbSQLParameter("@companyID", companyID, cmd)
                Using sdr As IDataReader = cmd.ExecuteReader()
                    Dim tlist As New List(Of ClassTaxiVoiceCallMsg)
                    While sdr.Read
                        Dim t As ClassTaxiVoiceCallMsg = GetFromReader(sdr, False)
                        If t IsNot Nothing Then
                            tlist.Add(t)
                        End If
                    End While
                    Return tlist
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetListByCompanyID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row by column name. A missing column, or a DBNull that cannot
    ''' convert to the property type, throws; the error is logged and Nothing is returned, and the
    ''' list readers then skip that row. The reader is not advanced here, so callers must have
    ''' called Read first.
    ''' </summary>
    Public Function GetFromReader(ByVal r As IDataReader, ByVal isTmp As Boolean) As ClassTaxiVoiceCallMsg
        Try
            Dim t As New ClassTaxiVoiceCallMsg
            With t
                .callChannel = r("callChannel")
                .callData = r("callData")
                .callDate = r("callDate")
                .callID = r("callID")
                .callPhone = r("callPhone")
                .callResult = r("callResult")
                .callSrc = r("callSrc")
                .companyID = r("companyID")
                .createDate = r("createDate")
                .sn = r("sn")
                ' Staging rows carry oprState; main-table rows carry isAcked and ackDate instead,
                ' so the flag must match the table being read.
                If isTmp Then
                    .oprState = r("oprState")
                Else
                    .isAcked = r("isAcked")
                    .ackDate = r("ackDate")
                End If
            End With
            Return t
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetFromReader")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Insert(sqlcon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassVoiceTaxiCallMsgManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes nine columns. sn, isAcked, ackDate and oprState are not supplied, so the database
    ''' decides their values. The return is the affected-row count, 1 on success, or -1 after a
    ''' logged failure.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = "INSERT INTO TaxiVoiceCallMsg (callPhone, callSrc, callID, callDate, callResult, callChannel," _
                    & " createDate, callData, companyID) " _
                    & " VALUES (@callPhone, @callSrc, @callID, @callDate, @callResult, @callChannel," _
                    & " @createDate, @callData, @companyID) "

                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                With cmd
                    AddIdbSQLParameter("@callPhone", t.callPhone, cmd)
                    AddIdbSQLParameter("@callSrc", t.callSrc, cmd)
                    ' callID is converted to Int32 before binding, so the parameter goes in as a
                    ' 32-bit integer whatever the property's own type. A value that cannot convert
                    ' throws and ends in -1.
                    AddIdbSQLParameter("@callID", Convert.ToInt32(t.callID), cmd)
                    AddIdbSQLParameter("@callDate", t.callDate, cmd)
                    AddIdbSQLParameter("@callResult", t.callResult, cmd)
                    AddIdbSQLParameter("@callChannel", t.callChannel, cmd)
                    AddIdbSQLParameter("@createDate", t.createDate, cmd)
                    AddIdbSQLParameter("@callData", t.callData, cmd)
                    AddIdbSQLParameter("@companyID", t.companyID, cmd)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            ' Unlike the other handlers, this one appends the stack trace to the log label.
            WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassVoiceTaxiCallMsgManager_Insert" & ex.StackTrace)
        End Try
        Return -1
    End Function

    Public Function UpdateByCallIDCompanyID(ByVal dbStr As String, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return UpdateByCallIDCompanyID(sqlcon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "UpdateByCallIDCompanyID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only callData is changed. The row is matched on company, callID and phone, so the return is
    ''' the number of matches: 0 when nothing matches, and more than 1 if those three do not
    ''' identify a single row.
    ''' </summary>
    Public Function UpdateByCallIDCompanyID(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "update TaxiVoiceCallMsg " & _
                    " set callData=@callData" & _
                    " where companyID=@companyID and callID=@callID and callPhone=@callPhone"
                With cmd
                    AddIdbSQLParameter("@callPhone", t.callPhone, cmd)
                    AddIdbSQLParameter("@callID", Convert.ToInt32(t.callID), cmd)
                    AddIdbSQLParameter("@callData", t.callData, cmd)
                    AddIdbSQLParameter("@companyID", t.companyID, cmd)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "UpdateByCallIDCompanyID")
        End Try
        Return -1
    End Function

    Public Function UpdateAckedByCallIDCompanyID(ByVal dbStr As String, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String, ByVal callId As UShort, ByVal callPhone As String) As Integer
        Try
            Using sqlcon = GetIDbConntion(dbStr)
                sqlcon.Open()
                Return UpdateAckedByCallIDCompanyID(sqlcon, isAcked, ackDate, companyId, callId, callPhone)
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "UpdateAckedByCallIDCompanyID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets the ack result and time on the call identified by company, callId and phone, and
    ''' returns the affected-row count.
    ''' </summary>
    Public Function UpdateAckedByCallIDCompanyID(ByVal sqlCon As IDbConnection, ByVal isAcked As Voice.EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String, ByVal callId As UShort, ByVal callPhone As String) As Integer
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.Text
                ' isAcked and callId are written into the SQL text as numbers, while the other
                ' values are parameters. CByte turns the enum into its numeric value; a value
                ' above 255 throws OverflowException, which is logged and returns -1. For example,
                ' callId 300 produces "callID=300".
                cmd.CommandText = "update TaxiVoiceCallMsg " _
                    & " set isAcked=" & CByte(isAcked) & ",ackDate=@ackDate" _
                    & " where companyID=@companyID and callID=" & callId & " and callPhone=@callPhone"
                AddIdbSQLParameter("@ackDate", ackDate, cmd)
                AddIdbSQLParameter("@companyID", companyId, cmd)
                AddIdbSQLParameter("@callPhone", callPhone, cmd)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            WriteException(ex, Diagnostics.TraceEventType.Critical, "UpdateAckedByCallIDCompanyID")
        End Try
        Return -1
    End Function


#End Region

End Class
