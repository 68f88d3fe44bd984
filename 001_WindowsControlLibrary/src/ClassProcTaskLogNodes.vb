' Reads and writes rows of the ProcTaskLogNodes table, where each row records a log text and a
' flow-node state for a task number. Most operations come in two overloads: one takes a connection
' string, opens a connection with GetIDbConntion, and hands it to the overload that takes an open
' IDbConnection, which builds the SQL text and runs it through SqlExecuteNonQuery or SqlGetReader.
' Rows are turned into ClassProcTaskLogNodes objects by GetClassFromReader. Failures are logged
' through ClassMyLog and reported as -1 for writes or Nothing for reads.
Imports NetLibrary
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data
Imports CommonDll
''' <summary>
''' Write methods return the affected-row count from SqlExecuteNonQuery, or -1 after logging an
''' exception. Read methods return Nothing after logging an exception.
''' </summary>
Public Class ClassProcTaskLogNodesManager
    Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes)
    ''' <summary>
    ''' The Using block disposes the connection once the inner call returns. The inner overload
    ''' catches its own SQL errors, so this Catch mainly sees failures to create or open the
    ''' connection.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletion is keyed only on t.sn. An object that keeps its default sn of -1 targets sn=-1.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Delete
        Try
            Dim cmdStr As String = String.Format("delete from ProcTaskLogNodes where sn={0}", t.sn)
            Return SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Private explicit implementations like this one let interface callers reach the public,
    ''' plainly named methods. Here the flag argument is treated as sn.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The connection must already be open and stays owned by the caller.
    ''' </summary>
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer
        Try
            Dim cmdStr As String = String.Format("delete from ProcTaskLogNodes where sn={0}", sn)
            Return SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassProcTaskLogNodes Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassProcTaskLogNodes
        Return Nothing
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassProcTaskLogNodes Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetClassByFlag

        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function

    Public Function GetClassByTaskNoNotUse(dbStr As String, taskNo As String) As ClassProcTaskLogNodes
        Return Nothing
    End Function
    Private Function GetClassByFlag(dbStr As String, taskNo As String) As ClassProcTaskLogNodes Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetClassByFlag

        Return GetClassByTaskNoNotUse(dbStr, taskNo)
    End Function
    Public Function GetClassByTaskNoNotUse(sqlCon As IDbConnection, taskNo As String) As ClassProcTaskLogNodes
        Return Nothing
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, taskNo As String) As ClassProcTaskLogNodes Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetClassByFlag

        Return GetClassByTaskNoNotUse(sqlCon, taskNo)
    End Function
    ''' <summary>
    ''' Every listed column must be present and non-null, because the casts throw on DBNull. In that
    ''' case the exception is logged and Nothing is returned rather than a partly filled object.
    ''' currentState is read as a number and cast to EnumHumanActFlowNode.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassProcTaskLogNodes Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetClassFromReader
        Try
            Dim retClass As New ClassProcTaskLogNodes() With {
                .createDate = CDate(r("createDate")),
                .currentState = CType(r("currentState"), EnumHumanActFlowNode),
                .logNode = CType(r("logNode"), String),
                .taskNo = CType(r("taskNo"), String),
                .sn = CType(r("sn"), Integer)
            }
            Return retClass
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassProcTaskLogNodes) Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassProcTaskLogNodes)
        Return Nothing
    End Function

    Private Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassProcTaskLogNodes) Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetListByFlag

        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    Public Function GetListByTaskNo(dbStr As String, taskNo As String) As List(Of ClassProcTaskLogNodes)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(dbStr As String, taskNo As String) As List(Of ClassProcTaskLogNodes) Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetListByFlag

        Return GetListByTaskNo(dbStr, taskNo)
    End Function
    ''' <summary>
    ''' Returns every row whose taskNo matches. When no row matches, the result is an empty list;
    ''' Nothing is returned only when an exception occurs. Callers can use this difference to tell
    ''' "no rows" from "error".
    ''' </summary>
    Public Function GetListByTaskNo(sqlCon As IDbConnection, taskNo As String) As List(Of ClassProcTaskLogNodes)
        Try
            ' taskNo is trimmed and each single quote is doubled before it is placed inside the
            ' quoted literal. For example, "  T'01 " becomes T''01, giving where taskNo='T''01'.
            ' VB's Trim turns Nothing into an empty string.
            Dim cmdStr As String = String.Format("select * from ProcTaskLogNodes where taskNo='{0}'", Trim(taskNo).Replace("'", "''"))
            Dim retClass As New List(Of ClassProcTaskLogNodes)
            Using reader As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassProcTaskLogNodesManager_ GetListByTaskNo")
                While reader.Read()
                    Dim tmpClass As ClassProcTaskLogNodes = GetClassFromReader(reader)
                    ' Rows that GetClassFromReader cannot convert come back as Nothing. They are
                    ' left out, so the list can hold fewer items than the reader returned.
                    If tmpClass IsNot Nothing Then
                        retClass.Add(tmpClass)
                    End If
                End While
            End Using
            Return retClass
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, taskNo As String) As List(Of ClassProcTaskLogNodes) Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).GetListByFlag

        Return GetListByTaskNo(sqlCon, taskNo)
    End Function

    Public Function Insert(dbStr As String, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' sn is not written, so any value in t.sn is ignored on insert. createDate is taken from Now()
    ''' at the time of the call, not from t.createDate. Now() is inserted as its default text form
    ''' under the current culture.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Insert
        Try
            Dim tmpClass As ClassProcTaskLogNodes = t
            ' The enum is stored as its underlying integer, which is why {2} is not quoted in the
            ' SQL.
            Dim currentStatetmp As Integer = t.currentState
            Dim cmdStr As String = String.Format("INSERT INTO ProcTaskLogNodes " +
                                                  "  (taskNo, logNode, currentState, createDate) " +
                                                  " VALUES ('{0}','{1}',{2},'{3}')",
                                                  Trim(tmpClass.taskNo).Replace("'", "''"),
                                                  Trim(tmpClass.logNode).Replace("'", "''"),
                                                  currentStatetmp,
                                                  Now())
            Return SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The row is chosen by t.sn. taskNo, logNode and currentState are overwritten from t, with the
    ''' same trimming and quote doubling as Insert. createDate is reset to the current time on every
    ''' update.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassProcTaskLogNodes) As Integer Implements InterfaceSqlCommon(Of ClassProcTaskLogNodes).Update
        Try
            Dim tmpClass As ClassProcTaskLogNodes = t
            Dim currentStatetmp As Integer = tmpClass.currentState
            Dim cmdStr As String = String.Format("UPDATE ProcTaskLogNodes " +
                                                  " SET taskNo ='{0}', logNode ='{1}'" +
                                                  ",currentState ={2}, createDate ='{3}'" +
                                                  " where sn ={4}",
                                                  Trim(tmpClass.taskNo).Replace("'", "''"),
                                                  Trim(tmpClass.logNode).Replace("'", "''"),
                                                  currentStatetmp,
                                                  Now(),
                                                  tmpClass.sn)
            Return SqlExecuteNonQuery(sqlCon, cmdStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ Update")
        End Try
        Return -1
    End Function
    Public Function GetClassByTaskNoCurrentState(dbStr As String, taskNo As String, CurrentState As EnumHumanActFlowNode) As ClassProcTaskLogNodes
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTaskNoCurrentState(sqlCon, taskNo, CurrentState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ GetClassByTaskNoCurrentState")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up a single row by task number and node state. If several rows match, the first one
    ''' the reader returns is used; if none match, the result is Nothing.
    ''' </summary>
    Public Function GetClassByTaskNoCurrentState(sqlCon As IDbConnection, taskNo As String, CurrentState As EnumHumanActFlowNode) As ClassProcTaskLogNodes
        Try
            Dim currentStatetmp As Integer = CurrentState
            Dim cmdStr As String = String.Format("select * from ProcTaskLogNodes where taskNo='{0}' and currentState={1}", Trim(taskNo).Replace("'", "''"), currentStatetmp)
            Using reader As IDataReader = SqlGetReader(sqlCon, cmdStr, "ClassProcTaskLogNodesManager_ GetClassByTaskNoCurrentState")
                ' Returning inside the loop stops after the first row. The Using blocks still
                ' dispose the reader on the way out.
                While reader.Read()
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTaskLogNodesManager_ GetClassByTaskNoCurrentState")
        End Try
        Return Nothing
    End Function

End Class
''' <summary>
''' In-memory form of one ProcTaskLogNodes row, filled by GetClassFromReader and written by Insert
''' and Update.
''' </summary>
Public Class ClassProcTaskLogNodes
    ''' <summary>
    ''' -1 marks an object that has not yet been loaded from a row.
    ''' </summary>
    Public Property sn As Integer = -1    '主键
    '任务单号
    Public Property taskNo As String = ""    '任务单号
    Public Property logNode As String = ""    '日志
    Public Property currentState As EnumHumanActFlowNode = EnumHumanActFlowNode.未知    '当前节点
    Public Property createDate As DateTime = Now    '创建日期

