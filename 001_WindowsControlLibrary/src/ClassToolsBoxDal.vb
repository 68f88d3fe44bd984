' Provides data access for the toolsBox table plus an in-memory cache of boxes keyed by
' controllerID. The constructor can fill the cache with the boxes of one orgCode, and
' InitToolsBoxByOrgCode rebuilds it by swapping in a new table. IsContainsToolsBox falls back to
' the database on a cache miss and caches the hit, while the sn lookup reads the cache only. Most
' operations come in pairs: the connection-string overload opens a connection and delegates to the
' IDbConnection overload, which formats SQL text and runs it through SqlExecuteNonQuery or
' SqlGetReader. Failures are logged and turned into -1 or Nothing, and private adapters map
' InterfaceSqlCommon members onto these methods.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary

Partial Public Class ClassToolsBoxManager
    Implements InterfaceSqlCommon(Of ClassToolsBox)

    ''' <summary>
    ''' Read only by the constructor to decide whether to preload the cache.
    ''' </summary>
    Private _isEnableHash As Boolean
    Private _dbStr As String
    ''' <summary>
    ''' The Synchronized wrapper makes single reads and writes thread-safe, but enumeration still
    ''' needs a lock on SyncRoot; InitToolsBoxByOrgCode replaces the whole reference.
    ''' </summary>
    Dim toolsBoxHash As Hashtable = System.Collections.Hashtable.Synchronized(New Hashtable)
    Private _orgCode As String = ""
    ''' <summary>
    ''' With isEnableHash False the cache starts empty and is filled one box at a time by
    ''' IsContainsToolsBox.
    ''' </summary>
    Sub New(isEnableHash As Boolean, dbStr As String, orgCode As String)
        Me._isEnableHash = isEnableHash
        Me._dbStr = dbStr
        _orgCode = orgCode
        If isEnableHash Then
            InitToolsBoxByOrgCode()
        End If

    End Sub
    ''' <summary>
    ''' 表示只对orgcode下的工具柜进行缓存。不对所有的工具柜进行缓存、dtmHash 定时轮询数据库时，获取用的方法
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitToolsBoxByOrgCode()
        ' Filling a separate table and assigning it at the end lets concurrent lookups keep using
        ' the old cache meanwhile; if the query fails and returns Nothing, the cache is still
        ' replaced, by an empty table.
        Try
            Dim newHash As Hashtable = System.Collections.Hashtable.Synchronized(New Hashtable)
            Dim list = GetListByOrgCode(_dbStr, _orgCode)
            If list IsNot Nothing Then
                For Each c In list
                    ' A repeated controllerID overwrites the earlier box, so the last row read
                    ' is kept.
                    newHash(c.controllerID) = c
                Next
            End If
            toolsBoxHash = newHash

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ InitToolsBoxByOrgCode")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the box itself, or Nothing when neither the cache nor the database has it. A
    ''' database hit is cached even if its orgCode differs from _orgCode, but misses are not cached,
    ''' so an unknown ID queries the database on every call. For example, an uncached "A1" found in
    ''' the database is stored, and the next call for "A1" is served from the cache.
    ''' </summary>
    Public Function IsContainsToolsBox(controllerID As String) As ClassToolsBox
        Dim c As ClassToolsBox = toolsBoxHash(controllerID)
        If c IsNot Nothing Then
            Return c
        Else
            c = GetClassByFlag(_dbStr, controllerID)
            If c IsNot Nothing Then
                toolsBoxHash(controllerID) = c
                Return c

            End If
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Searches only the cache with no database fallback and returns the first box whose sn
    ''' matches. Copying the reference into h keeps the scan on one table even if the cache is
    ''' swapped during it.
    ''' </summary>
    Public Function IsContainsToolsBoxByToolsBoxSn(toolsBoxSn As Integer) As ClassToolsBox
        Dim h As Hashtable = toolsBoxHash
        SyncLock h.SyncRoot
            For Each td As ClassToolsBox In h.Values
                If td.sn = toolsBoxSn Then
                    Return td
                End If
            Next
        End SyncLock
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps the reader's current row by column name with implicit conversions; a missing column or
    ''' failed conversion is logged and yields Nothing, which the list readers skip.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassToolsBox Implements InterfaceSqlCommon(Of ClassToolsBox).GetClassFromReader
        Try

            Dim result As ClassToolsBox = New ClassToolsBox() With {
                            .boxId = r.Item("boxId"),
                            .sn = r.Item("sn"),
                            .boxName = r.Item("boxName"),
                            .controllerID = r.Item("controllerID"),
                            .boxType = r.Item("boxType"),
                            .orgCode = r.Item("orgCode")
            }
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetClassFromReader")
        End Try
        Return Nothing

    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Insert
        Dim sqlstr As String
        Try
            With t
                ' Converting to Integer puts the enum's numeric value into the SQL text, because
                ' formatting the enum directly would insert its name.
                Dim boxTypeInt As Integer = .boxType
                ' sn is not inserted. Strings are trimmed and single quotes doubled, so a name
                ' like box's becomes 'box''s' inside the literal.
                sqlstr = String.Format("INSERT INTO toolsBox  (boxId, boxName, controllerID, boxType, orgCode) VALUES   ({0},'{1}','{2}',{3},'{4}')",
               .boxId, Trim(.boxName).Replace("'", "''"), Trim(.controllerID).Replace("'", "''"), boxTypeInt, Trim(.orgCode).Replace("'", "''"))
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Insert")
        End Try
        ' -1 signals an exception, as distinct from whatever count SqlExecuteNonQuery returned.
        Return -1
    End Function
    ''' <summary>
    ''' Owns its connection, which the Using block disposes after the delegated call returns or
    ''' throws.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Update
        Dim sqlstr As String
        Try
            With t
                Dim boxTypeInt As Integer = .boxType
                ' Rewrites every column of the row whose sn equals t.sn; sn itself is only the
                ' key, so a default sn of -1 targets where sn=-1.
                sqlstr = String.Format(" UPDATE  toolsBox  SET boxId ={0}, boxName ='{1}', controllerID ='{2}', boxType ={3}, orgCode ='{4}' where sn={5}",
              .boxId, Trim(.boxName).Replace("'", "''"), Trim(.controllerID).Replace("'", "''"), boxTypeInt, Trim(.orgCode).Replace("'", "''"), .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Update

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only t.sn is used; the other fields of t do not affect which row is deleted.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Delete
        Dim sqlstr As String
        Try
            With t
                sqlstr = String.Format(" delete from toolsBox  where sn={0}",
              .sn)
                Return SqlExecuteNonQuery(sqlCon, sqlstr)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(dbStr As String, t As ClassToolsBox) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).Delete

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The connection-string form of the interface's DeleteByFlag, where the flag is the sn; the
    ''' logged label reads DeleteBySn.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Issues the same statement as Delete but takes the sn directly instead of a box.
    ''' </summary>
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Int32

        Try
            Dim sqlstr = String.Format(" delete from toolsBox  where sn={0}",
               sn)
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Int32 Implements InterfaceSqlCommon(Of ClassToolsBox).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

    ''' <summary>
    ''' Private adapters like this one expose the public methods through InterfaceSqlCommon; this
    ''' one routes the integer GetListByFlag to GetListByBoxId.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, boxId As Integer) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Return GetListByBoxId(sqlCon, boxId)
    End Function

    Public Function GetListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassToolsBox)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(dbStr As String, orgCode As String) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Return GetListByOrgCode(dbStr, orgCode)
    End Function

    ''' <summary>
    ''' Returns an empty list when no row matches and Nothing only on an exception, so callers such
    ''' as InitToolsBoxByOrgCode can tell "none" from "failed". The table name goes in through
    ''' placeholder {1}, and only orgCode is quoted.
    ''' </summary>
    Public Function GetListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassToolsBox)
        Try
            Dim sqlstr As String = String.Format(" select * from {1}  where orgCode='{0}'", Trim(orgCode).Replace("'", "''"), "toolsBox")
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassToolsBoxManager_ GetListByOrgCode")
                Dim result As List(Of ClassToolsBox) = New List(Of ClassToolsBox)
                While sqlreader.Read()
                    Dim module1 As ClassToolsBox = GetClassFromReader(sqlreader)
                    If (module1 IsNot Nothing) Then
                        result.Add(module1)
                    End If
                End While
                Return result

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, orgCode As String) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Return GetListByOrgCode(sqlCon, orgCode)
    End Function

    Public Function GetListByTaskNo(dbStr As String, taskNo As String) As List(Of ClassToolsBox)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The joins run toolsBox to toolsSite by toolsBoxSn and then to ProcTasksTools by toolsSn,
    ''' giving one row per matching tool. A box holding two tools of the same task therefore appears
    ''' twice, and duplicates are not removed.
    ''' </summary>
    Public Function GetListByTaskNo(sqlCon As IDbConnection, taskNo As String) As List(Of ClassToolsBox)
        Try
            Dim sqlstr As String = String.Format(" SELECT   toolsBox.* 
FROM   toolsBox    INNER JOIN
                toolsSite ON toolsSite.toolsBoxSn = toolsBox.sn  INNER JOIN 
			    ProcTasksTools ON toolsSite.toolsSn = ProcTasksTools.toolsSn
                where ProcTasksTools.taskNo='{0}'", Trim(taskNo).Replace("'", "''"))
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassToolsBoxManager_ GetListByTaskNo")
                Dim result As List(Of ClassToolsBox) = New List(Of ClassToolsBox)
                While sqlreader.Read()
                    Dim module1 As ClassToolsBox = GetClassFromReader(sqlreader)
                    If (module1 IsNot Nothing) Then
                        result.Add(module1)
                    End If
                End While
                Return result

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The lookup IsContainsToolsBox uses on a cache miss; it opens a connection per call.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, controllerID As String) As ClassToolsBox Implements InterfaceSqlCommon(Of ClassToolsBox).GetClassByFlag

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByControllerID(sqlCon, controllerID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetClassByControllerID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns on the first Read, so only the first row for a controllerID is used; with no rows
    ''' the loop is skipped and Nothing is returned. Returning inside Using still disposes the
    ''' reader.
    ''' </summary>
    Public Function GetClassByControllerID(sqlCon As IDbConnection, controllerID As String) As ClassToolsBox
        Try
            Dim sqlstr As String = String.Format(" select * from {1}  where controllerID='{0}'", Trim(controllerID).Replace("'", "''"), "toolsBox")
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassToolsBoxManager_ GetClassByControllerID")
                While sqlreader.Read()
                    Return GetClassFromReader(sqlreader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetClassByControllerID")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, controllerID As String) As ClassToolsBox Implements InterfaceSqlCommon(Of ClassToolsBox).GetClassByFlag
        Return GetClassByControllerID(sqlCon, controllerID)
    End Function

    ''' <summary>
    ''' Also implements the interface's GetClassByFlag for an integer flag, here meaning boxId.
    ''' </summary>
    Public Function GetClassByBoxId(dbStr As String, boxId As Integer) As ClassToolsBox Implements InterfaceSqlCommon(Of ClassToolsBox).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByBoxId(sqlCon, boxId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetClassByBoxId")
        End Try
        Return Nothing

    End Function
    Public Function GetClassByBoxId(sqlCon As IDbConnection, boxId As Integer) As ClassToolsBox
        Try
            ' boxId is an Integer, so it is formatted unquoted with no escaping needed.
            Dim sqlstr As String = String.Format(" select * from {1}  where boxId={0}", boxId, "toolsBox")
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassToolsBoxManager_ GetClassByBoxId")
                While sqlreader.Read()
                    Return GetClassFromReader(sqlreader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassToolsBoxManager_ GetClassByBoxId")
        End Try
        Return Nothing

    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, boxId As Integer) As ClassToolsBox Implements InterfaceSqlCommon(Of ClassToolsBox).GetClassByFlag
        Return GetClassByBoxId(sqlCon, boxId)
    End Function
End Class
''' <summary>
''' Serializable row object for toolsBox. Empty strings and -1 act as "not set" defaults, for
''' example on a new box before Insert.
''' </summary>
<Serializable()>
Public Class ClassToolsBox
    Public Property orgCode As String = ""
    Public Property boxType As EnumToolsBoxType = EnumToolsBoxType.智能工具柜
    Public Property controllerID As String = ""
    Public Property boxName As String = ""
    ''' <summary>
    ''' boxId and sn stay -1 unless filled from a row or by the caller, and Update and Delete key on
    ''' sn.
    ''' </summary>
    Property boxId As Integer = -1
    Property sn As Integer = -1
End Class
