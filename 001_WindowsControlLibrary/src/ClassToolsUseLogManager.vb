' Maps ClassToolsUseLog objects to and from the toolsUseLog table by building SQL text and passing
' it to the SqlExecuteNonQuery and SqlGetReader helpers. Most operations come in pairs. The
' overload that takes a connection string opens a connection inside a Using block and forwards to
' the overload that takes an open IDbConnection. That overload builds the statement and runs it;
' for queries, it turns each reader row into an object through GetClassFromReader. Each method
' that touches the database catches its own exceptions, logs them as Critical through
' WriteException, and returns -1 or Nothing. Callers therefore check for those values instead of
' catching. Caller text is placed inside quotes after passing through SqlText.
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleSql

Public Class ClassToolsUseLogManager
    Implements InterfaceSqlCommon(Of ClassToolsUseLog)

    ''' <summary>
    ''' Doubles each single quote, so it's becomes it''s and stays inside its SQL string literal. It
    ''' does not add the surrounding quotes; each caller writes those in its format string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' The connection overload already catches its own errors, so this catch only sees failures in
    ''' creating or opening the connection. The Using block closes the connection on every exit
    ''' path.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Delete
        Try
            ' Only t.sn is read, and it is an Integer, so it needs no quoting. If t is Nothing,
            ' the resulting exception is logged and -1 is returned.
            Dim sql As String = String.Format("delete from toolsUseLog where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The integer it receives is treated as the row's sn and forwarded to DeleteBySn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Runs the same statement as Delete, but takes the key directly instead of reading it from an
    ''' object.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).DeleteByFlag
        Try
            Dim sql As String = String.Format("delete from toolsUseLog where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ DeleteBySn")
        End Try
        Return -1
    End Function


    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassToolsUseLog Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassToolsUseLog Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassToolsUseLog Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassToolsUseLog Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetClassByFlag
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads columns by name, so the query must return every column listed here; every SELECT in
    ''' this class uses toolsUseLog.* for that reason. Enum columns are converted with CType, which
    ''' does not check that the number matches a named member. A missing column or a value that
    ''' cannot be converted throws, is logged, and gives Nothing. The list builders skip such rows
    ''' instead of stopping.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassToolsUseLog Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetClassFromReader
        Try
            Dim c As New ClassToolsUseLog
            c.cardId = r.Item("cardId")
            c.createDate = r.Item("createDate")
            c.ddsSn = r.Item("ddsSn")
            c.doorName = r.Item("doorName")
            c.actDate = r.Item("actDate")
            c.actDirection = CType(r.Item("actDirection"), EnumToolsActDirection)
            c.purpose = r.Item("purpose")
            c.sn = r.Item("sn")
            c.usePerson = r.Item("usePerson")
            c.actAmount = CType(r.Item("actAmount"), Decimal)
            c.logType = CType(r.Item("logType"), EnumToolsUseLogType)
            c.flowNode = CType(r.Item("flowNode"), EnumHumanActFlowNode)
            c.flowIndex = r.Item("flowIndex")
            c.toolsName = r.Item("toolsName")
            c.toolsSn = r.Item("toolsSn")
            c.isOverDate = r.Item("isOverDate")
            c.isPickMore = r.Item("isPickMore")
            c.frequency = CType(r.Item("frequency"), Integer)
            Return c
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens and closes its own connection around the connection overload.
    ''' </summary>
    Public Function GetListByTaskNoActDirection(ByVal dbStr As String, ByVal taskNo As String, ByVal actDirection As EnumToolsActDirection) As List(Of ClassToolsUseLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNoActDirection(sqlCon, taskNo, actDirection)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListByTaskNoActDirection")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTaskNoActDirection(ByVal sqlCon As IDbConnection, ByVal taskNo As String, ByVal actDirection As EnumToolsActDirection) As List(Of ClassToolsUseLog)
        Try
            ' The enum value is converted through Byte, so it must lie between 0 and 255.
            ' Otherwise CType throws OverflowException, which is caught and returns Nothing.
            Dim iDirection As Integer = CType(actDirection, Byte)
            ' The task number is stored in the purpose column. By default, only rows with exactly
            ' the requested direction are returned.
            Dim sql As String = String.Format("select * from toolsUseLog where purpose='{0}' and actdirection={1}", SqlText(Trim(taskNo)), iDirection)
            ' 所有 drops the direction filter, so every row for the task is returned. The extra
            ' iDirection argument has no placeholder, and String.Format ignores it.
            If actDirection = EnumToolsActDirection.所有 Then
                sql = String.Format("select * from toolsUseLog where purpose='{0}'", SqlText(Trim(taskNo)), iDirection)
            End If
            ' For 未归还, the query returns the task's 领用 rows whose toolsSn has no 归还 row under the
            ' same task, with {0} filling both task slots. Example: with 领用 rows for toolsSn 5 and
            ' 7 and a 归还 row for 5, only the row for 7 comes back. Matching is by tool and not by
            ' amount.
            If actDirection = EnumToolsActDirection.未归还 Then
                ' Integer variables hold the enum values so that String.Format writes numbers and
                ' not member names.
                Dim unReturn As Integer = EnumToolsActDirection.领用
                Dim returned As Integer = EnumToolsActDirection.归还
                sql = String.Format("select * from toolsUseLog where purpose='{0}' and actdirection={1} and toolsSn not in
(select toolsSn from toolsUseLog where purpose='{0}' and actdirection={2} )", SqlText(Trim(taskNo)), unReturn, returned)
            End If

            ' Rows that GetClassFromReader cannot map come back as Nothing and are left out, so
            ' the list can be shorter than the row count. An empty list means no match; Nothing
            ' means an exception was logged.
            Dim result As New List(Of ClassToolsUseLog)
            Using readerA As IDataReader = SqlGetReader(sqlCon, sql, "ClassToolsUseLogManager_ GetListByTaskNoActDirection")
                While readerA.Read
                    Dim c As ClassToolsUseLog = GetClassFromReader(readerA)
                    If c Is Nothing = False Then
                        result.Add(c)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListByTaskNoActDirection")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The integer is treated as a ddsSn and forwarded to GetListByDoorDeviceSettingSn on a freshly
    ''' opened connection.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal ddsSn As Integer) As List(Of ClassToolsUseLog) Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDoorDeviceSettingSn(sqlCon, ddsSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListByDoorDeviceSettingSn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByDoorDeviceSettingSn(ByVal sqlCon As IDbConnection, ByVal ddsSn As Integer) As List(Of ClassToolsUseLog) Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetListByFlag
        Try
            ' ddsSn is the link to doorDeviceSetting.sn, as the joins in GetListBy and
            ' GetListByOrgCode show.
            Dim sql As String = String.Format("select * from toolsUseLog where ddsSn={0}", ddsSn)
            Dim result As New List(Of ClassToolsUseLog)
            Using readerA As IDataReader = SqlGetReader(sqlCon, sql, "ClassToolsUseLogManager_ DeleteGetListByDoorDeviceSettingSn")
                While readerA.Read
                    Dim c As ClassToolsUseLog = GetClassFromReader(readerA)
                    If c Is Nothing = False Then
                        result.Add(c)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ DeleteGetListByDoorDeviceSettingSn")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(ByVal dbStr As String, ByVal orgCode As String, ByVal doorName As String, ByVal usePerson As String, ByVal cardId As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal logType As EnumToolsUseLogType, ByVal taskNo As String, ByVal isHasDoorDeviceSetting As Boolean) As List(Of ClassToolsUseLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, orgCode, doorName, usePerson, cardId, beginDate, endDate, logType, taskNo, isHasDoorDeviceSetting)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each non-empty text filter adds one equality condition, a non-empty date range adds one
    ''' more, and logType is always required. The conditions are joined with and, so every filter
    ''' given narrows the result.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal orgCode As String, ByVal doorName As String,
 ByVal usePerson As String, ByVal cardId As String, ByVal beginDate As Date, ByVal endDate As Date, ByVal logType As EnumToolsUseLogType, ByVal taskNo As String, ByVal isHasDoorDeviceSetting As Boolean) As List(Of ClassToolsUseLog)
        Try
            ' The inner join keeps only log rows whose ddsSn matches a doorDeviceSetting row. The
            ' join is needed for the orgCode filter, because orgCode is a doorDeviceSetting
            ' column.
            Dim sql As String = String.Format(" SELECT toolsUseLog.*  from toolsUseLog  INNER JOIN  doorDeviceSetting ON toolsUseLog.ddsSn = doorDeviceSetting.sn  ")
            ' Without the join, rows with no matching setting are kept as well, and orgCode is
            ' ignored by the check below.
            If isHasDoorDeviceSetting = False Then
                sql = String.Format(" SELECT   toolsUseLog.* 
FROM      toolsUseLog  ")
            End If

            Dim whereList As New List(Of String)
            ' Trimming first means a filter of only spaces counts as empty and adds no condition.
            ' Trim turns Nothing into an empty string. taskNo is not trimmed and must not be
            ' Nothing, because its Length is read.
            orgCode = Trim(orgCode)
            doorName = Trim(doorName)
            usePerson = Trim(usePerson)
            cardId = Trim(cardId)
            ' Held as an Integer so that the formatted SQL contains the number and not the enum
            ' member name.
            Dim iLogType As Integer = logType

            If isHasDoorDeviceSetting AndAlso orgCode.Length > 0 Then
                Dim whereA As String = String.Format(" doorDeviceSetting.orgCode='{0}' ", SqlText(orgCode))
                whereList.Add(whereA)
            End If

            If doorName.Length > 0 Then
                Dim whereB As String = String.Format(" toolsUseLog.doorName='{0}' ", SqlText(doorName))
                whereList.Add(whereB)
            End If

            If usePerson.Length > 0 Then
                Dim whereC As String = String.Format(" toolsUseLog.usePerson='{0}' ", SqlText(usePerson))
                whereList.Add(whereC)
            End If

            If cardId.Length > 0 Then
                Dim whereD As String = String.Format(" toolsUseLog.cardId='{0}' ", SqlText(cardId))
                whereList.Add(whereD)
            End If
            ' The task number is matched against purpose, the same column
            ' GetListByTaskNoActDirection uses.
            If taskNo.Length > 0 Then
                Dim whereD As String = String.Format(" toolsUseLog.purpose='{0}' ", SqlText(taskNo))
                whereList.Add(whereD)
            End If

            ' Equal dates switch the date filter off, so passing the same value twice returns all
            ' dates. Otherwise both bounds are inclusive. The dates are written with the current
            ' culture's default Date format, so the database must read that text as a date.
            If beginDate <> endDate Then
                Dim whereE As String = String.Format(" '{0}'<=toolsUseLog.actDate and '{1}'>=toolsUseLog.actDate ", beginDate, endDate)
                whereList.Add(whereE)
            End If
            ' logType is appended in both branches, so it is always filtered. The branch only
            ' decides whether other conditions come before it. Rows are ordered by task number,
            ' then by action date.
            If whereList.Count > 0 Then
                sql = String.Format(" {0} where {1} and toolsUseLog.logType={2} order by toolsUseLog.purpose,toolsUseLog.actDate ", sql, String.Join(" and ", whereList), iLogType)
            Else
                sql = String.Format(" {0} where toolsUseLog.logType={1}  order by toolsUseLog.purpose,toolsUseLog.actDate ", sql, iLogType)
            End If

            Dim result As New List(Of ClassToolsUseLog)
            Using readerA As IDataReader = SqlGetReader(sqlCon, sql, "ClassToolsUseLogManager_ GetListBy")
                While readerA.Read
                    Dim c As ClassToolsUseLog = GetClassFromReader(readerA)
                    If c Is Nothing = False Then
                        result.Add(c)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The string is treated as an orgCode and forwarded to the connection overload.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassToolsUseLog) Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassToolsUseLog) Implements InterfaceSqlCommon(Of ClassToolsUseLog).GetListByFlag
        Try
            ' The join always applies here, so log rows without a matching doorDeviceSetting row
            ' are never returned, whatever orgCode is passed.
            Dim sql As String = String.Format(" SELECT toolsUseLog.*  FROM  toolsUseLog INNER JOIN  doorDeviceSetting ON toolsUseLog.ddsSn = doorDeviceSetting.sn  where doorDeviceSetting.orgCode='{0}'", SqlText(Trim(orgCode)))

            Dim result As New List(Of ClassToolsUseLog)
            Using readerA As IDataReader = SqlGetReader(sqlCon, sql, "ClassToolsUseLogManager_ GetListByOrgCode")
                While readerA.Read
                    Dim c As ClassToolsUseLog = GetClassFromReader(readerA)
                    If c Is Nothing = False Then
                        result.Add(c)
                    End If
                End While
            End Using
            Return result
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the connection overload's result, or -1 if the connection cannot be created or
    ''' opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' sn is not in the column list, so the database has to supply it. createDate is always set to
    ''' the current time at insert, whatever the object holds.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Insert
        Try
            Dim p As ClassToolsUseLog = t
            ' Enum values are copied into Integers so that String.Format writes numbers into the
            ' VALUES list.
            Dim iLogType As Integer = p.logType
            Dim iFlowNode As Integer = p.flowNode
            Dim iDircetion As Integer = p.actDirection
            ' isOverDate and isPickMore are Booleans formatted inside quotes, so the statement
            ' carries their String.Format text. actDate and the insert time are also formatted
            ' with the current culture.
            Dim sql As String = String.Format("INSERT INTO toolsUseLog " _
            & " ( cardId, actDate, actDirection, usePerson, purpose, createDate, doorName, ddsSn, actAmount,toolsSn,logType,flowIndex,flowNode,toolsName,isOverDate,isPickMore,frequency) " _
            & " VALUES ('{0}','{1}',{2},'{3}','{4}','{5}','{6}',{7},{8},{9},{10},{11},{12},'{13}','{14}','{15}',{16})", _
            SqlText(Trim(p.cardId)), _
            p.actDate, _
            iDircetion, _
            SqlText(Trim(p.usePerson)), _
            SqlText(Trim(p.purpose)), _
            Now, _
            SqlText(Trim(p.doorName)), _
            p.ddsSn, _
            p.actAmount, _
            p.toolsSn, _
            iLogType, _
            p.flowIndex,
            iFlowNode, _
            SqlText(Trim(p.toolsName)), _
            p.isOverDate, _
            p.isPickMore, _
            p.frequency _
            )
            ' Returns what SqlExecuteNonQuery returns, or -1 after a logged exception.
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Insert")
        End Try
        Return -1
    End Function


    Public Function Update(ByVal dbStr As String, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The placeholders do not follow text order: {8} is the sn in the where clause, which is why
    ''' p.sn sits between ddsSn and actAmount in the argument list. Moving an argument without
    ''' renumbering the placeholders writes values into the wrong columns.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassToolsUseLog) As Integer Implements InterfaceSqlCommon(Of ClassToolsUseLog).Update
        Try
            Dim p As ClassToolsUseLog = t
            Dim iLogType As Integer = p.logType
            Dim iFlowNode As Integer = p.flowNode
            Dim iDircetion As Integer = p.actDirection
            ' createDate is overwritten with the current time on every update. An sn that matches
            ' no row simply updates nothing, without an error.
            Dim sql As String = String.Format("UPDATE toolsUseLog " _
            & " SET cardId ='{0}', actDate ='{1}', actDirection ={2}, usePerson ='{3}', purpose ='{4}', createDate ='{5}', doorName ='{6}', ddsSn ={7}, actAmount={9},toolsSn={10},logType={11},flowIndex={12},flowNode={13},toolsName='{14}',isOverDate='{15}',isPickMore='{16}'" _
            & " where sn={8}", _
            SqlText(Trim(p.cardId)), _
            p.actDate, _
            iDircetion, _
            SqlText(Trim(p.usePerson)), _
            SqlText(Trim(p.purpose)), _
            Now, _
            SqlText(Trim(p.doorName)), _
            p.ddsSn, _
            p.sn, _
            p.actAmount, _
            p.toolsSn, _
            iLogType, _
            p.flowIndex, _
            iFlowNode, _
            SqlText(Trim(p.toolsName)), _
            p.isOverDate, _
            p.isPickMore _
            )
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassToolsUseLogManager_ Update")
        End Try
        Return -1
    End Function

End Class
