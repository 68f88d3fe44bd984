' Reads and writes rows of the CAR_FLOW_EXCHANGE table as ClassCAR_FLOW_EXCHANGE objects, where
' each row is one node of a flow. Each working operation comes as a pair. The dbStr overload opens
' a connection through GetIDbConntion and passes it to the IDbConnection overload. The Using block
' then disposes it, so a caller holding an open connection can run several statements on it. SQL
' is built as text: string values are trimmed and put through SqlEscape, and integers are appended
' as they are. Errors never reach the caller; they are logged with WriteException and reported as
' -1 for writes or Nothing for reads.
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog

''' <summary>
''' 车辆流转的基础单位
''' </summary>
Public Class ClassCAR_FLOW_EXCHANGE
    ''' <summary>
    ''' 主键ID
    ''' </summary>
    Public Property ID As Integer
    ''' <summary>
    ''' 该数据属于哪个流转项目
    ''' </summary>
    Public Property FLOW_ID As String
    ''' <summary>
    ''' 该数据属于哪个流转项目下面的哪个点
    ''' </summary>
    Public Property FLOW_NODE_ID As String
    ''' <summary>
    ''' 该数据属于哪个流转项目下面的哪个点的名称
    ''' </summary>
    Public Property FLOW_NODE_NAME As String
    ''' <summary>
    ''' 流转到哪个单位哪
    ''' </summary>
    Public Property ORG_CODE As String
    ''' <summary>
    ''' Like every string column here, it is trimmed when read and trimmed and quote-escaped when
    ''' written.
    ''' </summary>
    Public Property ORG_NAME As String

    ''' <summary>
    ''' 流转转到点上承诺的处理时间（单位分钟，主要用于风险预警）
    ''' </summary>
    ''' <value>分钟</value>
    ''' <returns>单位分钟</returns>
    Public Property LIMIT_TIME As Integer
    ''' <summary>
    ''' Stored and loaded in the USER_CODE column, in the same trimmed form as the other strings.
    ''' </summary>
    Public Property USER_CODE As String
    ''' <summary>
    ''' Written beside USER_CODE in both Insert and Update and read back from the USER_NAME column.
    ''' </summary>
    Public Property USER_NAME As String
    ''' <summary>
    ''' 流程到哪个节点上
    ''' </summary>
    Public Property NODE_LEVEL As Integer
    ''' <summary>
    ''' Last column in the Insert and Update statements; GetClassFromReader reads it like the other
    ''' text columns.
    ''' </summary>
    Public Property FLOW_NODE_DESC As String
End Class

