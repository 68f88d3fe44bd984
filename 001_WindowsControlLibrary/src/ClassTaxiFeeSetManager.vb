''' <summary>
''' Reads and writes rows of the TaxiFeeSet table, one row per terminalid, holding a vehicle number,
''' a fee-set JSON text, an operator, timestamps and an acknowledgement result. Each public
''' operation comes in two forms. The connection-string form opens a connection, passes it to the
''' IDbConnection form and disposes it afterwards. The IDbConnection form builds the SQL text with
''' quoted, quote-doubled values. Every failure is logged through ClassMyLog and turned into -1 for
''' writes or Nothing for reads, so callers must check these results instead of catching exceptions.
''' Private interface members forward the string-keyed interface calls to GetClassByTid and
''' GetListByTidList.
''' </summary>
Public Class ClassTaxiFeeSetManager
    Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport)

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Delete
        Try
            ' Each call gets its own connection, which Using disposes after the inner call returns
            ' or throws.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Delete")
        End Try
        ' This point is reached only after an exception has been logged, so -1 means failure.
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Delete
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).DeleteByFlag
    End Function

    Public Function DeleteByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).DeleteByFlag
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return Nothing
    End Function
    '按字符串类型的terminalid取值
    Public Function GetClassByTid(ByVal dbStr As String, ByVal terminalid As String) As ClassTaxiFeeSetReport
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTid(sqlCon, terminalid)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function
    '接口实现
    Private Function GetClassByFlag(ByVal dbStr As String, ByVal terminalid As String) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        ' Private, so callers reach this only through the interface. It forwards the string key to
        ' GetClassByTid.
        Return GetClassByTid(dbStr, terminalid)
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassTaxiFeeSetReport
        Return Nothing
    End Function

    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return Me.GetClassByFlagNotUse(sqlCon, flag)
    End Function
    Public Function GetClassByTid(ByVal sqlCon As IDbConnection, ByVal terminalid As String) As ClassTaxiFeeSetReport
        Try
            ' The terminal id is quote-doubled by SqlText, so an id such as A'1 is matched as the
            ' literal text A'1.
            Dim sqlstr As String = "select * from TaxiFeeSet where terminalid='" & SqlText(terminalid) & "'"
            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassTaxiFeeSetManager_ GetClassByTid")

                ' The loop returns on the first row read, so only the first match is mapped, and
                ' no ORDER BY fixes which row that is. With no rows the loop ends and Nothing is
                ' returned.
                While r.Read
                    Return GetClassFromReader(r)
                End While

            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal terminalid As String) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return Me.GetClassByTid(sqlCon, terminalid)
    End Function
    ''' <summary>
    ''' Maps the reader's current row by column name. A missing column, a DBNull value or a value
    ''' that will not convert to the property type throws here, is logged, and produces Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassFromReader
        Try

            Dim [myClass] As New ClassTaxiFeeSetReport
            With [myClass]
                .createDate = r("createDate")
                .feeSetJsonStr = r("feeSetJsonStr")
                ' The stored isAcked text is the enum's numeric value, as written by Insert and
                ' UpdateAcked, and it is converted back to the enum here.
                .isAcked = r("isAcked")
                .oprMan = r("oprMan")
                .terminalid = r("terminalid")
                .updateDate = r("updateDate")
                .vehicleNo = r("vehicleNo")
            End With
            Return [myClass]
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return Nothing
    End Function
    '按查询多个批号的串取值
    Public Function GetListByTidList(ByVal dbStr As String, ByVal tidList As String) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport)
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTidList(sqlCon, tidList)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetListByTidList")
        End Try
        Return Nothing
    End Function
    '用于接口实现
    Private Function GetListByFlag(ByVal dbStr As String, ByVal tidList As String) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        ' Private interface forwarder. The string parameter is treated as a comma-separated id
        ' list, not as a flag.
        Return Me.GetListByTidList(dbStr, tidList)
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport)

        Return Nothing
    End Function

    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    '按批号的串取列表
    Public Function GetListByTidList(ByVal sqlCon As IDbConnection, ByVal tidListStr As String) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport)
        Try
            ' Empty entries are dropped, so "A1,,B2," yields A1 and B2. Entries made only of
            ' spaces are kept and quoted as they are.
            Dim l() As String = tidListStr.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            Dim sb As New System.Text.StringBuilder
            For Each a As String In l
                ' Each id is quoted and escaped, producing 'A1','B2', with a trailing comma that
                ' the next step removes.
                sb.Append(String.Format("'{0}',", SqlText(a)))
            Next
            Dim fstr = sb.ToString
            If fstr.EndsWith(",") Then
                fstr = Left(fstr, fstr.Length - 1)
            End If

            ' When no usable id remains, an empty list is returned without querying. Building SQL
            ' with an empty IN () would fail.
            If fstr = "" Then Return New List(Of ClassTaxiFeeSetReport)
            ' Rows come back in whatever order the database returns, with one entry per matching
            ' row however often an id is repeated in the input.
            Dim sqlstr As String = "select * from TaxiFeeSet where terminalid in(" & fstr & ")"
            Dim myList As New List(Of ClassTaxiFeeSetReport)
            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "ClassTaxiFeeSetManager_ GetListByTidList")
                While r.Read
                    Dim rpt As ClassTaxiFeeSetReport = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not map come back as Nothing and are
                    ' skipped, so the list can be shorter than the number of rows read.
                    If rpt IsNot Nothing Then myList.Add(rpt)
                End While
            End Using
            Return myList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetListByTidList")
        End Try
        ' Reached after a logged error, including a Nothing tidListStr failing at Split. Callers
        ' get Nothing here but an empty list for an empty input.
        Return Nothing
    End Function
    '用于接口实现
    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal tidListStr As String) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return GetListByTidList(sqlCon, tidListStr)
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Insert
        Try


            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Text values are trimmed and quote-doubled. Trim turns Nothing into an empty string, so a
    ''' missing vehicleNo or oprMan is stored as ''. The result is whatever SqlExecuteNonQuery
    ''' returns, or -1 after a logged error.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Insert
        Try
            With t

                ' createDate and updateDate both come from Now, not from t. Their text form
                ' is yyyy-MM-dd HH:mm:ss.
                Dim sqlstr As String = "INSERT INTO TaxiFeeSet " &
                                       " (terminalid, vehicleNo, feeSetJsonStr, createDate, updateDate, oprMan, isAcked) " &
                                       " VALUES    " &
                                       " (" &
                                       "'" & SqlText(Trim(.terminalid)) & "'," &
                                       "'" & SqlText(Trim(.vehicleNo)) & "'," &
                                       "'" & SqlText(Trim(.feeSetJsonStr)) & "'," &
                                       "'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'," &
                                       "'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'," &
                                       "'" & SqlText(Trim(.oprMan)) & "'," &
                                       "'" & Trim(.isAcked) & "'" &
                                        ")"
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Update
        Try

            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites only feeSetJsonStr, oprMan and updateDate (set to Now) on every row whose
    ''' terminalid matches. createDate, vehicleNo and isAcked keep their stored values.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Update
        Try
            With t

                Dim sqlstr As String = "UPDATE " &
                                         "   TaxiFeeSet " &
                                         " SET" &
                                        " feeSetJsonStr ='" & SqlText(Trim(t.feeSetJsonStr)) & "'," &
                                        " updateDate ='" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'," &
                                        " oprMan ='" & SqlText(.oprMan) & "'" &
                                        " where terminalid='" & SqlText(t.terminalid) & "'"
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
            End With

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Update")
        End Try
        Return -1
    End Function

    Public Function UpdateAcked(ByVal dbStr As String, ByVal tid As String, ByVal acked As WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult) As Integer
        Try


            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateAcked(sqlCon, tid, acked)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ UpdateAcked")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sets the acknowledgement result on every row with the given terminal id and leaves
    ''' updateDate unchanged.
    ''' </summary>
    Public Function UpdateAcked(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal acked As WindowsControlLibrary.GBPlatform.EnumTiaoJiaResult) As Integer
        Try

            Dim sqlstr As String = "UPDATE " &
                                     "   TaxiFeeSet " &
                                     " SET" &
                                    " isAcked='" & acked & "'" &
                                    " where terminalid='" & SqlText(tid) & "'"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ UpdateAcked")
        End Try
        Return -1
    End Function

    '字符串值写入SQL文本前将单引号加倍
    Private Shared Function SqlText(ByVal s As String) As String
        ' Nothing becomes an empty string, and O'Neil becomes O''Neil so the value fits inside a
        ' quoted SQL literal.
        If s Is Nothing Then Return ""
        Return s.Replace("'", "''")
    End Function

End Class