End Class
''' <summary>
''' Holds a richer work-log entry: door event, switch state, tools, materials, alerts and people for
''' a task. None of the manager methods above read or write it.
''' </summary>
Public Class ClassProcTaskLogNode
    '工作日志
    Public Property createDate As DateTime = Now   '日志发生时间
    Public Property ocState As EnumJdqStatus = EnumJdqStatus.未知  '日志开关量状态
    Public Property doorType As EnumDoorType = EnumDoorType.未知  '动火监护动作类型（入门 出门）
    Public Property doorName As String = ""   '门名称
    ''' <summary>
    ''' Every list property is created per instance, so the lists start empty rather than Nothing.
    ''' </summary>
    Public Property toolsList As New List(Of ClassToolsTable) From {} '工具
    Public Property materialList As New List(Of ClassMaterialTable) From {} '材料
    Public Property alertList As New List(Of ClassAlertMsg)    '警告播报信息
    Public Property currentState As EnumHumanActFlowNode = EnumHumanActFlowNode.未知   '任务当前节点状态
    '工作人员List（）编号List
    Public Property personList As New List(Of String) From {}
    Public Property manager As String = ""    '(施工项目负责人)，
    '工作任务要素
    Public Property taskNo As String = ""     '工作票号

    Public Property taskName As String = ""   '工作名称（工作任务）

End Class
