' Stores and reads rows of RunningRoadCacheLink, where each row ties a cache (cacheSn) to a
' receiver and a sub-cache (subCacheSn). It follows the same pattern as the cache manager: SQL
' text is built with String.Format and run or mapped by NetLibrary helpers. Insert, Update,
' UpdateByColumn and Delete log any exception and return -1. DeleteByFlag and DeleteBy have no
' Try, so their exceptions reach the caller. Rows can be read by sn, by subCacheSn, by the cacheSn
' and receiver pair, or as the newest row for a receiver.
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassRunningRoadCacheLinkManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink)

    ''' <summary>
    ''' 通过 Select 语句查询数据库，将查询数据放入List中
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadCacheLink) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetListFromReader
        ' Row mapping is done by the generic NetLibrary helper; tag names the caller for its
        ' logging.
        Return NetLibrary.GetListFromDataReader(Of ClassRunningRoadCacheLink)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' 通过 select 语句读取一行数据为一个class，null表示错误
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadCacheLink Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetClassFromReader
        Return NetLibrary.GetClassFromDataReader(Of ClassRunningRoadCacheLink)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' 从datareader中读取一个class，null表示错误
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(r As System.Data.IDataReader) As ClassRunningRoadCacheLink Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetClassFromReader

        ' Fixed tag for readers already opened by the caller.
        Return NetLibrary.GetClassFromDataReader(Of ClassRunningRoadCacheLink)(r, "ClassRunningRoadCacheLinkManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' 插入单条记录,失败返回-1
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCacheLink) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).Insert
        Try

            Dim tmpCacheLink As ClassRunningRoadCacheLink = t
            ' All three values are integers, so they are written without quotes; sn is not in the
            ' column list.
            Dim cmdtxt As String = String.Format("INSERT INTO runningRoadCacheLink
                ( cacheSn, receiver, subCacheSn)
VALUES   ({0}, {1}, {2})", tmpCacheLink.cacheSn, tmpCacheLink.receiver, tmpCacheLink.subCacheSn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheLinkManager_ Insert")
        End Try

        Return -1
    End Function
    ''' <summary>
    '''  更新记录
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCacheLink) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).Update

        Try
            Dim tmpCacheLink As ClassRunningRoadCacheLink = t
            ' Rewrites cacheSn, receiver and subCacheSn of the row whose sn equals t.sn.
            Dim cmdtxt As String = String.Format("UPDATE  runningRoadCacheLink
SET         cacheSn ={0}, receiver ={1}, subCacheSn ={2}  where sn={3}", tmpCacheLink.cacheSn, tmpCacheLink.receiver, tmpCacheLink.subCacheSn, tmpCacheLink.sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheLinkManager_ Update")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' 通过字段名修改相应的值
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="colName">字段名</param>
    ''' <param name="colVal">值</param>
    ''' <param name="sn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateByColumn(sqlCon As System.Data.IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            ' The column name is bracketed with "]" doubled, and the value is always quoted as
            ' text. Example: colName "receiver", colVal "7", sn 2 gives SET [receiver] ='7' where
            ' sn=2.
            Dim commandTxt As String = String.Format("UPDATE  RunningRoadCacheLink SET [{0}] ='{1}'  where sn={2}", colName.Replace("]", "]]"), Trim(colVal).Replace("'", "''"), sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, commandTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheLinkManager_ UpdateByColumn")
        End Try

        Return -1
    End Function

    Public Function Delete(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCacheLink) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).Delete

        Try
            ' Only t.sn is used to choose the row.
            Dim cmdTxt As String = String.Format("delete from RunningRoadCacheLink where sn={0}", t.sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheLinkManager_ Delete")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' 根据 cacheSn 和 receiver 获取一个对象
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="cacheSn"></param>
    ''' <param name="dstCentersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassBy(sqlCon As System.Data.IDbConnection, cacheSn As Integer, dstCentersn As Integer) As WindowsControlLibrary.ClassRunningRoadCacheLink
        ' Looks the row up by the cacheSn and receiver pair. It calls NetLibrary directly rather
        ' than GetClassFromReader, which does the same apart from the tag.
        Dim cmdtxt As String = String.Format("select * from RunningRoadCacheLink where cacheSn={0} and receiver={1}", cacheSn, dstCentersn)

        Return NetLibrary.GetClassFromDataReader(Of ClassRunningRoadCacheLink)(sqlCon, cmdtxt, "ClassRunningRoadCacheLinkManager_ GetClassBy")
    End Function

    Public Function DeleteByFlag(sqlCon As System.Data.IDbConnection, sn As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).DeleteByFlag
        ' Deletes by sn like Delete, but without a Try, so a failure raises an exception instead
        ' of returning -1.
        Dim cmdTxt As String = String.Format("delete from RunningRoadCacheLink where sn={0}", sn)
        Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function DeleteBy(sqlCon As System.Data.IDbConnection, cacheSn As Integer, dstCentersn As Integer) As Integer
        ' Removes every link for the given cacheSn and receiver pair. It has no Try, so exceptions
        ' propagate to the caller.
        Dim cmdTxt As String = String.Format("delete from RunningRoadCacheLink where cacheSn={0} and receiver={1}", cacheSn, dstCentersn)
        Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As List(Of ClassRunningRoadCacheLink) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As String) As List(Of ClassRunningRoadCacheLink) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetClassByFlag(sqlCon As System.Data.IDbConnection, flag As String) As WindowsControlLibrary.ClassRunningRoadCacheLink Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetClassByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetClassBySubCacheSn(sqlCon As System.Data.IDbConnection, id As Integer) As WindowsControlLibrary.ClassRunningRoadCacheLink
        ' Looks the link up by the sub-cache it points to.
        Dim cmdtxt As String = String.Format("select * from RunningRoadCacheLink where subcachesn={0}", id)
        Return GetClassFromReader(sqlCon, cmdtxt, "ClassRunningRoadCacheLinkManager_ GetClassBySubCacheSn")
    End Function

    Public Function GetClassById(sqlCon As System.Data.IDbConnection, id As Integer) As WindowsControlLibrary.ClassRunningRoadCacheLink Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetClassByFlag
        ' Looks the row up by its sn key.
        Dim cmdtxt As String = String.Format("select * from RunningRoadCacheLink where sn={0}", id)
        Return GetClassFromReader(sqlCon, cmdtxt, "ClassRunningRoadCacheLinkManager_ GetClassById")
    End Function

    Public Function GetLast(sqlCon As System.Data.IDbConnection, centersn As Integer) As WindowsControlLibrary.ClassRunningRoadCacheLink Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCacheLink).GetLast
        ' Takes the newest link for the receiver, ordered by the table's createDate column.
        Dim cmtTxt As String = String.Format("select top 1 * from RunningRoadCacheLink where receiver={0} order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, cmtTxt, "ClassRunningRoadCacheLinkManager_ GetLast")
    End Function

End Class

''' <summary>
''' 派发缓存 link表  ，为每个转运中心按进来的顺序编号
''' </summary>
''' <remarks></remarks>
Public Class ClassRunningRoadCacheLink
    ''' <summary>
    ''' Key used by Update, UpdateByColumn, Delete, DeleteByFlag and GetClassById.
    ''' </summary>
    Public Property sn As Integer
    ''' <summary>
    ''' 与cache表关联的索引
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property cacheSn As Integer
    ''' <summary>
    ''' Matched against the dstCentersn argument in GetClassBy and DeleteBy, and against centersn in
    ''' GetLast.
    ''' </summary>
    Public Property receiver As Integer
    ''' <summary>
    ''' Joined to runningRoadSubCache.sn in GetListRelateBy, which is how a cache reaches its
    ''' sub-caches.
    ''' </summary>
    Public Property subCacheSn As Integer

End Class
