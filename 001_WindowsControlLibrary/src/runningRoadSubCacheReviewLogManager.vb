' Persists runningRoadSubCacheReviewLog rows, each tied to a sub-cache through subCacheSn. It
' follows the same pattern as the sub-cache manager: literal SQL with quotes doubled for writes, a
' parameterized single-column update, and NetLibrary.ModuleSql helpers for reads. Queries by
' logistics code walk from the log through runningRoadSubCache and runningRoadCacheLink to
' runningRoadCache, so a log appears there only when those link rows exist. Insert, Update, Delete
' and UpdateByColumn log failures and return -1, while the lookups and DeleteByFlag have no Try
' block.
Imports System.Data
Imports CommonDll
Imports System.Data.SqlClient

''' <summary>
''' runningRoadSubcache 表的操作方法
''' </summary>
Partial Public Class runningRoadSubCacheReviewLogManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog)

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of runningRoadSubCacheReviewLog) Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of runningRoadSubCacheReviewLog)(sqlConn, cmdTxt, tag)
    End Function


    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of runningRoadSubCacheReviewLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(r As System.Data.IDataReader) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of runningRoadSubCacheReviewLog)(r, "runningRoadSubCacheReviewLogManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Strings are trimmed and quote-doubled, subCacheSn is written as a bare number, and both
    ''' dates go straight into quotes in their default text form. Returns the row count, or -1 after
    ''' logging.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As runningRoadSubCacheReviewLog) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).Insert
        Try
            Dim obj As runningRoadSubCacheReviewLog = t
            ' The Integer copy makes {7} format as the status number rather than the enum member
            ' name.
            Dim reviewStatus As Integer = obj.reviewStatus
            Dim sqlstr As String = String.Format("INSERT INTO runningRoadSubCacheReviewLog
                (subCacheSn, oldVno, newVno, createDate, reviewDate, reviewPerson, suggestion,reviewStatus)
VALUES   ({0},'{1}','{2}','{3}','{4}','{5}','{6}',{7})", obj.subCacheSn, Replace(Trim(obj.oldVno), "'", "''"), Replace(Trim(obj.newVno), "'", "''"), obj.createDate, obj.reviewDate, Replace(Trim(obj.reviewPerson), "'", "''"), Replace(Trim(obj.suggestion), "'", "''"), reviewStatus)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "runningRoadSubCacheReviewLogManager_ Insert")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' Overwrites every column, createDate included, for the row with obj.sn. Unlike the sub-cache
    ''' Update, reviewDate is taken from the object.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As runningRoadSubCacheReviewLog) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).Update
        Try
            Dim obj As runningRoadSubCacheReviewLog = t
            Dim reviewStatus As Integer = obj.reviewStatus
            Dim sqlstr As String = String.Format("UPDATE  runningRoadSubCacheReviewLog
SET         subCacheSn ={0}, oldVno ='{1}', newVno ='{2}', createDate ='{3}', 
reviewDate ='{4}', reviewPerson ='{5}', suggestion ='{6}',reviewStatus={7}  where sn={8}", obj.subCacheSn, Replace(Trim(obj.oldVno), "'", "''"), Replace(Trim(obj.newVno), "'", "''"), Trim(obj.createDate), Trim(obj.reviewDate), Replace(Trim(obj.reviewPerson), "'", "''"), Replace(Trim(obj.suggestion), "'", "''"), reviewStatus, obj.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "runningRoadSubCacheReviewLogManager_ Update")
        End Try
        Return (-1)
    End Function
    ''' <summary>
    ''' Same parameterized single-column update as the sub-cache manager: the column name is
    ''' bracket-quoted, and the value and sn are passed as parameters.
    ''' </summary>
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim sqlstr As String = String.Format("UPDATE  runningRoadSubCacheReviewLog SET {0} =@colVal  where sn=@sn", QuoteColumnName(colName))
            Return ExecuteColumnUpdate(sqlCon, sqlstr, Trim(colVal), sn)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "runningRoadSubCacheReviewLogManager_ UpdateByColumn")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' Doubles any closing bracket so a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function QuoteColumnName(colName As String) As String
        Return "[" & Trim(colName).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Opens the connection only if it is not open and closes only a connection it opened itself.
    ''' </summary>
    Private Shared Function ExecuteColumnUpdate(sqlCon As IDbConnection, sqlstr As String, colVal As String, sn As Integer) As Integer
        Dim opened As Boolean = False
        If sqlCon.State <> ConnectionState.Open Then
            sqlCon.Open()
            opened = True
        End If
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlstr
                Dim pVal As IDbDataParameter = cmd.CreateParameter()
                pVal.ParameterName = "@colVal"
                pVal.Value = If(colVal, "")
                cmd.Parameters.Add(pVal)
                Dim pSn As IDbDataParameter = cmd.CreateParameter()
                pSn.ParameterName = "@sn"
                pSn.Value = sn
                cmd.Parameters.Add(pSn)
                Return cmd.ExecuteNonQuery()
            End Using
        Finally
            If opened Then sqlCon.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes by t.sn only; a missing row gives 0.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As runningRoadSubCacheReviewLog) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).Delete
        Try
            Dim sqlstr As String = String.Format("delete from runningRoadSubCacheReviewLog where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "runningRoadSubCacheReviewLogManager_ Delete")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' No Try block, so an exception thrown here reaches the caller.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).DeleteByFlag
        Dim sqlstr As String = String.Format("delete from runningRoadSubCacheReviewLog where sn={0}", sn)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
    End Function

    ''' <summary>
    ''' Public overload that returns all logs for one sub-cache sn.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, subCacheSn As Integer) As List(Of runningRoadSubCacheReviewLog) Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetListByFlag
        Dim sqlstr As String = String.Format("select * from runningRoadSubCacheReviewLog where subCacheSn={0}", subCacheSn)
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of runningRoadSubCacheReviewLog)(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetListBySubCacheSn")
    End Function

    Public Function GetListByReviewPerson(sqlCon As IDbConnection, reviewPerson As String) As List(Of runningRoadSubCacheReviewLog)
        ' Exact match on reviewPerson after doubling quotes.
        Dim sqlstr As String = String.Format("select * from runningRoadSubCacheReviewLog where reviewPerson='{0}'", Replace(reviewPerson, "'", "''"))
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of runningRoadSubCacheReviewLog)(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetListByReviewPerson")
    End Function

    ''' <summary>
    ''' This private String overload is also bound to GetListByFlag and forwards to
    ''' GetListByReviewPerson.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, reviewPerson As String) As List(Of runningRoadSubCacheReviewLog) Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetListByFlag
        Return Me.GetListByReviewPerson(sqlCon, reviewPerson)
    End Function

    ''' <summary>
    ''' 查询创建人为指定值 的查询
    ''' </summary>
    ''' <param name="reviewStatus"> 审核状态 </param>
    Public Function GetListByPublisher(sqlCon As IDbConnection, reviewStatus As EnumReviewStatus, logisticsCode As String) As List(Of runningRoadSubCacheReviewLog)
        ' Filters on an exact match of the parent cache's logistics code and on the log's own
        ' reviewStatus. Each filter is skipped when the code is empty or the status is
        ' EnumReviewStatus.所有状态. A log whose sub-cache has several links to matching caches is
        ' returned once per link.
        Dim sReviewStatus As Integer = reviewStatus
        logisticsCode = NetLibrary.ModuleSql.FormatQueryPara(logisticsCode)
        Dim sqlstr As String = "SELECT   runningRoadSubCacheReviewLog.*
