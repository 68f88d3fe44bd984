' Maps rows of the CAR_BIZ_TODO table to ClassCAR_BIZ_TODO objects and back by building SQL text
' and running it through SqlExecuteNonQuery or SqlGetReader. Most operations come in pairs: the
' overload taking a connection string opens a connection, passes it to the overload taking an open
' IDbConnection, and disposes it when that call returns. The connection overload builds the
' statement and runs it, and the query methods turn each reader row into an object through
' GetClassFromReader. Text values go through SqlText before being placed between single quotes.
' Each exception is logged with WriteException, after which integer methods return -1 and object
' or list methods return Nothing.
Imports NetLibrary.ModuleSql
Imports CommonDll
''' <summary>
''' The class holds no fields, so one instance carries no state between calls; a caller that already
''' has an open connection can use the IDbConnection overloads to run several statements on it.
''' </summary>
Public Class ClassCAR_BIZ_TODOManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO)

    ''' <summary>
    ''' Doubles every single quote so that a value such as it's becomes it''s and stays inside the
    ''' quote pair around it. Nothing is returned unchanged, and VB concatenation then treats it as
    ''' an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal s As String) As String
        If s Is Nothing Then Return s
        Return s.Replace("'", "''")
    End Function

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Delete
        ' The Return inside Using still disposes the connection. A failure to open or to delete is
        ' caught here, logged, and turned into -1.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Delete
        Try
            ' ID is an Integer, so it is concatenated without quotes. If t is Nothing, reading
            ' t.ID throws inside the Try and the method returns -1.
            Dim sql As String = "delete from CAR_BIZ_TODO where id=" & t.ID
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Despite the flag name, the id is a row id: the call deletes the CAR_BIZ_TODO row with that
    ''' id through DeleteByID on a new connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).DeleteByFlag

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByID(sqlCon, id)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ DeleteByID")
        End Try
        Return -1
    End Function
    Public Function DeleteByID(ByVal sqlCon As IDbConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).DeleteByFlag
        Try
            ' The same statement as Delete, but it takes the id directly, so no ClassCAR_BIZ_TODO
            ' object is needed.
            Dim sql As String = "delete from CAR_BIZ_TODO where id=" & id
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ DeleteByID")
        End Try
        Return -1
    End Function
    Public Function DeleteBybizID(ByVal dbStr As String, ByVal bizID As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBybizID(sqlCon, bizID)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ DeleteBybizID")
        End Try
        Return -1
    End Function
    Public Function DeleteBybizID(ByVal sqlCon As IDbConnection, ByVal bizID As String) As Integer
        Try
            ' Removes every row with this business id, not just one. Unlike the select methods,
            ' bizID is not trimmed, while Insert and Update store BIZ_ID trimmed, so an argument
            ' of " A1" would not match a row those methods wrote as "A1".
            Dim sql As String = "delete from CAR_BIZ_TODO where biz_id='" & SqlText(bizID) & "'"
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ DeleteBybizID")
        End Try
        Return -1
    End Function
    Public Function GetClassById(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassById(sqlCon, id)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetClassById")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDNotEqualID(ByVal dbStr As String, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByIdAndBizIDNotEqualID(sqlCon, id, bizID)
            End Using
        Catch ex As Exception
            WriteException(ex, , "GetClassByIdAndBizIDNotEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDNotEqualID(ByVal sqlCon As IDbConnection, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Dim sql As String = "SELECT * FROM CAR_BIZ_TODO WHERE BIZ_ID='" & SqlText(Trim(bizID)) & "'" & " AND ID<>" & id

            Dim list As New List(Of ClassCAR_BIZ_TODO)
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "GetClassByIdAndBizIDNotEqualID")
                While dr.Read
                    ' Rows that GetClassFromReader cannot convert come back as Nothing and are
                    ' left out, so the list may hold fewer items than the rows read.
                    Dim c As ClassCAR_BIZ_TODO = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        list.Add(c)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            WriteException(ex, , "GetClassByIdAndBizIDNotEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDEqualID(ByVal dbStr As String, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByIdAndBizIDEqualID(sqlCon, id, bizID)
            End Using
        Catch ex As Exception
            WriteException(ex, , "GetClassByIdAndBizIDEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDEqualID(ByVal sqlCon As IDbConnection, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' Requires both the business id and the row id to match. The result is still a list,
            ' so the caller sees an empty list when the pair does not match.
            Dim sql As String = "SELECT * FROM CAR_BIZ_TODO WHERE BIZ_ID='" & SqlText(Trim(bizID)) & "'" & " AND ID=" & id

            Dim list As New List(Of ClassCAR_BIZ_TODO)
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "GetClassByIdAndBizIDEqualID")
                While dr.Read
                    Dim c As ClassCAR_BIZ_TODO = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        list.Add(c)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            WriteException(ex, , "GetClassByIdAndBizIDEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassById(ByVal sqlCon As IDbConnection, ByVal id As Integer) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Try
            Dim sql As String = "select * from  CAR_BIZ_TODO where id=" & id
            ' The Return inside the loop hands back the first row only. When no row exists, the
            ' loop body never runs and control falls to Return Nothing, so Nothing means either
            ' not found or failed.
            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "ClassCAR_BIZ_TODOManager_ GetClassById")
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetClassById")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads each column by name, so the SELECT * queries above must return all of these columns.
    ''' CStr and CInt throw on DBNull, so one null in any listed column makes the whole row fail: it
    ''' is logged and Nothing is returned, and the list builders skip it.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassFromReader
        Try
            Dim c As New ClassCAR_BIZ_TODO

            c.APPLY_SUBJECT = Trim(CStr(r("APPLY_SUBJECT")))
            c.BIZ_ID = Trim(CStr(r("BIZ_ID")))
            ' DEADLINE, RECEIVE_TIME and APPROVAL_OPINION are kept untrimmed, while the other text
            ' columns are trimmed.
            c.DEADLINE = CStr(r("DEADLINE"))
            c.FLOW_NODE_ID = Trim(CStr(r("FLOW_NODE_ID")))
            c.FLOW_NODE_NAME = Trim(CStr(r("FLOW_NODE_NAME")))
            c.ID = CInt(r("ID"))
            c.ORG_CODE = Trim(CStr(r("ORG_CODE")))
            c.ORG_NAME = Trim(CStr(r("ORG_NAME")))
            c.RECEIVE_TIME = CStr(r("RECEIVE_TIME"))
            c.SURPLUS_DAYS = CInt(r("SURPLUS_DAYS"))
            c.USER_CODE = Trim(CStr(r("USER_CODE")))
            c.USER_NAME = Trim(CStr(r("USER_NAME")))
            ' The state is read as a Byte and then cast to EnumCarBizTodoState. A stored value
            ' above 255 or below 0 throws OverflowException in CByte. A value in range but without
            ' a matching enum member is still assigned.
            c.WORK_STATE = CType(CByte(r("WORK_STATE")), EnumCarBizTodoState)
            c.NODE_LEVEL = CInt(r("NODE_LEVEL"))
            c.APPROVAL_OPINION = CStr(r("APPROVAL_OPINION"))
            Return c
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the single-filter organisation query; it opens a connection
    ''' for the call and disposes it afterwards.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Try
            ' LIKE '%...%' is a substring match, so orgCode "01" matches both "0101" and "2010".
            ' An empty orgCode gives '%%', which matches every non-null ORG_CODE. SqlText escapes
            ' only quotes, so a % or _ in the argument still works as a wildcard. Rows come back
            ' with the latest RECEIVE_TIME first.
            Dim sql As String = "select * from CAR_BIZ_TODO where ORG_CODE like '%" & SqlText(Trim(orgCode)) & "%' order by RECEIVE_TIME desc"

            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "GetListByOrgCode")
                ' The list is built inside the reader's Using block, and the Return there disposes
                ' the reader before the caller gets the list.
                Dim listClassCAR_BIZ_TODO As New List(Of ClassCAR_BIZ_TODO)
                While dr.Read
                    Dim c As ClassCAR_BIZ_TODO = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        listClassCAR_BIZ_TODO.Add(c)
                    End If
                End While
                Return listClassCAR_BIZ_TODO
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String, ByVal applySubject As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode, applySubject)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String, ByVal applySubject As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' Both filters are substring matches and both must hold. For example, orgCode "01" and
            ' applySubject "" return every row whose ORG_CODE contains 01, because the empty
            ' subject pattern matches any non-null APPLY_SUBJECT.
            Dim sql As String = "select * from CAR_BIZ_TODO where ORG_CODE like '%" & SqlText(Trim(orgCode)) & "%' and APPLY_SUBJECT like '%" & SqlText(Trim(applySubject)) & "%' order by RECEIVE_TIME desc"

            Using dr As IDataReader = SqlGetReader(sqlCon, sql, "GetListByOrgCode")
                Dim listClassCAR_BIZ_TODO As New List(Of ClassCAR_BIZ_TODO)
                While dr.Read
                    Dim c As ClassCAR_BIZ_TODO = GetClassFromReader(dr)
                    If c IsNot Nothing Then
                        listClassCAR_BIZ_TODO.Add(c)
                    End If
                End While
                Return listClassCAR_BIZ_TODO
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Returns the count from the connection overload, or -1 if opening the connection
                ' failed.
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Insert
        Try
            With t
                ' ID is not in the column list, so the database must supply it. The VALUES order
                ' must follow the column list exactly; APPROVAL_OPINION comes before NODE_LEVEL in
                ' both. SURPLUS_DAYS and WORK_STATE are written as quoted text, so the database
                ' has to convert them, while NODE_LEVEL is unquoted. RECEIVE_TIME and DEADLINE are
                ' escaped but not trimmed.
                Dim sql As String = "INSERT INTO CAR_BIZ_TODO (BIZ_ID, APPLY_SUBJECT, FLOW_NODE_ID, FLOW_NODE_NAME, USER_CODE, USER_NAME, ORG_CODE, ORG_NAME, RECEIVE_TIME, DEADLINE,  SURPLUS_DAYS, WORK_STATE, APPROVAL_OPINION, NODE_LEVEL) VALUES ('" & SqlText(Trim(.BIZ_ID)) & "','" & SqlText(Trim(.APPLY_SUBJECT)) & "','" & SqlText(Trim(.FLOW_NODE_ID)) & "','" & SqlText(Trim(.FLOW_NODE_NAME)) & "','" & SqlText(Trim(.USER_CODE)) & "','" & SqlText(Trim(.USER_NAME)) & "','" & SqlText(Trim(.ORG_CODE)) & "','" & SqlText(Trim(.ORG_NAME)) & "','" & SqlText(.RECEIVE_TIME) & "','" & SqlText(.DEADLINE) & "','" & .SURPLUS_DAYS & "','" & CByte(.WORK_STATE) & "','" & SqlText(Trim(.APPROVAL_OPINION)) & "'," & .NODE_LEVEL & ")"
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Opens a dedicated connection for one update and returns its count, or -1 after
                ' logging a failure.
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Update
        Try
            With t
                ' Overwrites every column except ID on the row whose id equals t.ID, so fields
                ' left empty in t overwrite stored values with empty text. Unlike Insert,
                ' SURPLUS_DAYS, WORK_STATE and NODE_LEVEL are unquoted numbers here. WORK_STATE
                ' goes through CByte, so an enum value outside 0 to 255 throws and the method
                ' returns -1.
                Dim sql As String = "UPDATE    CAR_BIZ_TODO SET BIZ_ID ='" & SqlText(Trim(.BIZ_ID)) & "', APPLY_SUBJECT ='" & SqlText(Trim(.APPLY_SUBJECT)) & "', FLOW_NODE_ID ='" & SqlText(Trim(.FLOW_NODE_ID)) & "', FLOW_NODE_NAME ='" & SqlText(Trim(.FLOW_NODE_NAME)) & "', USER_CODE ='" & SqlText(Trim(.USER_CODE)) & "', USER_NAME ='" & SqlText(Trim(.USER_NAME)) & "', ORG_CODE ='" & SqlText(Trim(.ORG_CODE)) & "', ORG_NAME ='" & SqlText(Trim(.ORG_NAME)) & "', RECEIVE_TIME ='" & SqlText(.RECEIVE_TIME) & "',  DEADLINE ='" & SqlText(.DEADLINE) & "', SURPLUS_DAYS =" & .SURPLUS_DAYS & ", WORK_STATE =" & CByte(.WORK_STATE) & ",NODE_LEVEL=" & .NODE_LEVEL & " ,APPROVAL_OPINION='" & SqlText(Trim(.APPROVAL_OPINION)) & "' where id= " & t.ID

                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            WriteException(ex, , "ClassCAR_BIZ_TODOManager_ Update")
        End Try
        Return -1
    End Function
End Class
