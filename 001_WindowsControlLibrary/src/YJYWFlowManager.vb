' Reads and writes the CAR_BUSINESS_INFO table and carries the records of a car business flow.
' ClassCAR_BIZ_TODO is a to-do entry for one flow node, filled from exchange or course records,
' and ClassCAR_BUSINESS_INFO holds one business row. ClassCAR_BUSINESS_INFOManager builds SQL text
' and runs it through NetLibrary.ModuleSql. Each of its working operations has two overloads. The
' connection-string overload opens a connection, hands it to the IDbConnection overload and
' disposes it, so a caller can share one open connection across several calls. Exceptions are
' logged through WriteException and turned into -1 or Nothing instead of being rethrown.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports CommonDll.ClassMyLog
Imports System.Object

''' <summary>
''' A to-do entry tied to one flow node and one user or organisation. CarBizInfo starts as a new
''' empty instance, so it is not Nothing unless a caller reassigns it.
''' </summary>
Public Class ClassCAR_BIZ_TODO
    Public Sub New()
    End Sub

    ''' <summary>
    ''' 流转任务
    ''' </summary>
    Property CarBizInfo As ClassCAR_BUSINESS_INFO = New ClassCAR_BUSINESS_INFO

    Property ID As Integer
    Property BIZ_ID As String
    ''' <summary>
    ''' 业务主题
    ''' </summary>
    Property APPLY_SUBJECT As String
    Property FLOW_NODE_ID As String
    Property FLOW_NODE_NAME As String
    Property USER_CODE As String
    Property USER_NAME As String
    Property ORG_CODE As String
    Property ORG_NAME As String
    Property RECEIVE_TIME As String
    Property DEADLINE As String
    Property SURPLUS_DAYS As Integer
    Property WORK_STATE As EnumCarBizTodoState
    Property APPROVAL_OPINION As String
    Property NODE_LEVEL As Integer

    ''' <summary>
    ''' Copies only the node, user, organisation and node-level fields. ID, BIZ_ID, APPLY_SUBJECT,
    ''' RECEIVE_TIME, DEADLINE, SURPLUS_DAYS, WORK_STATE and APPROVAL_OPINION keep whatever values
    ''' they already had, so the caller must set them separately.
    ''' </summary>
    Sub FromExchange(e As ClassCAR_FLOW_EXCHANGE)
        FLOW_NODE_ID = e.FLOW_NODE_ID
        FLOW_NODE_NAME = e.FLOW_NODE_NAME
        USER_CODE = e.USER_CODE
        USER_NAME = e.USER_NAME
        ORG_CODE = e.ORG_CODE
        ORG_NAME = e.ORG_NAME
        NODE_LEVEL = e.NODE_LEVEL
    End Sub

    ''' <summary>
    ''' Takes the business key, node, user, timing and state from a course record. ID,
    ''' APPLY_SUBJECT, DEADLINE and APPROVAL_OPINION are not touched here.
    ''' </summary>
    Sub FromCourse(course As ClassCAR_BIZ_COURSE)
        BIZ_ID = course.BIZ_ID
        FLOW_NODE_ID = course.FLOW_NODE_ID
        FLOW_NODE_NAME = course.FLOW_NODE_NAME
        USER_NAME = course.USER_NAME
        USER_CODE = course.USER_CODE
        ORG_CODE = course.ORG_CODE
        ORG_NAME = course.ORG_NAME
        RECEIVE_TIME = course.RECEIVE_TIME
        SURPLUS_DAYS = course.SURPLUS_DAYS
        ' The course state is mapped by its underlying numeric value. CType does no range check,
        ' so a value with no named member in EnumCarBizTodoState is kept as is rather than
        ' rejected.
        WORK_STATE = CType(course.STATE, EnumCarBizTodoState)
        NODE_LEVEL = course.NODE_LEVEL

    End Sub
End Class

''' <summary>
''' 业务信息表
''' </summary>
Public Class ClassCAR_BUSINESS_INFOManager
    Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO)

    ''' <summary>
    ''' Doubles every apostrophe so the value can sit inside a single-quoted SQL literal. For
    ''' example, O'Neil becomes O''Neil, which the database reads back as O'Neil.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' 从源数据库中删除数据
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Delete

        Try
            ' The Return inside Using disposes the connection before control leaves. If opening
            ' the connection or the inner call throws, the error is logged and the method returns
            ' -1.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)

                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return -1

    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Delete
        Try
            ' The key is trimmed before quoting, so only rows whose BIZ_ID equals the trimmed
            ' value are removed. The result of SqlExecuteNonQuery is returned unchanged.
            Dim sqlString As String = "delete from CAR_BUSINESS_INFO where BIZ_ID='" & SqlText(Trim(t.BIZ_ID)) & "'"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlString)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")

        End Try
        Return -1

    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).DeleteByFlag

        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).DeleteByFlag
        Return -1
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, flag As Integer) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag

        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the connection overload. It returns Nothing when
    ''' no row matches or when any step throws.
    ''' </summary>
    Public Function GetClassByBIZ_ID(ByVal dbStr As String, BIZ_ID As String) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByBIZ_ID(sqlCon, BIZ_ID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassByBIZ_ID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByBIZ_ID(sqlCon As IDbConnection, BIZ_ID As String) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try

            Dim sqlString As String = "select * from  CAR_BUSINESS_INFO where BIZ_ID='" & SqlText(Trim(BIZ_ID)) & "'"
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlString, "GetClassByBIZ_ID")
                ' The loop returns on its first successful Read, so at most one row is converted.
                ' If the same BIZ_ID appears more than once, only the first row in reader order is
                ' returned.
                Do While reader.Read
                    Return GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassByBIZ_ID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据部门code 和流程名获取 所有的业务概要
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="orgCode"></param>
    ''' <param name="APPLY_SUBJECT"></param>
    Public Function GetListByOrgCodeApplySubject(dbStr As String, orgCode As String, APPLY_SUBJECT As String) As List(Of ClassCAR_BUSINESS_INFO)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCodeApplySubject(sqlCon, orgCode, APPLY_SUBJECT)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetListByOrgCodeApplySubject")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据部门code 和流程名获取 所有的业务概要
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="orgCode"></param>
    ''' <param name="apply_SubJect"></param>
    Public Function GetListByOrgCodeApplySubject(sqlCon As IDbConnection, orgCode As String, apply_SubJect As String) As List(Of ClassCAR_BUSINESS_INFO)
        Try

            ' Joins each business row to its flow by FLOW_ID and filters both sides by substring
            ' LIKE. An empty subject therefore matches every subject, and orgCode "01" matches
            ' both "0101" and "2010". The subject is trimmed but orgCode is not. A business row
            ' whose FLOW_ID matches several flow rows appears once per match.
            Dim sqlString As String = "SELECT CAR_BUSINESS_INFO.* FROM CAR_BUSINESS_INFO " &
                 "INNER JOIN  CAR_APPLY_FLOW ON CAR_BUSINESS_INFO.FLOW_ID = CAR_APPLY_FLOW.FLOW_ID " &
                 "where CAR_BUSINESS_INFO.APPLY_SUBJECT like'%" & SqlText(Trim(apply_SubJect)) & "%' and CAR_APPLY_FLOW.LEADER_ORG_CODE like '%" & SqlText(orgCode) & "%'"
            Using reader As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlString, "GetClassByBIZ_ID")
                ' The list is created before reading, so a query with no matches returns an empty
                ' list. Nothing is returned only when an exception is raised.
                Dim t As List(Of ClassCAR_BUSINESS_INFO) = New List(Of ClassCAR_BUSINESS_INFO)
                Do While reader.Read
                    Dim temp As ClassCAR_BUSINESS_INFO = GetClassFromReader(reader)
                    ' GetClassFromReader returns Nothing for a row it cannot convert. Such rows
                    ' are skipped, so the list can be shorter than the number of matched rows.
                    If Not temp Is Nothing Then
                        t.Add(temp)
                    End If

                Loop
                Return t
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetListByOrgCodeApplySubject")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects the reader to be positioned on a row and maps columns by name. Text columns are
    ''' trimmed. APPLY_TIME, CCSJ, YJFHSJ, STATE and TXRS are assigned untrimmed and rely on the
    ''' implicit conversions that Option Strict Off allows. Any column that is missing or cannot be
    ''' converted, such as a NULL going into an Integer, is caught and the method returns Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassFromReader
        Try
            Return New ClassCAR_BUSINESS_INFO With {
                    .APPLY_CONTACTS = Trim(r("APPLY_CONTACTS")),
                    .APPLY_NAME = Trim(r("APPLY_NAME")),
                    .APPLY_SUBJECT = Trim(r("APPLY_SUBJECT")),
                    .APPLY_TIME = r("APPLY_TIME"),
                    .BIZ_ID = Trim(r("BIZ_ID")),
                    .CCFW = Trim(r("CCFW")),
                    .CCSJ = r("CCSJ"),
                    .CLLX = Trim(r("CLLX")),
                    .ENTERPRISES_NAME = Trim(r("ENTERPRISES_NAME")),
                    .FLOW_ID = Trim(r("FLOW_ID")),
                    .FLOW_NAME = Trim(r("FLOW_NAME")),
                    .STATE = r("STATE"),
                    .TXRS = r("TXRS"),
                    .USE_CONTACTS = Trim(r("USE_CONTACTS")),
                    .USE_NAME = Trim(r("USE_NAME")),
                    .WFDD = Trim(r("WFDD")),
                    .YCSY = Trim(r("YCSY")),
                    .YJFHSJ = r("YJFHSJ")
                    }

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(ByVal dbStr As String, flag As Integer) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, flag As String) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, delegates to the connection overload and returns its count. It returns
    ''' -1 after logging if opening the connection fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Insert")
        End Try
        Return -1

    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Insert
        Try
            With t

                ' The VALUES list follows the column list position by position, so adding a column
                ' means editing both in the same place. TXRS and STATE are written unquoted as
                ' numbers. APPLY_TIME, CCSJ and YJFHSJ are quoted but not trimmed.
                Dim sqlString As String = "INSERT INTO CAR_BUSINESS_INFO (BIZ_ID, APPLY_SUBJECT, ENTERPRISES_NAME, APPLY_TIME, FLOW_ID, FLOW_NAME, APPLY_NAME, APPLY_CONTACTS, USE_NAME, USE_CONTACTS, TXRS, CLLX, CCSJ, YJFHSJ, CCFW, WFDD, YCSY, STATE) " &
                    "VALUES ('" & SqlText(Trim(.BIZ_ID)) & "','" & SqlText(Trim(.APPLY_SUBJECT)) & "','" & SqlText(Trim(.ENTERPRISES_NAME)) & "','" & SqlText(.APPLY_TIME) & "','" &
                    SqlText(Trim(.FLOW_ID)) & "','" & SqlText(Trim(.FLOW_NAME)) & "','" & SqlText(Trim(.APPLY_NAME)) & "','" & SqlText(Trim(.APPLY_CONTACTS)) & "','" & SqlText(Trim(.USE_NAME)) & "','" & SqlText(Trim(.USE_CONTACTS)) & "'," & .TXRS & ",'" & SqlText(Trim(.CLLX)) & "','" & SqlText(.CCSJ) & "','" & SqlText(.YJFHSJ) & "','" & SqlText(Trim(.CCFW)) & "','" & SqlText(Trim(.WFDD)) & "','" & SqlText(Trim(.YCSY)) & "'," & CByte(.STATE) & ")"

                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlString)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Insert")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Opens a connection and returns the row count from the connection overload. It returns -1 if
    ''' the connection cannot be opened.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Update")
        End Try
        Return -1

    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Update
        Try
            With t

                ' Overwrites every column except BIZ_ID, which serves only as the key. A field
                ' left Nothing in the object is written as an empty string rather than left
                ' unchanged.
                Dim sqlString As String = "UPDATE    CAR_BUSINESS_INFO  SET APPLY_SUBJECT ='" & SqlText(Trim(.APPLY_SUBJECT)) &
                    "', ENTERPRISES_NAME ='" & SqlText(Trim(.ENTERPRISES_NAME)) & "', APPLY_TIME ='" & SqlText(.APPLY_TIME) &
                    "', FLOW_ID ='" & SqlText(Trim(.FLOW_ID)) & "', FLOW_NAME ='" & SqlText(Trim(.FLOW_NAME)) &
                    "', APPLY_NAME ='" & SqlText(Trim(.APPLY_NAME)) & "', APPLY_CONTACTS ='" & SqlText(Trim(.APPLY_CONTACTS)) &
                    "', USE_NAME ='" & SqlText(Trim(.USE_NAME)) & "',   USE_CONTACTS ='" & SqlText(Trim(.USE_CONTACTS)) &
                    "', TXRS =" & .TXRS & ", CLLX ='" & SqlText(Trim(.CLLX)) & "', CCSJ ='" & SqlText(.CCSJ) &
                    "', YJFHSJ ='" & SqlText(.YJFHSJ) & "', CCFW ='" & SqlText(Trim(.CCFW)) & "', WFDD ='" & SqlText(Trim(.WFDD)) &
                    "', YCSY ='" & SqlText(Trim(.YCSY)) & "', STATE = " & CByte(.STATE) & " where biz_id='" & SqlText(t.BIZ_ID) & "'"

                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlString)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Update")
        End Try
        Return -1

    End Function