FROM      runningRoadSubCacheReviewLog INNER JOIN
                runningRoadSubCache ON runningRoadSubCacheReviewLog.subCacheSn = runningRoadSubCache.sn INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn"
        Dim where As New List(Of String)
        If logisticsCode.Length > 0 Then
            where.Add(String.Format(" runningRoadCache.logisticsCode='{0}' ", logisticsCode))
        End If
        If reviewStatus <> EnumReviewStatus.所有状态 Then
            where.Add(String.Format(" runningRoadSubCacheReviewLog.reviewStatus={0} ", sReviewStatus))
        End If
        If where.Count > 0 Then
            ' Each fragment starts and ends with a space, so the bare and joining them is
            ' separated from its neighbours.
            sqlstr = String.Format(" {0} where {1}", sqlstr, String.Join("and", where))
        End If
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of runningRoadSubCacheReviewLog)(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetListByPublisher")

    End Function

    ''' <summary>
    ''' 获取指定运输节点任务的登记记录
    ''' </summary>
    ''' <param name="reviewStatus"> 审核状态 </param>
    ''' <param name="creator"> 运输节点</param>
    Public Function GetListBySubcacheCreator(sqlCon As IDbConnection, reviewStatus As EnumReviewStatus, creator As String) As List(Of runningRoadSubCacheReviewLog)
        ' Only the sub-cache join is needed because creator is read from runningRoadSubCache. With
        ' neither filter set, every log that has a matching sub-cache is returned.
        Dim sReviewStatus As Integer = reviewStatus
        creator = NetLibrary.ModuleSql.FormatQueryPara(creator)
        Dim sqlstr As String = "SELECT   runningRoadSubCacheReviewLog.* 
FROM      runningRoadSubCacheReviewLog INNER JOIN
                runningRoadSubCache ON runningRoadSubCacheReviewLog.subCacheSn = runningRoadSubCache.sn "
        Dim where As New List(Of String)
        If creator.Length > 0 Then
            where.Add(String.Format(" runningRoadSubCache.creator='{0}' ", creator))
        End If
        If reviewStatus <> EnumReviewStatus.所有状态 Then
            where.Add(String.Format(" runningRoadSubCacheReviewLog.reviewStatus={0} ", sReviewStatus))
        End If
        If where.Count > 0 Then
            sqlstr = String.Format(" {0} where {1}", sqlstr, String.Join("and", where))
        End If
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of runningRoadSubCacheReviewLog)(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetListBySubcacheCreator")


    End Function

    ''' <summary>
    ''' Looks up a log by its own sn, not by subCacheSn.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As runningRoadSubCacheReviewLog
        Dim sqlstr As String = String.Format("select * from runningRoadSubCacheReviewLog where sn={0}", id)
        Return GetClassFromReader(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetClassById")
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function

    ''' <summary>
    ''' Returns the newest log for a sub-cache, ordered by createDate.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, subCacheSn As Integer) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetLast
        Dim sqlstr As String = String.Format("select top 1 * from runningRoadSubCacheReviewLog where subCacheSn={0}  order by createDate desc", subCacheSn)
        Return GetClassFromReader(sqlCon, sqlstr, "runningRoadSubCacheReviewLogManager_ GetLast")
    End Function

End Class
