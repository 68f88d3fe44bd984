Imports NetLibrary
Imports CommonDll

''' <summary>
''' Builds SQL text for the taxiCallRecord table and maps its rows to ClassTaxiCallRecord objects.
''' Most operations come in pairs: a connection-string overload that opens and disposes its own
''' connection, and an IDbConnection overload that uses a connection the caller has already opened
''' and still owns.
''' </summary>
Public Class ClassTaxiCallRecordManager

    Implements InterfaceSqlCommon(Of ClassTaxiCallRecord)


#Region "public"

    ''' <summary>
    ''' Opens a connection from dbStr and delegates to the IDbConnection overload. The Using block
    ''' disposes the connection even when the inner call returns early. The inner overload catches
    ''' its own exceptions, so this catch mostly sees failures while creating or opening the
    ''' connection. Either way the caller gets -1.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches the row only on t.sn and ignores every other field of t. The result is whatever
    ''' ModuleSql.SqlExecuteNonQuery returns, or -1 if building or running the statement throws.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Delete
        Try
            Dim sqlStr As String
            sqlStr = "delete from taxiCallRecord where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Passes centersn to DeleteByCentersn. This removes every row that shares that centersn, not a
    ''' single record.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, centersn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_DeleteByCentersn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' centersn is an Integer, so concatenating it yields plain digits with no quoting. For
    ''' example, 7 gives "delete from taxiCallRecord where centersn=7".
    ''' </summary>
    Public Function DeleteByCentersn(sqlCon As IDbConnection, centersn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).DeleteByFlag
        Try
            Dim sqlStr As String
            sqlStr = "delete from taxiCallRecord where centersn=" & centersn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_DeleteByCentersn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same open, delegate and dispose pattern as Delete. It returns Nothing both when no row has
    ''' this sn and when an exception is logged, so callers cannot tell the two cases apart.
    ''' </summary>
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByCallDate(dbStr As String, callDate As Date) As ClassTaxiCallRecord
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCallDate(sqlCon, callDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassByCallDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The Date is turned into text by Visual Basic's Date-to-String conversion when concatenated,
    ''' and that text is placed inside quotes. A row matches only if the database reads the text as
    ''' the same value stored in callDate.
    ''' </summary>
    Public Function GetClassByCallDate(sqlCon As IDbConnection, callDate As Date) As ClassTaxiCallRecord
        Try
            Dim cmdTxt As String
            cmdTxt = "select * from taxiCallRecord where callDate='" & callDate & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "GetClassByCallDate")
                ' Returning inside the loop yields the first row read, if any. Leaving the Using
                ' block disposes the reader before the value reaches the caller. With zero rows
                ' the loop body never runs and the method falls through to Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassByCallDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same first-row-only reading as GetClassByCallDate, keyed on the integer sn.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Try
            Dim cmdTxt As String
            cmdTxt = "select * from taxiCallRecord where sn=" & sn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiCallRecordManager_GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByCallDate(sqlCon As IDbConnection, flag As String) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Each !name inside With r is the reader's default indexer, r("name"), read from the current
    ''' row. The caller must already have called Read and got True. If any column is missing or its
    ''' value cannot be assigned to the matching field, the exception is logged and Nothing is
    ''' returned instead of a half-filled object.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTaxiCallRecord Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetClassFromReader
        Try
            Dim tClass As New ClassTaxiCallRecord
            With r
                tClass.callDate = !callDate
                tClass.callMan = !callMan
                tClass.callPhone = !callPhone
                tClass.callType = !callType
                tClass.centersn = !centersn
                ' createDate is copied from the row here, although Insert and UpdateBySn never
                ' write it. Its value therefore comes only from what the table already holds.
                tClass.createDate = !createDate
                tClass.Dst = !Dst
                tClass.humenNum = !humenNum
                tClass.InputMan = !InputMan
                tClass.memo = !memo
                tClass.sn = !sn
                tClass.src = !src
                tClass.subscribeDate = !subscribeDate
            End With
            Return tClass

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetClassFromReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the date-range query. It returns Nothing on failure and a list,
    ''' possibly empty, on success.
    ''' </summary>
    Public Function GetListByCentersnDate(dbStr As String, centersn As Integer, startTime As Date, endTime As Date) As List(Of ClassTaxiCallRecord)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersnDate(sqlCon, centersn, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GGetListByCentersnDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' BETWEEN includes both ends, so rows whose createDate equals startTime or endTime are
    ''' returned. Both dates go through the same Date-to-text conversion as in GetClassByCallDate.
    ''' </summary>
    Public Function GetListByCentersnDate(sqlCon As IDbConnection, centersn As Integer, startTime As Date, endTime As Date) As List(Of ClassTaxiCallRecord)
        Try
            Dim cmdTxt As String
            cmdTxt = "select * from taxiCallRecord where centersn=" & centersn & " and createDate between '" & startTime & "' and '" & endTime & "'"
            Return GetListCommon(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GGetListByCentersnDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared by every list query. cmdTxt must be a complete SELECT whose columns include all the
    ''' names GetClassFromReader reads.
    ''' </summary>
    Public Function GetListCommon(sqlCon As IDbConnection, cmdTxt As String) As List(Of ClassTaxiCallRecord)
        Try

            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiCallRecordManager_GetListCommon")
                ' The list is created before the loop, so a query with no matching rows returns an
                ' empty list rather than Nothing. Nothing is kept to signal that an exception
                ' occurred.
                Dim listA As New List(Of ClassTaxiCallRecord)
                While r.Read
                    Dim tClass As ClassTaxiCallRecord = GetClassFromReader(r)
                    ' A row that GetClassFromReader could not map is skipped, not added as
                    ' Nothing. For example, if two of five rows fail to map, the list holds three
                    ' items and the failures appear only in the log.
                    If tClass IsNot Nothing Then listA.Add(tClass)
                End While
                Return listA
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListCommon")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Listed as an implementation of GetListByFlag but filters by an integer centersn. It opens
    ''' and disposes its own connection around the query.
    ''' </summary>
    Public Function GetListByCentersn(dbStr As String, centersn As Integer) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fetches every record of one centersn with no date limit; rows are built by GetListCommon.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTaxiCallRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).GetListByFlag
        Try
            Dim cmdTxt As String
            cmdTxt = "select * from taxiCallRecord where centersn=" & centersn
            Return GetListCommon(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function Insert(dbStr As String, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' sn and createDate are not in the column list, so the values t holds for them are not
    ''' written. The column list and the VALUES list must stay in the same order: eleven names,
    ''' eleven values.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Insert
        Try

            With t
                Dim sqlStr As String
                ' Text fields are wrapped in quotes with each single quote doubled, so a value
                ' like a'b becomes 'a''b' and stays one SQL literal. src, callMan, Dst and
                ' callPhone are also trimmed, while InputMan and memo keep their surrounding
                ' spaces. humenNum, callType and centersn are concatenated without quotes.
                sqlStr = "INSERT INTO taxiCallRecord (callDate, src, callMan, Dst, humenNum, subscribeDate, callPhone, callType,  InputMan, centersn, memo) " &
                    " VALUES ('" & .callDate & "','" & Replace(Trim(.src), "'", "''") & "','" & Replace(Trim(.callMan), "'", "''") & "','" & Replace(Trim(.Dst), "'", "''") & "'," & .humenNum & ",'" & .subscribeDate & "','" & Replace(Trim(.callPhone), "'", "''") & "'," & .callType & ",'" & Replace(.InputMan, "'", "''") & "'," & .centersn & ",'" & Replace(.memo, "'", "''") & "')"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Delegates to UpdateBySn on a connection it opens and disposes. It returns -1 if opening
    ''' fails.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateBySn(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites the listed columns of the row whose sn equals t.sn. centersn, createDate and sn are
    ''' not changed. Unlike Insert, no text field is trimmed, so the same record saved through
    ''' Insert and through UpdateBySn can differ in surrounding spaces.
    ''' </summary>
    Public Function UpdateBySn(sqlCon As IDbConnection, t As ClassTaxiCallRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallRecord).Update
        Try
            With t
                Dim sqlStr As String
                ' Quotes are doubled the same way as in Insert. The trailing space before WHERE
                ' keeps the final quote of memo from running into the keyword.
                sqlStr = " UPDATE taxiCallRecord " &
                            " SET  callDate ='" & .callDate & "', src ='" & Replace(.src, "'", "''") & "', callMan ='" & Replace(.callMan, "'", "''") & "', Dst ='" & Replace(.Dst, "'", "''") & "', humenNum =" & .humenNum & ", subscribeDate ='" & .subscribeDate & "', callPhone ='" & Replace(.callPhone, "'", "''") & "', callType =" & .callType & ",  InputMan ='" & Replace(.InputMan, "'", "''") & "',  memo ='" & Replace(.memo, "'", "''") & "' " &
                        " WHERE sn=" & t.sn
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecordManager_Update")
        End Try
        Return -1
    End Function

#End Region


End Class
