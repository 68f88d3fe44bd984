' Reads and writes rows of the CAR_APPLY_FLOW table as ClassCAR_APPLY_FLOW objects, building each
' SQL statement as text. Each finished operation comes in a pair. The overload that takes a
' connection string opens its own connection, hands it to the overload that takes an open
' IDbConnection, and disposes it afterwards, so a caller can run several calls on one connection.
' Text values pass through EscapeSql and are mostly trimmed first. Any exception is logged through
' ClassMyLog and becomes -1 for counts or Nothing for objects and lists, so callers check return
' values instead of catching.
Imports CommonDll
Imports NetLibrary

Public Class ClassCAR_APPLY_FLOWManager
    Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW)

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil. Nothing becomes "", so a missing value is written as the literal '' and
    ''' never as NULL.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Opening failures and failures inside the inner Delete both end as -1. The Return inside
    ''' Using still disposes the connection after the inner call has finished.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Delete
        Try
            ' The id is not trimmed here, unlike DeleteByFLOW_ID, so it must equal the stored
            ' value exactly. Insert stores ids trimmed. A t of Nothing throws inside the Try,
            ' which is logged and gives -1.
            Dim sql As String = "delete from CAR_APPLY_FLOW where FLOW_ID='" & EscapeSql(t.FLOW_ID) & "'"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Delete")
        End Try
        Return -1
    End Function
    Public Function DeleteByFLOW_ID(ByVal dbStr As String, ByVal flag As String) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByFLOW_ID(sqlCon, flag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try
        Return -1
    End Function

    Public Function DeleteByFLOW_ID(ByVal sqlCon As IDbConnection, ByVal flag As String) As Integer
        Try
            ' The key is trimmed before escaping, so "  F01 " deletes the row whose FLOW_ID is
            ' F01, the form Insert and Update use.
            Dim sql As String = "delete from CAR_APPLY_FLOW where FLOW_ID='" & EscapeSql(Trim(flag)) & "'"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).DeleteByFlag
    End Function

    Public Function DeleteByFLOW_ID(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As Integer
    End Function

    Private Function DeleteByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).DeleteByFlag
        Return DeleteByFLOW_ID(sqlCon, flag)
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag

    End Function


    Public Function GetClassByFLOW_ID(ByVal dbStr As String, ByVal FLOW_ID As String) As ClassCAR_APPLY_FLOW
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByFLOW_ID(sqlCon, FLOW_ID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassByFLOW_ID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Routes interface calls that pass a String key to the FLOW_ID lookup that opens its own
    ''' connection.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, FLOW_ID As String) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Return GetClassByFLOW_ID(dbStr, FLOW_ID)
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag

    End Function

    Public Function GetClassByFLOW_ID(ByVal sqlCon As System.Data.IDbConnection, ByVal FLOW_ID As String) As ClassCAR_APPLY_FLOW
        Try
            ' Looks the row up by trimmed FLOW_ID, the same form Insert stores.
            Dim sql As String = "select * from  CAR_APPLY_FLOW where FLOW_ID='" & EscapeSql(Trim(FLOW_ID)) & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "GetClassByFLOW_ID")
                ' Returns on the first row read, so only one match is used. With no row the loop
                ' never runs and the method falls through to Nothing, the same result as an error.
                ' The Using block closes the reader on either path.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassByFLOW_ID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same routing as the connection-string version, but it reuses the caller's open connection.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As System.Data.IDbConnection, FLOW_ID As String) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Return GetClassByFLOW_ID(sqlCon, FLOW_ID)
    End Function

    ''' <summary>
    ''' Copies each column by name using Visual Basic's implicit conversion to the property types. A
    ''' DBNull in any column fails that conversion, which is caught and logged, and the row maps to
    ''' Nothing. A missing column name fails the same way.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassFromReader
        Try
            Dim rtnV As New ClassCAR_APPLY_FLOW
            rtnV.CREATE_TIME = r.Item("CREATE_TIME")
            rtnV.DESCRIPTION = r.Item("DESCRIPTION")
            rtnV.FLOW_ID = r.Item("FLOW_ID")
            rtnV.FLOW_NAME = r.Item("FLOW_NAME")
            rtnV.LEADER_ORG_CODE = r.Item("LEADER_ORG_CODE")
            rtnV.LEADER_ORG_NAME = r.Item("LEADER_ORG_NAME")
            rtnV.LIMIT_DAYS = r.Item("LIMIT_DAYS")
            Return rtnV
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()


            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
    End Function

    Public Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag

    End Function

    Public Function GetListByFlowNameorgCode(ByVal dbStr As String, flowName As String, ByVal orgCode As String) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByFlowNameorgCode(sqlCon, flowName, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetListByFlowNameorgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlowNameorgCode(ByVal sqlCon As System.Data.IDbConnection, flowName As String, ByVal orgCode As String) As System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW)
        Try
            ' Both filters are substring matches. An empty or Nothing argument turns into '%%',
            ' which drops that filter for any non-null column value. For example, flowName "Car"
            ' and orgCode "" return every flow whose name contains Car, in any org. EscapeSql
            ' leaves % and _ alone, so those characters keep their wildcard meaning.
            Dim strSql As String = "select * from  CAR_APPLY_FLOW where FLOW_NAME like '%" & EscapeSql(Trim(flowName)) & "%' and LEADER_ORG_CODE like '%" & EscapeSql(Trim(orgCode)) & "%'"
            Dim rtv As New System.Collections.Generic.List(Of ClassCAR_APPLY_FLOW)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassCAR_APPLY_FLOWManager_GetListByFlowNameorgCode")
                While r.Read
                    Dim cval As ClassCAR_APPLY_FLOW = GetClassFromReader(r)
                    ' Rows that GetClassFromReader cannot map are skipped, so the list can be
                    ' shorter than the matching row count. With no match the result is an empty
                    ' list. Nothing means the query itself failed.
                    If Not cval Is Nothing Then
                        rtv.Add(cval)
                    End If
                End While
            End Using
            Return rtv
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetListByFlowNameorgCode")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Every text column is trimmed and quote-escaped before it is inserted, so trailing spaces in
    ''' the object never reach the table. Any database rejection, such as a conflicting FLOW_ID, is
    ''' logged and returns -1.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Insert
        Try
            Dim v As ClassCAR_APPLY_FLOW = t
            ' CREATE_TIME comes from Now() at insert time, formatted as yyyy-MM-dd HH:mm:ss
            ' text, and t.CREATE_TIME is ignored. LIMIT_DAYS is an Integer, so it is written
            ' unquoted.
            Dim strSql As String = "INSERT INTO CAR_APPLY_FLOW" & " (FLOW_ID, FLOW_NAME, LEADER_ORG_CODE, LEADER_ORG_NAME, LIMIT_DAYS, CREATE_TIME, DESCRIPTION)" & "VALUES  ('" & EscapeSql(Trim(v.FLOW_ID)) & "','" & EscapeSql(Trim(v.FLOW_NAME)) & "','" & EscapeSql(Trim(v.LEADER_ORG_CODE)) & "','" & EscapeSql(Trim(v.LEADER_ORG_NAME)) & "'," & v.LIMIT_DAYS & ",'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & EscapeSql(Trim(v.DESCRIPTION)) & "')"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Update
        Try
            Dim v As ClassCAR_APPLY_FLOW = t
            ' Every column except FLOW_ID and CREATE_TIME is overwritten. CREATE_TIME keeps the
            ' value Insert wrote, so it still holds the creation time. The row is
            ' found by trimmed FLOW_ID, the same form Insert stores.
            Dim strSql As String = "UPDATE    CAR_APPLY_FLOW  SET FLOW_NAME ='" & EscapeSql(Trim(v.FLOW_NAME)) & "', LEADER_ORG_CODE ='" & EscapeSql(Trim(v.LEADER_ORG_CODE)) & "', LEADER_ORG_NAME ='" & EscapeSql(Trim(v.LEADER_ORG_NAME)) & "', LIMIT_DAYS =" & v.LIMIT_DAYS & ", DESCRIPTION ='" & EscapeSql(Trim(v.DESCRIPTION)) & "' WHERE     (FLOW_ID = '" & EscapeSql(Trim(v.FLOW_ID)) & "')"
            ' Returns what SqlExecuteNonQuery reports for the statement. When no row has the
            ' trimmed FLOW_ID, nothing changes and no error is raised.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Update")
        End Try
        Return -1
    End Function

End Class
''' <summary>
''' 审批流程
''' </summary>
Public Class ClassCAR_APPLY_FLOW
    ''' <summary>
    ''' 流程ID
    ''' </summary>
    Private FLOW_IDValue As String
    ''' <summary>
    ''' 流程名称
    ''' </summary>
    Private FLOW_NAMEValue As String
    ''' <summary>
    ''' 责任单位代码
    ''' </summary>
    Private LEADER_ORG_CODEValue As String
    ''' <summary>
    ''' 责任单位名称
    ''' </summary>
    Private LEADER_ORG_NAMEValue As String
    ''' <summary>
    ''' 工作日
    ''' </summary>
    Private LIMIT_DAYSValue As Integer
    ''' <summary>
    ''' 创建时间
    ''' </summary>
    Private CREATE_TIMEValue As String
    ''' <summary>
    ''' 描述
    ''' </summary>
    Private DESCRIPTIONValue As String

    ''' <summary>
    ''' 流程ID
    ''' </summary>
    Public Property FLOW_ID() As String
        Get
            Return Me.FLOW_IDValue
        End Get
        Set(ByVal value As String)
            Me.FLOW_IDValue = value
        End Set
    End Property
    ''' <summary>
    ''' 流程名称
    ''' </summary>
    Public Property FLOW_NAME() As String
        Get
            Return Me.FLOW_NAMEValue
        End Get
        Set(ByVal value As String)
            Me.FLOW_NAMEValue = value
        End Set
    End Property
    ''' <summary>
    ''' 责任单位代码
    ''' </summary>
    Public Property LEADER_ORG_CODE() As String
        Get
            Return Me.LEADER_ORG_CODEValue
        End Get
        Set(ByVal value As String)
            Me.LEADER_ORG_CODEValue = value
        End Set
    End Property
    ''' <summary>
    ''' 责任单位名称
    ''' </summary>
    Public Property LEADER_ORG_NAME() As String
        Get
            Return Me.LEADER_ORG_NAMEValue
        End Get
        Set(ByVal value As String)
            Me.LEADER_ORG_NAMEValue = value
        End Set
    End Property
    ''' <summary>
    ''' 工作日
    ''' </summary>
    Public Property LIMIT_DAYS() As Integer
        Get
            ' Defaults to 0 when never set, and Insert and Update then write that 0 to LIMIT_DAYS.
            Return Me.LIMIT_DAYSValue
        End Get
        Set(ByVal value As Integer)
            Me.LIMIT_DAYSValue = value
        End Set
    End Property
    ''' <summary>
    ''' 创建时间
    ''' </summary>
    Public Property CREATE_TIME() As String
        Get
            ' Held as text. Insert writes the clock time into the column and Update leaves it,
            ' so neither writes this value.
            Return Me.CREATE_TIMEValue
        End Get
        Set(ByVal value As String)
            Me.CREATE_TIMEValue = value
        End Set
    End Property
    ''' <summary>
    ''' 描述
    ''' </summary>
    Public Property DESCRIPTION() As String
        Get
            Return Me.DESCRIPTIONValue
        End Get
        Set(ByVal value As String)
            Me.DESCRIPTIONValue = value
        End Set
    End Property

End Class
