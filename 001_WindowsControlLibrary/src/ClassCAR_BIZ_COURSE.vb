' Maps rows of the CAR_BIZ_COURSE table to ClassCAR_BIZ_COURSE objects and back, building SQL text
' and running it through NetLibrary.ModuleSql. Most operations come in pairs. The overload taking
' a connection string opens a connection in a Using block, calls the overload taking an open
' IDbConnection, and disposes the connection when it returns. A caller that already holds an open
' connection can call the second overload directly to reuse it. Every reader-based query turns
' rows into objects through GetClassFromReader. Failures are logged through ClassMyLog and come
' back as -1 for writes or Nothing for reads, rather than being rethrown.
Imports NetLibrary
Imports CommonDll
Imports System.Runtime.CompilerServices

''' <summary>
''' Implements the InterfaceSqlCommon contract for ClassCAR_BIZ_COURSE and adds queries by business
''' ID, flow node and node level. The class holds no fields, so each call depends only on its
''' arguments and the connection it uses.
''' </summary>
Public Class ClassCAR_BIZ_COURSEManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE)

    ''' <summary>
    ''' The inner overload catches and logs its own errors and returns -1. The Catch here therefore
    ''' mainly sees failures in getting or opening the connection, which also end as -1.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The Using block disposes the connection even though Return leaves the block
                ' early.
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Delete
        Try
            ' Only t.ID selects the row; every other property of t is ignored. If t is Nothing,
            ' the exception is thrown inside the Try and ends as a logged -1.
            Dim sql As String = "delete from CAR_BIZ_COURSE where ID=" & t.ID
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Fills the interface's DeleteByFlag slot by running the same hard delete by ID through
    ''' DeleteByID.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs the same statement as Delete(sqlCon, t), but keyed by a bare ID, so the caller needs no
    ''' loaded object.
    ''' </summary>
    Public Function DeleteByID(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).DeleteByFlag
        Try
            Dim sql As String = "delete from CAR_BIZ_COURSE where ID=" & id
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_DeleteByID")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Opens a connection and looks the row up by its integer ID through GetClassById. Returns
    ''' Nothing when no row matches or when any step fails.
    ''' </summary>
    Public Function GetClassBybizId(dbStr As String, id As Integer) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassById(sqlCon, id)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Try
            Dim sql As String = "select * from CAR_BIZ_COURSE where id=" & id
            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassCAR_BIZ_COURSEManager_GetClassByID")
                ' The loop returns on the first row, so it acts as an If. Any further rows with
                ' the same ID are ignored, and an empty result falls through to Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取生命周期上已死亡的节点
    ''' </summary>
    Public Function GetDeadListByBizIDFlowNodeID(sqlCon As IDbConnection, bizId As String, flowNodeID As String, nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            ' Selects rows of the same business whose node_level is nodeLevel or higher and whose
            ' FLOW_NODE_ID differs from flowNodeID. Example: with nodeLevel 3 and flowNodeID 'N5',
            ' rows at levels 3, 4 and 5 are returned unless their node ID is 'N5'.
            Dim SQL As String = "select * from CAR_BIZ_COURSE where node_level>=" & nodeLevel & " and FLOW_NODE_ID<>'" & SqlText(flowNodeID) & "' and BIZ_ID='" & SqlText(bizId) & "'"
            Using R As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, SQL, "GetClassByBizIDFlowNodeID")
                Dim L As New List(Of ClassCAR_BIZ_COURSE)
                ' Rows that GetClassFromReader cannot map come back as Nothing and are skipped, so
                ' the list may hold fewer items than the query matched. An empty list means
                ' nothing matched, while Nothing means the query itself failed.
                While R.Read
                    Dim linst = GetClassFromReader(R)
                    If linst IsNot Nothing Then
                        L.Add(linst)
                    End If
                End While
                Return L
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDeadListByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the query above, with the same empty-list versus Nothing
    ''' distinction.
    ''' </summary>
    Public Function GetDeadListByBizIDFlowNodeID(dbStr As String, bizId As String, flowNodeID As String, nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDeadListByBizIDFlowNodeID(sqlCon, bizId, flowNodeID, nodeLevel)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDeadListByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByBizIDFlowNodeID(sqlCon As IDbConnection, bizId As String, flowNodeID As String) As ClassCAR_BIZ_COURSE
        Try
            ' Matches on both FLOW_NODE_ID and BIZ_ID. SqlText doubles embedded quotes, so an ID
            ' such as O'B is written as 'O''B' in the statement.
            Dim sql As String = "select * from CAR_BIZ_COURSE where FLOW_NODE_ID='" & SqlText(flowNodeID) & "' and BIZ_ID='" & SqlText(bizId) & "'"
            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "GetClassByBizIDFlowNodeID")
                ' Only the first matching row is returned; any other rows for the same business
                ' and node are not reported.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for a single lookup by business and flow node.
    ''' </summary>
    Public Function GetClassByBizIDFlowNodeID(dbStr As String, bizId As String, flowNodeID As String) As ClassCAR_BIZ_COURSE
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByBizIDFlowNodeID(sqlCon, bizId, flowNodeID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassById(dbStr As String, bizId As String) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads each column by name and relies on VB's implicit conversion from Object to each
    ''' property type, including STATE to EnumCarBizCourseState. A DBNull or an unconvertible value
    ''' in any column throws; the exception is logged and the method returns Nothing. done is not
    ''' filled and keeps the instance created by its field initializer.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassFromReader
        Try
            Return New ClassCAR_BIZ_COURSE With {
            .BIZ_ID = r("BIZ_ID"),
            .FINISH_TIME = r("FINISH_TIME"),
            .FLOW_ID = r("FLOW_ID"),
            .FLOW_NODE_DESC = r("FLOW_NODE_DESC"),
            .FLOW_NODE_ID = r("FLOW_NODE_ID"),
            .FLOW_NODE_NAME = r("FLOW_NODE_NAME"),
            .ID = r("ID"),
            .LIMIT_TIME = r("LIMIT_TIME"),
            .ORG_CODE = r("ORG_CODE"),
            .ORG_NAME = r("ORG_NAME"),
            .RECEIVE_TIME = r("RECEIVE_TIME"),
            .STATE = r("STATE"),
            .NODE_LEVEL = r("NODE_LEVEL"),
            .SURPLUS_DAYS = r("SURPLUS_DAYS"),
            .USER_CODE = r("USER_CODE"),
            .USER_NAME = r("USER_NAME")
            }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the ordered per-business list.
    ''' </summary>
    Public Function GetListByBizID(dbStr As String, BizID As String) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByBizID(sqlCon, BizID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetListByBizID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListBybIZidNodeLevel(dbStr As String, BizID As String, nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBybIZidNodeLevel(sqlCon, BizID, nodeLevel)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListBybIZidNodeLevel")
        End Try
        Return Nothing
    End Function

    Public Function GetListBybIZidNodeLevel(sqlCon As IDbConnection, BizID As String, nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            ' Because + binds tighter than &, nodeLevel + 1 is added before it is concatenated.
            ' Example: nodeLevel 2 produces NODE_LEVEL=3, not 21, so the query returns the
            ' business's rows at the level just after the given one.
            Dim SQL As String = "select * from car_biz_course where biz_ID='" & SqlText(BizID) & "' and NODE_LEVEL=" & nodeLevel + 1
            Using R As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, SQL, "GetListBybIZidNodeLevel")
                Dim L As New List(Of ClassCAR_BIZ_COURSE)
                ' Unmappable rows are skipped, as in the other list queries. An empty list means
                ' no row sits at the next level.
                While R.Read
                    Dim linst = GetClassFromReader(R)
                    If linst IsNot Nothing Then
                        L.Add(linst)
                    End If
                End While
                Return L
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListBybIZidNodeLevel")
        End Try
        Return Nothing
    End Function

    Public Function GetListByBizID(sqlCon As IDbConnection, BizID As String) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Try
            ' BizID is trimmed before matching. Results are sorted by NODE_LEVEL ascending so the
            ' caller gets the steps from the lowest level up; rows with equal levels have no
            ' defined order among themselves.
            Dim SQL As String = "select * from car_biz_course where biz_ID='" & SqlText(Trim(BizID)) & "' order by  NODE_LEVEL asc"
            ' The list is created outside the Using block and returned after the reader is
            ' disposed. An empty list still means success, and Nothing means an error.
            Dim L As New List(Of ClassCAR_BIZ_COURSE)
            Using R As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, SQL, "GetListByBizID")
                While R.Read
                    Dim linst = GetClassFromReader(R)
                    If linst IsNot Nothing Then
                        L.Add(linst)
                    End If
                End While
            End Using
            Return L
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetListByBizID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, inserts one row through the connection overload, and returns its result,
    ''' or -1 on failure.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(sqlCon As IDbConnection, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Insert
        Try
            With t
                ' ID is not in the column list, so the database supplies it and t.ID is left
                ' unchanged. String fields are trimmed and quote-escaped; a Nothing string becomes
                ' '' because Trim returns an empty string for Nothing. SURPLUS_DAYS, LIMIT_TIME
                ' and STATE are written as quoted text, so an enum whose number is 2 is written as
                ' '2'. done is not stored.
                Dim SQL As String = "INSERT INTO CAR_BIZ_COURSE  (BIZ_ID, FLOW_ID, NODE_LEVEL, " &
                 " FLOW_NODE_ID, FLOW_NODE_NAME, FLOW_NODE_DESC, USER_CODE, USER_NAME, ORG_CODE, ORG_NAME, " &
                 " RECEIVE_TIME, FINISH_TIME, SURPLUS_DAYS, LIMIT_TIME, STATE) VALUES " &
                 " ('" & SqlText(Trim(.BIZ_ID)) & "','" & SqlText(Trim(.FLOW_ID)) & "'," &
                 .NODE_LEVEL & ",'" & SqlText(Trim(.FLOW_NODE_ID)) & "','" & SqlText(Trim(.FLOW_NODE_NAME)) & "','" & SqlText(Trim(.FLOW_NODE_DESC)) &
                 "','" & SqlText(Trim(.USER_CODE)) & "','" & SqlText(Trim(.USER_NAME)) & "','" & SqlText(Trim(.ORG_CODE)) & "','" & SqlText(Trim(.ORG_NAME)) &
                 "','" & SqlText(Trim(.RECEIVE_TIME)) & "','" & SqlText(Trim(.FINISH_TIME)) & "','" & Trim(.SURPLUS_DAYS) &
                 "','" & Trim(.LIMIT_TIME) & "','" & Trim(CInt(.STATE)) & "')"
                ' Returns SqlExecuteNonQuery's result unchanged.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and rewrites the row matching t.ID through the connection overload.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Update")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Update
        Try
            With t
                ' Overwrites every stored column of the row chosen by t.ID, so t should be fully
                ' populated first, for example from GetClassById; any blank property replaces the
                ' stored value. RECEIVE_TIME and FINISH_TIME are escaped here but not trimmed,
                ' unlike the other strings. STATE is written through CInt, as in Insert.
                Dim SQL As String = "UPDATE    CAR_BIZ_COURSE SET BIZ_ID ='" & SqlText(Trim(.BIZ_ID)) & "', FLOW_ID ='" & SqlText(Trim(.FLOW_ID)) & "', NODE_LEVEL =" & .NODE_LEVEL & ",  FLOW_NODE_ID ='" & SqlText(Trim(.FLOW_NODE_ID)) & "', FLOW_NODE_NAME ='" & SqlText(Trim(.FLOW_NODE_NAME)) & "', FLOW_NODE_DESC ='" & SqlText(Trim(.FLOW_NODE_DESC)) & "', USER_CODE ='" & SqlText(Trim(.USER_CODE)) & "', USER_NAME ='" & SqlText(Trim(.USER_NAME)) & "', ORG_CODE ='" & SqlText(Trim(.ORG_CODE)) & "',  ORG_NAME ='" & SqlText(Trim(.ORG_NAME)) & "', RECEIVE_TIME ='" & SqlText(.RECEIVE_TIME) & "', FINISH_TIME ='" & SqlText(.FINISH_TIME) & "', SURPLUS_DAYS ='" & .SURPLUS_DAYS & "', LIMIT_TIME ='" & .LIMIT_TIME & "', STATE ='" & CInt(.STATE) & "'  where id=" & t.ID
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; callers add the
    ''' surrounding quotes. Example: it's becomes it''s. No other characters are changed.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
''' <summary>
''' Data holder for one CAR_BIZ_COURSE row. Its properties mirror the table columns one to one,
''' except done, which no manager method reads or writes.
''' </summary>
Public Class ClassCAR_BIZ_COURSE
    ''' <summary>
    ''' Starts as a new ClassCAR_BIZ_DONE, so done is not Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private doneValue As New ClassCAR_BIZ_DONE
    Private IDValue As Integer
    Private BIZ_IDValue As String
    Private FLOW_IDValue As String
    Private FLOW_NODE_IDValue As String
    Private FLOW_NODE_NAMEValue As String
    Private FLOW_NODE_DESCValue As String
    Private USER_CODEValue As String
    Private USER_NAMEValue As String
    Private ORG_CODEValue As String
    Private ORG_NAMEValue As String
    ''' <summary>
    ''' Times are kept as strings and passed back to SQL as text, so their format is whatever the
    ''' database returned or the caller supplied.
    ''' </summary>
    Private RECEIVE_TIMEValue As String
    Private FINISH_TIMEValue As String
    Private SURPLUS_DAYSValue As Integer
    Private LIMIT_TIMEValue As Integer
    ''' <summary>
    ''' Stored in the table as its integer value through CInt in Insert and Update, and read back
    ''' through implicit conversion in GetClassFromReader.
    ''' </summary>
    Private STATEValue As EnumCarBizCourseState
    Private NODE_LEVELValue As Integer

    ''' <summary>
    ''' Copies the flow, node, handler, organisation, limit and level fields from an exchange
    ''' record. ID, BIZ_ID, RECEIVE_TIME, FINISH_TIME, SURPLUS_DAYS, STATE and done are left
    ''' untouched, so they must be set separately before Insert if they are to be stored.
    ''' </summary>
    Public Sub FromExchange(e As ClassCAR_FLOW_EXCHANGE)
        Me.FLOW_ID = e.FLOW_ID
        Me.FLOW_NODE_ID = e.FLOW_NODE_ID
        Me.FLOW_NODE_NAME = e.FLOW_NODE_NAME
        Me.FLOW_NODE_DESC = e.FLOW_NODE_DESC
        Me.USER_CODE = e.USER_CODE
        Me.USER_NAME = e.USER_NAME
        Me.ORG_CODE = e.ORG_CODE
        Me.ORG_NAME = e.ORG_NAME
        Me.LIMIT_TIME = e.LIMIT_TIME
        Me.NODE_LEVEL = e.NODE_LEVEL

    End Sub

    Public Property done() As ClassCAR_BIZ_DONE
        Get
            Return doneValue
        End Get
        Set
            doneValue = Value
        End Set
    End Property
    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set
            IDValue = Value
        End Set
    End Property

    Public Property BIZ_ID() As String
        Get
            Return BIZ_IDValue
        End Get
        Set
            BIZ_IDValue = Value
        End Set
    End Property

    Public Property FLOW_ID() As String
        Get
            Return FLOW_IDValue
        End Get
        Set
            FLOW_IDValue = Value
        End Set
    End Property

    Public Property FLOW_NODE_ID() As String
        Get
            Return FLOW_NODE_IDValue
        End Get
        Set
            FLOW_NODE_IDValue = Value
        End Set
    End Property

    Public Property FLOW_NODE_NAME() As String
        Get
            Return FLOW_NODE_NAMEValue
        End Get
        Set
            FLOW_NODE_NAMEValue = Value
        End Set
    End Property

    Public Property FLOW_NODE_DESC() As String
        Get
            Return FLOW_NODE_DESCValue
        End Get
        Set
            FLOW_NODE_DESCValue = Value
        End Set
    End Property

    Public Property USER_CODE() As String
        Get
            Return USER_CODEValue
        End Get
        Set
            USER_CODEValue = Value
        End Set
    End Property

    Public Property USER_NAME() As String
        Get
            Return USER_NAMEValue
        End Get
        Set
            USER_NAMEValue = Value
        End Set
    End Property

    Public Property ORG_CODE() As String
        Get
            Return ORG_CODEValue
        End Get
        Set
            ORG_CODEValue = Value
        End Set
    End Property

    Public Property ORG_NAME() As String
        Get
            Return ORG_NAMEValue
        End Get
        Set
            ORG_NAMEValue = Value
        End Set
    End Property

    Public Property RECEIVE_TIME() As String
        Get
            Return RECEIVE_TIMEValue
        End Get
        Set
            RECEIVE_TIMEValue = Value
        End Set
    End Property

    Public Property FINISH_TIME() As String
        Get
            Return FINISH_TIMEValue
        End Get
        Set
            FINISH_TIMEValue = Value
        End Set
    End Property

    Public Property SURPLUS_DAYS() As Integer
        Get
            Return SURPLUS_DAYSValue
        End Get
        Set
            SURPLUS_DAYSValue = Value
        End Set
    End Property

    Public Property LIMIT_TIME() As Integer
        Get
            Return LIMIT_TIMEValue
        End Get
        Set
            LIMIT_TIMEValue = Value
        End Set
    End Property

    Public Property STATE() As EnumCarBizCourseState
        Get
            Return STATEValue
        End Get
        Set
            STATEValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Level of this step within its business. GetListByBizID sorts on it, GetListBybIZidNodeLevel
    ''' matches the level after a given one, and GetDeadListByBizIDFlowNodeID takes levels at or
    ''' above a given one.
    ''' </summary>
    Public Property NODE_LEVEL() As Integer
        Get
            Return NODE_LEVELValue
        End Get
        Set(value As Integer)
            NODE_LEVELValue = value
        End Set
    End Property
End Class