''' <summary>
''' Holds no fields, so every call depends only on its arguments and the connection it is given.
''' </summary>
Public Class ClassCAR_FLOW_EXCHANGEManager
    Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE)

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its '...' literal: a'b becomes a''b.
    ''' Nothing is returned unchanged, and VB's &amp; then concatenates it as an empty string.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Return inside Using still disposes the connection after the inner Delete finishes. -1 here
    ''' means the connection could not be created or opened.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try

        Return -1

    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Delete
        Try
            ' Only t.ID is used, so the other fields of t have no effect. A Nothing t throws here
            ' and ends as -1.
            Dim SqlStr As String = "delete from CAR_FLOW_EXCHANGE where id=" & (t.ID)

            ' Whatever SqlExecuteNonQuery returns is passed straight to the caller.
            Return SqlExecuteNonQuery(sqlCon, SqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Although named by flag, it deletes by integer ID through DeleteByID and runs the same
    ''' statement as Delete.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ DeleteByID")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' The ID is an Integer, so it is appended without quotes or escaping; for id = 7 the text is
    ''' "delete from CAR_FLOW_EXCHANGE where id=7".
    ''' </summary>
    Public Function DeleteByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).DeleteByFlag
        Try
            Dim SqlStr As String = "delete from CAR_FLOW_EXCHANGE where id=" & (id)

            Return SqlExecuteNonQuery(sqlCon, SqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ DeleteByID")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Opens its own connection and returns the row from the connection overload, or Nothing if
    ''' none is found or any step fails.
    ''' </summary>
    Public Function GetClassByID(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByID(sqlCon, id)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Try
            ' The ID is numeric, so it is concatenated directly, as in the delete statements.
            Dim SqlStr As String = "SELECT  * FROM CAR_FLOW_EXCHANGE where id=" & id

            Using r As IDataReader = SqlGetReader(sqlCon, SqlStr, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
                ' Returns from inside the loop on the first row. If there are no rows, the loop
                ' ends and Nothing is returned below.
                While (r.Read())
                    ' GetClassFromReader itself returns Nothing when the row cannot be converted,
                    ' so Nothing can mean either no row or a bad row.
                    Return GetClassFromReader(r)
                End While

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据流转项目ID查询其所有的点位
    ''' </summary>
    Public Function GetListByFlowID(ByVal dbStr As String, ByVal flowID As String) As List(Of ClassCAR_FLOW_EXCHANGE)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByFlowID(sqlCon, flowID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' An empty result gives an empty list, while any exception gives Nothing, so callers can tell
    ''' no nodes apart from a failure.
    ''' </summary>
    Public Function GetListByFlowID(ByVal sqlCon As IDbConnection, ByVal flowID As String) As List(Of ClassCAR_FLOW_EXCHANGE)
        Try
            ' Ordering by NODE_LEVEL returns the nodes in flow sequence. flowID is escaped but not
            ' trimmed, unlike the three-key lookup below.
            Dim SqlStr As String = $"select * from CAR_FLOW_EXCHANGE where FLOW_ID='{SqlEscape(flowID)}' order by NODE_LEVEL"
            Dim rList As New List(Of ClassCAR_FLOW_EXCHANGE)
            Using r As IDataReader = SqlGetReader(sqlCon, SqlStr, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
                While (r.Read())
                    Dim oneRec As ClassCAR_FLOW_EXCHANGE = GetClassFromReader(r)
                    ' A row that fails to map is skipped, and the rest of the list is still built.
                    If oneRec IsNot Nothing Then
                        rList.Add(oneRec)
                    End If

                End While

                Return rList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据流转项目ID flow_Node_ID ORG_CODE查询单个点的数据
    ''' </summary>
    Public Function GetClassByFlowIDNodeIDOrgID(ByVal dbStr As String, ByVal flowID As String, ByVal flow_Node_ID As String, ByVal ORG_CODE As String) As ClassCAR_FLOW_EXCHANGE
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByFlowIDNodeIDOrgID(sqlCon, flowID, flow_Node_ID, ORG_CODE)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据流转项目ID flow_Node_ID ORG_CODE查询单个点的数据
    ''' </summary>
    Public Function GetClassByFlowIDNodeIDOrgID(ByVal sqlCon As IDbConnection, ByVal flowID As String, ByVal flow_Node_ID As String, ByVal ORG_CODE As String) As ClassCAR_FLOW_EXCHANGE
        Try
            ' All three keys are trimmed before escaping, so " F1 " matches the stored 'F1'. Only
            ' the first matching row is used below.
            Dim SqlStr As String = $"select * from CAR_FLOW_EXCHANGE where FLOW_ID='{SqlEscape(Trim(flowID))}' and flow_Node_ID='{SqlEscape(Trim(flow_Node_ID))}' and ORG_CODE='{SqlEscape(Trim(ORG_CODE))}' "

            Using r As IDataReader = SqlGetReader(sqlCon, SqlStr, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
                While (r.Read())
                    Return GetClassFromReader(r)
                End While

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Columns are read by name and converted with CType. A NULL in any of the eleven columns, or a
    ''' missing column, throws, so the whole row comes back as Nothing rather than partly filled.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassFromReader
        Try
            ' ID and the two integer columns are read back here, but Insert never writes ID. The
            ' database supplies that value, not t.ID.
            Dim rt As New ClassCAR_FLOW_EXCHANGE With {.FLOW_ID = Trim(CType(r("FLOW_ID"), String)), .FLOW_NODE_ID = Trim(CType(r("FLOW_NODE_ID"), String)), .FLOW_NODE_NAME = Trim(CType(r("FLOW_NODE_NAME"), String)), .ID = CType(r("ID"), Integer), .FLOW_NODE_DESC = Trim(CType(r("FLOW_NODE_DESC"), String)), .NODE_LEVEL = CType(r("NODE_LEVEL"), Integer), .LIMIT_TIME = CType(r("LIMIT_TIME"), Integer), .ORG_CODE = Trim(CType(r("ORG_CODE"), String)), .ORG_NAME = Trim(CType(r("ORG_NAME"), String)), .USER_CODE = Trim(CType(r("USER_CODE"), String)), .USER_NAME = Trim(CType(r("USER_NAME"), String))}

            Return rt

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassFromReader")

        End Try

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Same wrapper pattern as Delete: open, delegate, dispose, -1 if the connection step fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Insert
        Try
            With t
                ' The column list leaves out ID. LIMIT_TIME and NODE_LEVEL go in unquoted. A
                ' Nothing string property becomes '' because Trim(Nothing) yields an empty string.
                Dim SqlStr As String = "INSERT INTO CAR_FLOW_EXCHANGE  (FLOW_ID, FLOW_NODE_ID, FLOW_NODE_NAME, ORG_CODE, ORG_NAME, LIMIT_TIME, USER_CODE, USER_NAME,  NODE_LEVEL, FLOW_NODE_DESC) VALUES ('" &
                    SqlEscape(Trim(.FLOW_ID)) & "','" &
                    SqlEscape(Trim(.FLOW_NODE_ID)) & "','" &
                    SqlEscape(Trim(.FLOW_NODE_NAME)) & "','" &
                    SqlEscape(Trim(.ORG_CODE)) & "','" &
                    SqlEscape(Trim(.ORG_NAME)) & "'," &
                    (.LIMIT_TIME) & ",'" &
                    SqlEscape(Trim(.USER_CODE)) & "','" &
                    SqlEscape(Trim(.USER_NAME)) & "'," &
                    (.NODE_LEVEL) & ",'" &
                    SqlEscape(Trim(.FLOW_NODE_DESC)) & "')"

                Return SqlExecuteNonQuery(sqlCon, SqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for one Update and returns its result, or -1 if opening fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Update

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Update")
        End Try

        Return -1

    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Update
        Try
            With t
                ' Overwrites all ten data columns of the row chosen by t.ID, so any property left
                ' unset is saved as '' or 0. For ID 5 the statement ends with "where id=5".
                Dim SqlStr As String = "UPDATE CAR_FLOW_EXCHANGE  SET " &
           "FLOW_ID ='" & SqlEscape(Trim(.FLOW_ID)) & "', " &
           "FLOW_NODE_ID ='" & SqlEscape(Trim(.FLOW_NODE_ID)) & "', " &
           "FLOW_NODE_NAME ='" & SqlEscape(Trim(.FLOW_NODE_NAME)) & "', " &
           "ORG_CODE ='" & SqlEscape(Trim(.ORG_CODE)) & "', " &
           "ORG_NAME ='" & SqlEscape(Trim(.ORG_NAME)) & "', " &
           "LIMIT_TIME =" & (.LIMIT_TIME) & ", " &
           "USER_CODE ='" & SqlEscape(Trim(.USER_CODE)) & "', " &
           "USER_NAME ='" & SqlEscape(Trim(.USER_NAME)) & "', " &
           "NODE_LEVEL =" & (.NODE_LEVEL) & ", " &
           "FLOW_NODE_DESC = '" & SqlEscape(Trim(.FLOW_NODE_DESC)) & "' " &
           "where id=" & t.ID

                ' If no row has that ID, nothing changes and the result is whatever
                ' SqlExecuteNonQuery reports for zero rows.
                Return SqlExecuteNonQuery(sqlCon, SqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Update")
        End Try
        Return -1

    End Function
End Class
