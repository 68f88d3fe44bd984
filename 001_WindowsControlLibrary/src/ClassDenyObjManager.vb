' Maps ClassDenyObj objects to rows of `denyTable`. It builds SQL text with String.Format and runs
' it through the ModuleSql helpers. Most operations come in pairs. The overload that takes a
' connection string opens a connection in a Using block and hands it to the overload that takes an
' already opened IDbConnection, which lets callers share one connection across calls. Rows become
' objects only through GetClassFromReader. Exceptions are caught and logged with WriteException,
' then reported as -1 for commands or Nothing for lookups, so callers must test for these values
' instead of catching errors.
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog

''' <summary>
''' VB binds interface members through the Implements clause and not by name, so methods such as
''' DeleteBySn and GetListByDenyObjType still fill the DeleteByFlag and GetListByFlag members.
''' </summary>
Public Class ClassDenyObjManager
    Implements InterfaceSqlCommon(Of ClassDenyObj)


    ''' <summary>
    ''' 删除一个对象
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Delete
        Try


            ' The Using block closes the connection even when the inner call returns from inside
            ' it.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Delete")
        End Try
        ' This line is reached only after an exception has been logged. -1 then stands for
        ' failure, distinct from whatever count SqlExecuteNonQuery passes back.
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Delete
        Try


            ' Only `t.sn` is used; the other fields do not affect which row is removed. A Nothing
            ' `t` throws here, which is logged and gives -1.
            Dim str As String = String.Format("delete from denyTable where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, str)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除一个对象
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).DeleteByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Runs the same delete statement as Delete, but takes the key directly, so no
                ' object is needed.
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除一个对象
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).DeleteByFlag
        Try

            Dim str As String = String.Format("delete from denyTable where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, str)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ DeleteBySn")
        End Try
        Return -1
    End Function


    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As Integer) As ClassDenyObj Implements InterfaceSqlCommon(Of ClassDenyObj).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassDenyObj Implements InterfaceSqlCommon(Of ClassDenyObj).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassDenyObj Implements InterfaceSqlCommon(Of ClassDenyObj).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassDenyObj Implements InterfaceSqlCommon(Of ClassDenyObj).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads each column by name and converts it implicitly from Object. A DBNull or missing column
    ''' throws, which is logged, and the method returns Nothing for that row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassDenyObj Implements InterfaceSqlCommon(Of ClassDenyObj).GetClassFromReader
        Try


            ' Every property is assigned below, so none of the constructor defaults survive; `sn`
            ' in particular takes the stored key instead of -1.
            Dim tmp As New ClassDenyObj()
            tmp.beginDate = r.Item("beginDate")
            tmp.beginTime = r.Item("beginTime")
            tmp.createDate = r.Item("createDate")
            tmp.denyObj = r.Item("denyObj")
            ' The stored integer is converted back to the enum. A number that matches no member is
            ' kept as is, without error.
            tmp.denyObjType = r.Item("denyObjType")
            tmp.denyType = r.Item("denyType")
            tmp.endDate = r.Item("endDate")
            tmp.endTime = r.Item("endTime")
            tmp.oprDate = r.Item("oprDate")
            tmp.oprMan = r.Item("oprMan")
            tmp.reason = r.Item("reason")
            tmp.sn = r.Item("sn")
            Return tmp
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取指定禁用对象类型的所有记录
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal denyObjType As Integer) As List(Of ClassDenyObj) Implements InterfaceSqlCommon(Of ClassDenyObj).GetListByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Passes the open connection on; the nested call has its own handler, so errors
                ' there come back as Nothing instead of reaching this Catch.
                Return GetListByDenyObjType(sqlCon, denyObjType)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ GetListByDenyObjType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定禁用对象类型的所有记录
    ''' </summary>
    Public Function GetListByDenyObjType(ByVal sqlCon As IDbConnection, ByVal denyObjType As Integer) As List(Of ClassDenyObj) Implements InterfaceSqlCommon(Of ClassDenyObj).GetListByFlag
        Try


            ' The integer is placed in the SQL unquoted. For example, 2 gives `where
            ' denyObjType=2`.
            Dim str As String = String.Format("select * from denyTable where denyObjType={0}", denyObjType)
            Dim li As New List(Of ClassDenyObj)
            ' The reader is disposed before the list is returned, so the objects no longer depend
            ' on the connection.
            Using r As IDataReader = SqlGetReader(sqlCon, str, "GetListByDenyObjType")
                While (r.Read())
                    Dim tmp As ClassDenyObj = GetClassFromReader(r)
                    ' A row that GetClassFromReader could not map is skipped, so one bad row
                    ' shortens the list instead of failing the whole query.
                    If Not tmp Is Nothing Then li.Add(tmp)
                End While
            End Using
            ' No matching rows gives an empty list. Nothing means an exception was logged.
            Return li
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ GetListByDenyObjType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取指定禁用对象的所有记录
    ''' </summary>
    Public Function GetListByDenyObj(ByVal dbStr As String, ByVal denyObj As String) As List(Of ClassDenyObj) Implements InterfaceSqlCommon(Of ClassDenyObj).GetListByFlag
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDenyObj(sqlCon, denyObj)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ GetListByDenyObj")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定禁用对象的所有记录
    ''' </summary>
    Public Function GetListByDenyObj(ByVal sqlCon As IDbConnection, ByVal denyObj As String) As List(Of ClassDenyObj) Implements InterfaceSqlCommon(Of ClassDenyObj).GetListByFlag
        Try


            ' Single quotes are doubled to stay inside the SQL literal; for example, `A'B` becomes
            ' `'A''B'`. Unlike Insert, the value is not trimmed, so surrounding spaces are part of
            ' the comparison.
            Dim str As String = String.Format("select * from denyTable where denyObj='{0}'", Replace(denyObj, "'", "''"))
            Dim li As New List(Of ClassDenyObj)
            Using r As IDataReader = SqlGetReader(sqlCon, str, "GetListByDenyObjType")
                While (r.Read())
                    Dim tmp As ClassDenyObj = GetClassFromReader(r)
                    If Not tmp Is Nothing Then li.Add(tmp)
                End While
            End Using
            Return li
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ GetListByDenyObj")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 插入一个新对象
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Insert
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 插入一个新对象
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Insert
        Try
            With t
                ' The enums are copied to Integer because String.Format would otherwise write the
                ' enum member name, not its number.
                Dim tmpEnumDenyType As Integer = .denyType
                Dim tmpDenyObjType As Integer = .denyObjType
                ' `sn` is left out of the column list. Dates are written as quoted text in the
                ' default Date-to-string format of the running culture. Text fields are trimmed
                ' and their quotes doubled; for example, a reason of ` a'b ` is stored as `a''b`.
                Dim str As String = String.Format("INSERT INTO denyTable  (beginTime, endTime, beginDate, endDate, denyType, denyObj, oprDate, createDate, oprMan, denyObjType, reason) " _
                    & "VALUES     ('{0}','{1}','{2}','{3}',{4},'{5}','{6}','{7}','{8}',{9},'{10}')", _
                                 .beginTime, .endTime, .beginDate, .endDate, tmpEnumDenyType, Replace(Trim(.denyObj), "'", "''"), .oprDate, .createDate, Replace(Trim(.oprMan), "'", "''"), tmpDenyObjType, _
                                Replace(Trim(.reason), "'", "''"))
                ' The return value comes from SqlExecuteNonQuery unchanged; -1 from this method
                ' means the insert failed and was logged.
                Return SqlExecuteNonQuery(sqlCon, str)

            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新某对象的属性
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Update
        Try


            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新某对象的属性
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassDenyObj) As Integer Implements InterfaceSqlCommon(Of ClassDenyObj).Update
        Try
            With t
                ' Converted to numbers for the same reason as in Insert.
                Dim tmpEnumType As Integer = .denyType
                Dim tmpDenyObjType As Integer = .denyObjType
                ' `oprDate` is set to the current time when the statement is built, not to
                ' `t.oprDate`, and `t` itself keeps its old value. `createDate` is absent from
                ' SET, so it keeps its stored value. The WHERE clause uses `t.sn`, so an object
                ' still at -1 from the constructor matches no row.
                Dim str As String = String.Format("UPDATE    denyTable  SET beginTime ='{0}', endTime ='{1}', beginDate ='{2}', " _
                                                  & "endDate ='{3}', denyType ={4}, denyObj ='{5}', oprDate ='{6}',  oprMan ='{7}', denyObjType ={8}, reason ='{9}' where sn={10}", _
                                                  .beginTime, .endTime, .beginDate, .endDate, tmpEnumType, Replace(Trim(.denyObj), "'", "''"), Now, Replace(Trim(.oprMan), "'", "''"), _
                                                  tmpDenyObjType, Replace(Trim(.reason), "'", "''"), .sn)
                ' The count from SqlExecuteNonQuery is returned as given; the caller decides
                ' whether zero updated rows counts as an error.
                Return SqlExecuteNonQuery(sqlCon, str)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassDenyObjManager_ Update")
        End Try
        ' -1 here always follows a logged exception.
        Return -1
    End Function

End Class
