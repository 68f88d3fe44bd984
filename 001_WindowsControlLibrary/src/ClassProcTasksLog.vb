' Represents one row of the ProcTasksLog table and reads and writes such rows with text SQL. Each
' manager operation comes in two overloads: the one taking a connection string opens a connection,
' calls the overload that takes an open IDbConnection, and the Using block disposes the connection
' on return or exception. The connection overloads build SQL with String.Format, trimming string
' values and doubling their single quotes, then run it through SqlExecuteNonQuery or SqlGetReader.
' Exceptions are logged through ClassMyLog and become -1 or Nothing rather than propagating.
Imports CommonDll
Imports NetLibrary.ModuleSql

Public Class ClassProcTasksLog

    ''' <summary>
    ''' Every field gets a non-Nothing default, so the Trim and Replace calls in Insert and Update
    ''' have a string to work on even when a caller sets nothing.
    ''' </summary>
    Public Sub New()
        createDate = Now()
        createMan = ""
        pc = 0
        pcDesc = ""
        ' The "yyyyMMddHHmmss" format gives 14 digits with a 24-hour clock, so two objects created
        ' within the same second get the same taskNo.
        taskNo = Now.ToString("yyyyMMddHHmmss")
        ' Insert leaves sn out of its column list, so this -1 is never written; an sn from the
        ' table arrives only through GetClassFromReader.
        sn = -1
    End Sub

    ''' <summary>
    ''' Backs sn, the value Delete, Update and UpdatePCBySn use to pick the row.
    ''' </summary>
    Private snValue As Integer

    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

    Private pcDescValue As String

    Public Property pcDesc() As String
        Get
            Return pcDescValue
        End Get
        Set(ByVal value As String)
            pcDescValue = value
        End Set
    End Property

    Private pcValue As Integer
    Public Property pc() As Integer
        Get
            Return pcValue
        End Get
        Set(ByVal value As Integer)
            pcValue = value
        End Set
    End Property

    Private createManValue As String
    Public Property createMan() As String
        Get
            Return createManValue
        End Get
        Set(ByVal value As String)
            createManValue = value
        End Set
    End Property

    ''' <summary>
    ''' Insert writes Now() instead of this value, so createDate matters only on objects read back
    ''' through GetClassFromReader.
    ''' </summary>
    Private createDateValue As Date
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property


    ''' <summary>
    ''' Backs taskNo, the value GetListByTaskNo matches to collect all log rows of one task.
    ''' </summary>
    Private taskNoValue As String

    Public Property taskNo() As String
        Get
            Return taskNoValue
        End Get
        Set(ByVal value As String)
            taskNoValue = value
        End Set
    End Property

End Class


