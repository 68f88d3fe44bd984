' Maps rows of the CAR_BIZ_DONE table to ClassCAR_BIZ_DONE objects and back, building SQL text by
' concatenation and running it through ModuleSql. Most operations come in pairs: an overload
' taking a connection string opens its own connection in a Using block and hands it to the
' overload that takes an already-open IDbConnection, which lets callers share one connection
' across several calls. Every query that reads rows passes each row through GetClassFromReader,
' the one place where column names meet properties. Errors caught in the manager's Try blocks are
' logged through CommonDll.ClassMyLog, and callers get -1 from writes or Nothing from reads
' instead of an exception. Private methods ending in 1 exist only to bind InterfaceSqlCommon
' members to public overloads, and FromTodo fills a done record from a ClassCAR_BIZ_TODO.
Imports NetLibrary
Imports System.Data.SqlClient
Imports System.Data.OleDb
''' <summary>
''' The manager holds no fields, so one instance can serve any number of connections and every
''' method works only from its arguments.
''' </summary>
Public Class ClassCAR_BIZ_DONEManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE)
    ''' <summary>
    ''' The Using block disposes the connection even when the inner Delete returns or throws. The
    ''' inner overload already catches its own errors and returns -1, so this Catch mostly sees
    ''' failures from GetIDbConntion or Open, which also end in -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes by t.ID only and ignores every other property of t. ID is an Integer, so it goes
    ''' into the SQL as plain digits: ID 42 gives "delete from CAR_BIZ_DONE where id=42". A Nothing
    ''' t throws inside the Try and ends in -1 after logging. The connection must already be open,
    ''' and this overload never opens or closes it.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Delete
        Try
            Dim strSqlCode As String = "delete from CAR_BIZ_DONE where id=" & t.ID
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSqlCode)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Meets the interface's DeleteByFlag by treating the flag as a row id, so no ClassCAR_BIZ_DONE
    ''' has to be built first.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ DeleteByID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sends the same SQL as Delete(sqlCon, t) but takes the id directly. The result is whatever
    ''' ModuleSql.SqlExecuteNonQuery returns, or -1 if that call throws.
    ''' </summary>
    Public Function DeleteByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer
        Try
            Dim strSqlCode As String = "delete from CAR_BIZ_DONE where id=" & id
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSqlCode)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Declared Private, so it stays off the public surface. Its only job is to bind the
    ''' connection-based DeleteByFlag interface member to DeleteByID.
    ''' </summary>
    Private Function DeleteByFlag1(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).DeleteByFlag
        Return DeleteByID(sqlCon, id)
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row has the id and when the connection fails, so callers can't
    ''' tell these cases apart from the result.
    ''' </summary>
    Public Function GetClassByID(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_BIZ_DONE
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByID(sqlCon, id)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds an interface GetClassByFlag member that takes an Integer id to the public
    ''' GetClassByID.
    ''' </summary>
    Private Function GetClassByID1(dbStr As String, id As Integer) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Return GetClassByID(dbStr, id)
    End Function

    ''' <summary>
    ''' The While loop returns on its first pass, so if several rows share the id, only the first
    ''' one the reader yields comes back. With no rows the loop body never runs and Nothing is
    ''' returned. Returning inside the Using disposes the reader before the value reaches the
    ''' caller. If GetClassFromReader fails to map the row, its Nothing is passed on unchanged.
    ''' </summary>
    Public Function GetClassByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassCAR_BIZ_DONE
        Try
            Dim strSqlCode As String = "select * from CAR_BIZ_DONE where id=" & id
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "ClassCAR_BIZ_DONEManager_ GetClassByID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds the connection-based GetClassByFlag member that takes an Integer id to the public
    ''' GetClassByID.
    ''' </summary>
    Private Function GetClassByID1(sqlCon As IDbConnection, id As Integer) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Return GetClassByID(sqlCon, id)
    End Function
    ''' <param name="dbStr">数据库链接字符串</param>
    ''' <param name="bizID">业务编号</param>
    ''' <param name="flowNodeId">节点号</param>
    Public Function GetClassByBizIDFlowNodeID(ByVal dbStr As String, ByVal bizID As String, ByVal flowNodeId As String) As ClassCAR_BIZ_DONE
        ' Finds a row by the pair of business id and node id through the connection-based
        ' overload. Nothing means either no match or a failure that was logged.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByBizIDFlowNodeID(sqlCon, bizID, flowNodeId)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both keys are trimmed and any single quote is doubled before they are embedded as SQL string
    ''' literals. Only the first matching row is returned, and a row that fails to map gives
    ''' Nothing.
    ''' </summary>
    Public Function GetClassByBizIDFlowNodeID(ByVal sqlCon As IDbConnection, ByVal bizID As String, ByVal flowNodeId As String) As ClassCAR_BIZ_DONE

        Try
            ' Worked case: flowNodeId " A'1 " and bizID "B7" give "... where FLOW_NODE_ID='A''1'
            ' and BIZ_ID='B7'". The doubled quote keeps the literal intact.
            Dim strSqlCode As String = "select * from CAR_BIZ_DONE where FLOW_NODE_ID='" & Replace(Trim(flowNodeId), "'", "''") & "' and BIZ_ID='" & Replace(Trim(bizID), "'", "''") & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "ClassCAR_BIZ_DONEManager_ GetClassByBizIDFlowNodeID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and delegates to the connection-based GetClassByFlag; a failure to
    ''' connect is logged and gives Nothing.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByFlag(sqlCon, flag)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The flag must parse as an Integer. A value such as "abc" returns Nothing before any SQL is
    ''' sent, while "42" queries id=42. Because the parsed Integer, not the raw flag, goes into the
    ''' SQL, only a number reaches the statement text.
    ''' </summary>
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Try
            Dim id As Integer
            If Not Integer.TryParse(flag, id) Then Return Nothing
            Dim strSqlCode As String = "select * from CAR_BIZ_DONE where id=" & id
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "ClassCAR_BIZ_DONEManager_ GetClassByID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the reader's current row, so the caller must already have called Read and got True.
    ''' Columns are looked up by name, so a result set missing any of the fourteen mapped columns
    ''' throws. The assignments rely on implicit conversion from Object to each property type, and a
    ''' value that can't be converted (for example a database NULL) also throws. Any such error is
    ''' logged and gives Nothing, and the list methods skip Nothing rows.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassFromReader
        Try
            Dim t As New ClassCAR_BIZ_DONE
            t.APPLY_SUBJECT = r.Item("APPLY_SUBJECT")
            t.BIZ_ID = r.Item("BIZ_ID")
            t.FINISH_TIME = r.Item("FINISH_TIME")
            t.FLOW_NODE_ID = r.Item("FLOW_NODE_ID")
            t.FLOW_NODE_NAME = r.Item("FLOW_NODE_NAME")
            t.ID = r.Item("ID")
            t.OPINION = r.Item("OPINION")
            t.ORG_CODE = r.Item("ORG_CODE")
            t.ORG_NAME = r.Item("ORG_NAME")
            t.RECEIVE_TIME = r.Item("RECEIVE_TIME")
            ' STATE passes through CByte before it becomes the enum, so the column value must fit
            ' in 0 to 255. Insert and Update write it back with CByte as well, keeping the stored
            ' form and the enum in step.
            t.STATE = CByte(r.Item("STATE"))
            t.USER_CODE = r.Item("USER_CODE")
            t.USER_NAME = r.Item("USER_NAME")
            ' NODE_LEVEL is converted with CInt here, and Insert and Update write it back unquoted
            ' as a number.
            t.NODE_LEVEL = CInt(r.Item("NODE_LEVEL"))
            Return t
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Nothing from this wrapper means a failure. A search that simply matches nothing gives an
    ''' empty list from the inner overload.
    ''' </summary>
    Public Function GetListByOrgName(ByVal dbStr As String, ByVal orgName As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim returnValue As List(Of ClassCAR_BIZ_DONE) = GetListByOrgName(sqlCon, orgName)
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds a string-keyed GetListByFlag interface member to the org-name search.
    ''' </summary>
    Private Function GetListByOrgName1(dbStr As String, orgName As String) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Return GetListByOrgName(dbStr, orgName)
    End Function

    ''' <summary>
    ''' Substring search: the trimmed name is wrapped in % wildcards, so "East" matches any ORG_NAME
    ''' containing "East". A blank name yields like '%%'. Only single quotes are escaped, so % or _
    ''' typed by a caller act as LIKE wildcards. Rows come newest FINISH_TIME first, and a row that
    ''' fails to map is dropped without aborting the whole list.
    ''' </summary>
    Public Function GetListByOrgName(ByVal sqlCon As IDbConnection, ByVal orgName As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Dim strSqlCode As String = "select * from car_biz_done where org_name like '%" & Replace(Trim(orgName), "'", "''") & "%'  order by FINISH_TIME desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "GetListByOrgName")
                Dim returnValue As New List(Of ClassCAR_BIZ_DONE)
                While r.Read
                    Dim t As ClassCAR_BIZ_DONE = GetClassFromReader(r)
                    If t IsNot Nothing Then returnValue.Add(t)
                End While
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds the connection-based, string-keyed GetListByFlag member to the org-name search.
    ''' </summary>
    Private Function GetListByOrgName1(sqlCon As IDbConnection, orgName As String) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Return GetListByOrgName(sqlCon, orgName)
    End Function
    ''' <summary>
    ''' Wrapper that opens its own connection for the ORG_CODE search. Nothing means failure, while
    ''' an empty list means no match.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim returnValue As List(Of ClassCAR_BIZ_DONE) = GetListByOrgCode(sqlCon, orgCode)
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works the same way as GetListByOrgName but filters ORG_CODE. The code is a substring match,
    ''' so "01" also matches "101" and "010".
    ''' </summary>
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Dim strSqlCode As String = "select * from car_biz_done where ORG_CODE like '%" & Replace(Trim(orgCode), "'", "''") & "%' order by FINISH_TIME desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "GetListByOrgCode")
                Dim returnValue As New List(Of ClassCAR_BIZ_DONE)
                While r.Read
                    Dim t As ClassCAR_BIZ_DONE = GetClassFromReader(r)
                    If t IsNot Nothing Then returnValue.Add(t)
                End While
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the two-filter search, opening and disposing its own connection.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String, ByVal APPLY_SUBJECT As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim returnValue As List(Of ClassCAR_BIZ_DONE) = GetListByOrgCode(sqlCon, orgCode, APPLY_SUBJECT)
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Both filters are substring LIKE tests joined by AND, so a row must contain both texts.
    ''' Passing a blank APPLY_SUBJECT leaves only the ORG_CODE filter in effect, because like '%%'
    ''' is added. Order and row skipping follow the other list methods.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String, ByVal APPLY_SUBJECT As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Dim strSqlCode As String = "select * from car_biz_done where ORG_CODE like '%" & Replace(Trim(orgCode), "'", "''") & "%' and APPLY_SUBJECT like '%" & Replace(Trim(APPLY_SUBJECT), "'", "''") & "%' order by FINISH_TIME desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSqlCode, "GetListByOrgCode")
                Dim returnValue As New List(Of ClassCAR_BIZ_DONE)
                While r.Read
                    Dim t As ClassCAR_BIZ_DONE = GetClassFromReader(r)
                    If t IsNot Nothing Then returnValue.Add(t)
                End While
                Return returnValue
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Inner errors already become -1, so this Catch mostly reports connection failures, again as
    ''' -1.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' ID is not in the column list, so t.ID is neither written nor updated after the insert. The
    ''' new row's id comes from the table itself.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Insert
        Try
            With t
                ' Text fields are trimmed and quote-escaped. RECEIVE_TIME and FINISH_TIME are
                ' escaped but not trimmed and go in as string literals, so their text must be in a
                ' form the column accepts. STATE is sent quoted as its byte value (state 2 becomes
                ' '2'), and NODE_LEVEL goes in unquoted (3 stays 3). A property left Nothing
                ' becomes an empty literal ''.
                Dim strSqlCode As String = "INSERT INTO CAR_BIZ_DONE (BIZ_ID, APPLY_SUBJECT, FLOW_NODE_ID, FLOW_NODE_NAME, USER_CODE, USER_NAME, ORG_CODE, ORG_NAME, RECEIVE_TIME, FINISH_TIME, STATE, OPINION, NODE_LEVEL) VALUES ('" & Replace(Trim(.BIZ_ID), "'", "''") & "','" & Replace(Trim(.APPLY_SUBJECT), "'", "''") & "','" & Replace(Trim(.FLOW_NODE_ID), "'", "''") & "','" & Replace(Trim(.FLOW_NODE_NAME), "'", "''") & "','" & Replace(Trim(.USER_CODE), "'", "''") & "','" & Replace(Trim(.USER_NAME), "'", "''") & "','" & Replace(Trim(.ORG_CODE), "'", "''") & "','" & Replace(Trim(.ORG_NAME), "'", "''") & "','" & Replace(.RECEIVE_TIME, "'", "''") & "','" & Replace(.FINISH_TIME, "'", "''") & "','" & CByte(.STATE) & "','" & Replace(Trim(.OPINION), "'", "''") & "'," & .NODE_LEVEL & ")"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSqlCode)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every mapped column of the row whose id equals t.ID, not just the ones that
    ''' changed. A property left Nothing is written as '' rather than left alone, so callers should
    ''' start from a fully loaded object, such as one from GetClassByID. If no row has that id,
    ''' nothing changes.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Update
        Try
            With t
                ' The key is taken from .ID and concatenated as a number. The SET list uses the
                ' same escaping and quoting as Insert, so the two stay symmetric.
                Dim strSqlCode As String = "UPDATE CAR_BIZ_DONE SET BIZ_ID ='" & Replace(Trim(.BIZ_ID), "'", "''") & "', APPLY_SUBJECT ='" & Replace(Trim(.APPLY_SUBJECT), "'", "''") & "', FLOW_NODE_ID ='" & Replace(Trim(.FLOW_NODE_ID), "'", "''") & "', FLOW_NODE_NAME ='" & Replace(Trim(.FLOW_NODE_NAME), "'", "''") & "', USER_CODE ='" & Replace(Trim(.USER_CODE), "'", "''") & "', USER_NAME ='" & Replace(Trim(.USER_NAME), "'", "''") & "', ORG_CODE ='" & Replace(Trim(.ORG_CODE), "'", "''") & "', ORG_NAME ='" & Replace(Trim(.ORG_NAME), "'", "''") & "', RECEIVE_TIME ='" & Replace(.RECEIVE_TIME, "'", "''") & "',  FINISH_TIME ='" & Replace(.FINISH_TIME, "'", "''") & "', STATE ='" & CByte(.STATE) & "', OPINION = '" & Replace(Trim(.OPINION), "'", "''") & "', NODE_LEVEL=" & .NODE_LEVEL & " where id=" & .ID
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSqlCode)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Update")
        End Try
        Return -1
    End Function
End Class
''' <summary>
''' Plain data holder for one CAR_BIZ_DONE row. Every property is a straight get and set with no
''' checks. The two time values are kept as strings, exactly as the reader and the SQL builders
''' handle them.
''' </summary>
Public Class ClassCAR_BIZ_DONE
    Private IDValue As Integer
    Private BIZ_IDValue As String
    Private APPLY_SUBJECTValue As String
    Private FLOW_NODE_IDValue As String
    Private FLOW_NODE_NAMEValue As String
    Private USER_CODEValue As String
    Private USER_NAMEValue As String
    Private ORG_CODEValue As String
    Private ORG_NAMEValue As String
    Private RECEIVE_TIMEValue As String
    Private FINISH_TIMEValue As String
    ''' <summary>
    ''' Typed as EnumCAR_BIZ_DONEState, while the manager reads and writes it through CByte, so its
    ''' values must fit in a byte.
    ''' </summary>
    Private STATEValue As EnumCAR_BIZ_DONEState
    Private OPINIONValue As String
    ''' <summary>
    ''' Integer, so a new instance starts at 0. Insert writes that 0 unless the caller sets a level.
    ''' </summary>
    Private NODE_LEVELValue As Integer
    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set(ByVal Value As Integer)
            IDValue = Value
        End Set
    End Property
    Public Property BIZ_ID() As String
        Get
            Return BIZ_IDValue
        End Get
        Set(ByVal Value As String)
            BIZ_IDValue = Value
        End Set
    End Property
    Public Property APPLY_SUBJECT() As String
        Get
            Return APPLY_SUBJECTValue
        End Get
        Set(ByVal Value As String)
            APPLY_SUBJECTValue = Value
        End Set
    End Property
    Public Property FLOW_NODE_ID() As String
        Get
            Return FLOW_NODE_IDValue
        End Get
        Set(ByVal Value As String)
            FLOW_NODE_IDValue = Value
        End Set
    End Property
    Public Property FLOW_NODE_NAME() As String
        Get
            Return FLOW_NODE_NAMEValue
        End Get
        Set(ByVal Value As String)
            FLOW_NODE_NAMEValue = Value
        End Set
    End Property
    Public Property USER_CODE() As String
        Get
            Return USER_CODEValue
        End Get
        Set(ByVal Value As String)
            USER_CODEValue = Value
        End Set
    End Property
    Public Property USER_NAME() As String
        Get
            Return USER_NAMEValue
        End Get
        Set(ByVal Value As String)
            USER_NAMEValue = Value
        End Set
    End Property
    Public Property ORG_CODE() As String
        Get
            Return ORG_CODEValue
        End Get
        Set(ByVal Value As String)
            ORG_CODEValue = Value
        End Set
    End Property
    Public Property ORG_NAME() As String
        Get
            Return ORG_NAMEValue
        End Get
        Set(ByVal Value As String)
            ORG_NAMEValue = Value
        End Set
    End Property
    Public Property RECEIVE_TIME() As String
        Get
            Return RECEIVE_TIMEValue
        End Get
        Set(ByVal Value As String)
            RECEIVE_TIMEValue = Value
        End Set
    End Property
    Public Property FINISH_TIME() As String
        Get
            Return FINISH_TIMEValue
        End Get
        Set(ByVal Value As String)
            FINISH_TIMEValue = Value
        End Set
    End Property
    Public Property STATE() As EnumCAR_BIZ_DONEState
        Get
            Return STATEValue
        End Get
        Set(ByVal Value As EnumCAR_BIZ_DONEState)
            STATEValue = Value
        End Set
    End Property
    Public Property OPINION() As String
        Get
            Return OPINIONValue
        End Get
        Set(ByVal Value As String)
            OPINIONValue = Value
        End Set
    End Property
    Public Property NODE_LEVEL() As Integer
        Get
            Return NODE_LEVELValue
        End Get
        Set(ByVal Value As Integer)
            NODE_LEVELValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the matching fields from a to-do record. APPROVAL_OPINION goes to OPINION and
    ''' WORK_STATE goes to STATE. FINISH_TIME is not touched, so it keeps its earlier value (Nothing
    ''' on a new instance) and must be set before Insert if the done time is wanted.
    ''' </summary>
    Public Sub FromTodo(todo As ClassCAR_BIZ_TODO)
        Me.APPLY_SUBJECT = todo.APPLY_SUBJECT
        Me.BIZ_ID = todo.BIZ_ID
        Me.FLOW_NODE_ID = todo.FLOW_NODE_ID
        Me.FLOW_NODE_NAME = todo.FLOW_NODE_NAME

        ' The to-do's ID is copied too. Insert ignores it, but Update, Delete and the id lookups
        ' would treat it as this table's key.
        Me.ID = todo.ID
        Me.NODE_LEVEL = todo.NODE_LEVEL
        Me.OPINION = todo.APPROVAL_OPINION
        Me.ORG_CODE = todo.ORG_CODE
        Me.ORG_NAME = todo.ORG_NAME
        Me.RECEIVE_TIME = todo.RECEIVE_TIME
        Me.STATE = todo.WORK_STATE
        Me.USER_CODE = todo.USER_CODE
        Me.USER_NAME = todo.USER_NAME
    End Sub
End Class