End Class

''' <summary>
''' One row of CAR_BUSINESS_INFO. BIZ_ID is the key that Delete, Update and GetClassByBIZ_ID match
''' on. APPLY_TIME, CCSJ and YJFHSJ are held as strings and sent to SQL as quoted text.
''' </summary>
Public Class ClassCAR_BUSINESS_INFO
    Public Sub New()

    End Sub

    Property BIZ_ID As String
    Property APPLY_SUBJECT As String
    Property ENTERPRISES_NAME As String
    Property APPLY_TIME As String
    Property FLOW_ID As String
    Property FLOW_NAME As String
    Property APPLY_NAME As String
    Property APPLY_CONTACTS As String
    Property USE_NAME As String
    Property USE_CONTACTS As String
    ''' <summary>
    ''' Written into SQL as a bare number by Insert and Update.
    ''' </summary>
    Property TXRS As Integer
    Property CLLX As String
    Property CCSJ As String
    Property YJFHSJ As String
    Property CCFW As String
    Property WFDD As String
    Property YCSY As String
    ''' <summary>
    ''' Stored in the table as a single byte through CByte, so its underlying value must stay within
    ''' 0 to 255.
    ''' </summary>
    Property STATE As EnumCarBusinessInfoState

    ''' <summary>
    ''' Starts as a new empty instance. GetClassFromReader does not fill it, and Insert and Update
    ''' do not write it, so any flow data here has to be loaded by the caller.
    ''' </summary>
    Property CarApplyFlow As ClassCAR_APPLY_FLOW = New ClassCAR_APPLY_FLOW

End Class