Public Class ClassProcTasksLogManager
    Implements InterfaceSqlCommon(Of ClassProcTasksLog)

    ''' <summary>
    ''' Returns -1 if the connection cannot be opened or the delete throws; otherwise it passes
    ''' through the connection overload's result.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Delete
        Try
            ' sn is an Integer, so it is formatted without quotes; an object still holding the
            ' constructor's -1 targets rows whose sn is -1.
            Dim sqlstr As String = String.Format("delete from ProcTasksLog where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).DeleteByFlag

        Return -1
    End Function

    Public Function DeleteByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).DeleteByFlag

        Return -1
    End Function
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassProcTasksLog Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetClassByFlag

        Return Nothing
    End Function
    Public Function GetClassByTaskNoNotUse(ByVal dbStr As String, ByVal taskNo As String) As ClassProcTasksLog Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassProcTasksLog Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByTaskNoNotUse(ByVal sqlCon As IDbConnection, ByVal taskNo As String) As ClassProcTasksLog Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Each column name must exist in the reader's result set; a DBNull or an unconvertible value
    ''' throws inside the Try, is logged, and yields Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassProcTasksLog Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetClassFromReader
        Try
            Dim tmp As New ClassProcTasksLog
            ' The assignments convert the reader's Object values implicitly to each property's
            ' type.
            tmp.createDate = r("createDate")
            tmp.createMan = r("createMan")
            tmp.pc = r("pc")
            tmp.pcDesc = r("pcDesc")
            tmp.taskNo = r("taskNo")
            tmp.sn = r("sn")

            Return tmp
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassProcTasksLog) Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassProcTasksLog) Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when opening or querying fails, but an empty list when the query succeeds
    ''' with no matching rows, so callers can tell the two apart.
    ''' </summary>
    Public Function GetListByTaskNo(ByVal dbStr As String, ByVal taskNo As String) As List(Of ClassProcTasksLog) Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    Public Function GetListByTaskNo(ByVal sqlCon As IDbConnection, ByVal taskNo As String) As List(Of ClassProcTasksLog) Implements InterfaceSqlCommon(Of ClassProcTasksLog).GetListByFlag
        Try
            ' The value is trimmed and its quotes doubled before going into the literal; for
            ' example, "ab'c " becomes 'ab''c' in the WHERE clause.
            Dim sqlstr As String = String.Format("select * from ProcTasksLog where taskNo='{0}'", Trim(taskNo).Replace("'", "''"))
            Dim out As New List(Of ClassProcTasksLog)
            ' The third argument is a label string handed to SqlGetReader along with the
            ' connection and query.
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassProcTasksLogManager_ GetListByTaskNo")
                While r.Read
                    Dim tmp As ClassProcTasksLog = GetClassFromReader(r)
                    ' Rows that GetClassFromReader cannot map come back as Nothing and are
                    ' skipped, so the list can hold fewer items than the query returned.
                    If tmp IsNot Nothing Then
                        out.Add(tmp)
                    End If
                End While
            End Using
            Return out
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for a single insert; callers that already hold an open connection
    ''' can use the other overload directly.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Insert

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Insert
        Try
            With t
                ' The column list omits sn and the value for createDate is Now() at insert time,
                ' formatted by String.Format as text inside quotes; the object's createDate and sn
                ' are not sent.
                Dim sqlstr As String = String.Format("INSERT INTO ProcTasksLog  " &
                  " (taskNo, pcDesc, pc, createDate, createMan) " &
                  " VALUES ('{0}','{1}',{2},'{3}','{4}')", Trim(.taskNo).Replace("'", "''"), Trim(.pcDesc).Replace("'", "''"), .pc, Now(), Trim(.createMan).Replace("'", "''"))

                ' The object t is not changed here, so its sn still holds whatever it held before
                ' the insert.
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Insert")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Opens a connection, delegates to the connection overload, and returns -1 on any exception.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassProcTasksLog) As Integer Implements InterfaceSqlCommon(Of ClassProcTasksLog).Update
        Try
            With t
                ' Only pc and pcDesc change; taskNo, createMan and createDate stay as stored. For
                ' pc 3, pcDesc "ok" and sn 12 the text is UPDATE ProcTasksLog SET pc =3, pcDesc
                ' ='ok' where sn ='12', with sn quoted unlike in Delete.
                Dim sqlstr As String = String.Format("UPDATE ProcTasksLog " &
                 " SET   pc ={0}, pcDesc ='{1}' where sn ='{2}'", .pc, Trim(.pcDesc).Replace("'", "''"), .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Does the same update as Update but takes pc, pcDesc and sn as separate values, so no
    ''' ClassProcTasksLog object is needed.
    ''' </summary>
    Public Function UpdatePCBySn(ByVal dbStr As String, ByVal pc As Integer, ByVal pcDesc As String, ByVal sn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdatePCBySn(sqlCon, pc, pcDesc, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ UpdatePCBySn")
        End Try
        Return -1
    End Function
    Public Function UpdatePCBySn(ByVal sqlCon As IDbConnection, ByVal pc As Integer, ByVal pcDesc As String, ByVal sn As Integer) As Integer
        Try
            ' Builds the same statement as Update, including the quoted sn and the trimmed,
            ' quote-doubled pcDesc.
            Dim sqlstr As String = String.Format("UPDATE ProcTasksLog " &
                 " SET   pc ={0}, pcDesc ='{1}' where sn ='{2}'", pc, Trim(pcDesc).Replace("'", "''"), sn)
            Return SqlExecuteNonQuery(sqlCon, sqlstr)

        Catch ex As Exception
            ' Failures are logged under this method's own label, and the caller receives -1.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksLogManager_ UpdatePCBySn")
        End Try
        Return -1
    End Function
End Class
