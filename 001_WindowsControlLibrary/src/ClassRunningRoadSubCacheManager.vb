' Maps the RunningRoadSubCache table to ClassRunningRoadSubCache objects and back, implementing
' the shared InterfaceSqlCommonNew contract. Inserts, full updates and deletes build literal SQL
' with String.Format, trimming string fields and doubling single quotes. UpdateByColumn instead
' bracket-quotes the column name and passes the value and key as command parameters. Reads go
' through the NetLibrary.ModuleSql reader helpers, and the list queries join each sub-cache to
' runningRoadCache through runningRoadCacheLink, returning the parent sn as cacheSn. Most write
' and search methods log exceptions under a method tag and return -1 or Nothing; DeleteByFlag, the
' logistics-code lookups, GetClassById and GetLast have no Try block of their own.
Imports System.Data
Imports CommonDll
Imports System.Data.SqlClient
Imports System.Collections.Generic

''' <summary>
'''  runningroadsubCache 表的操作方法
''' </summary>
Partial Public Class ClassRunningRoadSubCacheManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache)

    ''' <summary>
    ''' Delegates to the generic ModuleSql list reader, passing the tag through unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadSubCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of ClassRunningRoadSubCache)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassRunningRoadSubCache)(sqlConn, cmdTxt, tag)
    End Function


    ''' <summary>
    ''' Reads the current row of a reader the caller already holds, with a fixed tag naming this
    ''' method.
    ''' </summary>
    Public Function GetClassFromReader(r As System.Data.IDataReader) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassRunningRoadSubCache)(r, "ClassRunningRoadSubCacheManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Writes every column except sn and cacheSn. Each string is trimmed and has every ' doubled,
    ''' so a'b is written as 'a''b' and stays inside its quotes. Dates pass through Trim, which
    ''' turns the Date into its default text form before it is quoted. Returns the affected-row
    ''' count, or -1 after logging.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassRunningRoadSubCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).Insert
        Try
            Dim obj As ClassRunningRoadSubCache = t
            ' Converting the enum to Integer makes {7} format as its number rather than its member
            ' name.
            Dim status As Integer = obj.reviewStatus
            Dim sqlstr As String = String.Format("INSERT INTO RunningRoadSubCache
                (creator, reqVehicleList, reqDate, reviewedVehicleList, reviewSuggestion, reviewDate, createDate, reviewStatus,num,reviewPerson)
VALUES   ('{0}','{1}','{2}','{3}','{4}',
'{5}','{6}',{7},{8},'{9}')", Replace(Trim(obj.creator), "'", "''"), Replace(Trim(obj.reqVehicleList), "'", "''"), Trim(obj.reqDate), Replace(Trim(obj.reviewedVehicleList), "'", "''"), Replace(Trim(obj.reviewSuggestion), "'", "''"), Trim(obj.reviewDate), Trim(obj.createDate), status, obj.num, Replace(Trim(obj.reviewPerson), "'", "''"))
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ Insert")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' Rewrites the columns of the row whose sn equals obj.sn, leaving createDate untouched; if no
    ''' row matches, the count is 0. The reviewDate column is written from Now rather than
    ''' obj.reviewDate, so each save stamps the current local time.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassRunningRoadSubCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).Update
        Try
            Dim obj As ClassRunningRoadSubCache = t
            Dim status As Integer = obj.reviewStatus
            Dim sqlstr As String = String.Format("UPDATE  runningRoadSubCache
SET         creator ='{0}', reqVehicleList ='{1}', reqDate ='{2}', 
reviewedVehicleList ='{3}', reviewSuggestion ='{4}', reviewDate ='{5}', 
reviewStatus ={6},num={7},reviewPerson='{8}'  where sn={9}", Replace(Trim(obj.creator), "'", "''"), Replace(Trim(obj.reqVehicleList), "'", "''"), Trim(obj.reqDate), Replace(Trim(obj.reviewedVehicleList), "'", "''"), Replace(Trim(obj.reviewSuggestion), "'", "''"), Now, status, obj.num, Replace(Trim(obj.reviewPerson), "'", "''"), obj.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ Update")
        End Try
        Return (-1)
    End Function

    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            Dim sqlstr As String = String.Format("UPDATE  RunningRoadSubCache SET {0} =@colVal  where sn=@sn", QuoteColumnName(colName))
            Return ExecuteColumnUpdate(sqlCon, sqlstr, Trim(colVal), sn)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ UpdateByColumn")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' Surrounding spaces are trimmed, and every closing bracket is doubled so the name cannot end
    ''' the identifier early: a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function QuoteColumnName(colName As String) As String
        Return "[" & Trim(colName).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Opens the connection only when it is not already open and closes it only in that case, so a
    ''' connection the caller opened stays open for the caller's further work.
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
                ' A Nothing value is stored as an empty string rather than DBNull.
                pVal.Value = If(colVal, "")
                cmd.Parameters.Add(pVal)
                Dim pSn As IDbDataParameter = cmd.CreateParameter()
                pSn.ParameterName = "@sn"
                pSn.Value = sn
                cmd.Parameters.Add(pSn)
                Return cmd.ExecuteNonQuery()
            End Using
        Finally
            ' Runs even when ExecuteNonQuery throws, so a connection opened here is not left open;
            ' the exception still reaches UpdateByColumn's handler and becomes -1.
            If opened Then sqlCon.Close()
        End Try
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassRunningRoadSubCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).Delete
        Try
            ' Only t.sn is used; a missing row gives a count of 0.
            Dim sqlstr As String = String.Format("delete from RunningRoadSubCache where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ Delete")
        End Try
        Return (-1)
    End Function

    ''' <summary>
    ''' Same delete by key as Delete, but with no Try block, so an exception thrown here reaches the
    ''' caller instead of becoming -1.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).DeleteByFlag
        Dim sqlstr As String = String.Format("delete from RunningRoadSubCache where sn={0}", sn)
        Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
    End Function

    Public Function GetListByLogisticsCode(sqlCon As IDbConnection, logisticsCode As String) As List(Of ClassRunningRoadSubCache)
        ' The inner joins return a sub-cache once for every link to a cache with this exact code,
        ' and drop sub-caches with no link. The parent cache's sn comes back in the cacheSn
        ' column.
        Dim sqlstr As String = String.Format("SELECT   runningRoadSubCache.*,runningRoadCache.sn as cacheSn    
FROM      runningRoadSubCache INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn
where runningRoadCache.logisticsCode='{0}'", Replace(logisticsCode, "'", "''"))
        Return GetListFromReader(sqlCon, sqlstr, "GetListByLogisticsCode")
    End Function

    ''' <summary>
    ''' Private, so it is reachable only through the interface, where it forwards to
    ''' GetListByLogisticsCode.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, logisticsCode As String) As List(Of ClassRunningRoadSubCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetListByFlag
        Return GetListByLogisticsCode(sqlCon, logisticsCode)
    End Function

    Public Function GetListByLogisticsCodes(sqlCon As IDbConnection, logisticsCodeList As List(Of String)) As List(Of ClassRunningRoadSubCache)
        ' The text inside IN (...) comes from ModuleSql.GetSQLStatementsSplitWithComma applied to
        ' the given codes.
        Dim sqlstr As String = String.Format("SELECT   runningRoadSubCache.*,runningRoadCache.sn as cacheSn   
FROM      runningRoadSubCache INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn
where runningRoadCache.logisticsCode in ({0})", NetLibrary.ModuleSql.GetSQLStatementsSplitWithComma(logisticsCodeList))

        Return GetListFromReader(sqlCon, sqlstr, "GetListByLogisticsCodes")
    End Function

    ''' <summary>
    ''' Flattens the reviewed vehicles of every sub-cache under the code into (vehicle, creator)
    ''' pairs. Each reviewedVehicleList is split by
    ''' ModuleString.ConvertStringSplitWithDouHao2ListOfString. For example, a sub-cache by X whose
    ''' list yields A and B, plus one by Y yielding C, give (A,X), (B,X), (C,Y). Duplicates are
    ''' kept.
    ''' </summary>
    Public Function GetVehicleNoListByLogisticsCode(sqlCon As IDbConnection, LogisticsCode As String) As List(Of KeyValuePair(Of String, String))
        Dim subCacheList = GetListByLogisticsCode(sqlCon, LogisticsCode)
        ' A Nothing query result becomes an empty list, so callers can enumerate without a null
        ' check.
        If subCacheList Is Nothing Then
            Return New List(Of KeyValuePair(Of String, String))()
        Else
            Dim list As New List(Of KeyValuePair(Of String, String))()
            For Each subCache In subCacheList
                Dim vList = NetLibrary.ModuleString.ConvertStringSplitWithDouHao2ListOfString(subCache.reviewedVehicleList)
                ' A sub-cache whose list splits to Nothing or to no items adds no pairs.
                If vList IsNot Nothing AndAlso vList.Count > 0 Then
                    For Each v In vList
                        list.Add(New KeyValuePair(Of String, String)(v, subCache.creator))
                    Next
                End If
            Next
            Return list

        End If
    End Function

    ''' <summary>
    ''' Single-row lookup by sn, without the cache join the list queries use.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassRunningRoadSubCache
        Dim sqlstr As String = String.Format("select * from RunningRoadSubCache where sn={0}", id)
        Return GetClassFromReader(sqlCon, sqlstr, "ClassRunningRoadSubCacheManager_ GetListBy")

    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function
    ''' <summary>
    ''' Searches by the parent cache's creator; GetListBy filters on the sub-cache's own creator
    ''' instead. Each filter is added only when set: a non-empty logistics code matched as a
    ''' substring through LIKE '%code%', a non-empty publisher, a status other than
    ''' EnumRunningRoadReviewStatus.所有, and a valid date range.
    ''' </summary>
    Public Function GetListByPublisher(sqlCon As IDbConnection, logisticsCode As String, status As EnumRunningRoadReviewStatus, publisher As String, beginDate As DateTime, endDate As DateTime) As List(Of ClassRunningRoadSubCache)
        Try


            ' The Length tests below are made on the formatted values, not on the raw arguments.
            logisticsCode = NetLibrary.ModuleSql.FormatQueryPara(logisticsCode)

            Dim sCode As Integer = status
            publisher = NetLibrary.ModuleSql.FormatQueryPara(publisher)
            Dim sqlstr As String = "SELECT   runningRoadSubCache.*,runningRoadCache.sn as cacheSn   
FROM      runningRoadSubCache INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn "

            Dim where As New List(Of String)
            If logisticsCode.Length > 0 Then
                where.Add(String.Format(" runningRoadCache.logisticsCode like '%{0}%'", logisticsCode))
            End If
            If publisher.Length > 0 Then
                where.Add(String.Format(" runningRoadCache.creator='{0}'", publisher))
            End If
            If status <> EnumRunningRoadReviewStatus.所有 Then
                where.Add(String.Format(" runningRoadSubCache.reviewStatus={0}", sCode))
            End If


            ' The date filter applies only when both years are after 1970 and endDate is strictly
            ' later than beginDate. DateTime.MinValue in either argument, or equal dates, leave
            ' createDate unfiltered. Both bounds are inclusive and are written as text in the
            ' current culture's default format.
            If endDate.Year > 1970 AndAlso beginDate.Year > 1970 AndAlso DateTime.Compare(endDate, beginDate) > 0 Then
                where.Add(String.Format(" (runningRoadSubCache.createDate <= '{0}' and runningRoadSubCache.createDate >= '{1}')", endDate, beginDate))
            End If
            If where.Count > 0 Then
                ' The fragments are joined with the bare word and, and each fragment begins with a
                ' space. With no fragments, every linked sub-cache is returned.
                sqlstr = String.Format("{0} where {1}", sqlstr, String.Join("and", where))
            End If
            Return GetListFromReader(sqlCon, sqlstr, "ClassRunningRoadSubCacheManager_ GetListByPublisher")
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ GetListByPublisher")
        End Try
        ' Reached only after an exception has been logged.
        Return Nothing


    End Function

    ''' <summary>
    ''' 获取指定的创建人产生的订单
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, logisticsCode As String, status As EnumRunningRoadReviewStatus, creator As String, beginDate As DateTime, endDate As DateTime) As List(Of ClassRunningRoadSubCache)
        ' Same filters and date rule as GetListByPublisher, except that the creator test is on
        ' runningRoadSubCache.creator.
        Try


            logisticsCode = NetLibrary.ModuleSql.FormatQueryPara(logisticsCode)

            Dim sCode As Integer = status
            creator = NetLibrary.ModuleSql.FormatQueryPara(creator)
            Dim sqlstr As String = "SELECT   runningRoadSubCache.*,runningRoadCache.sn as cacheSn   
FROM      runningRoadSubCache INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn "

            Dim where As New List(Of String)
            If logisticsCode.Length > 0 Then
                where.Add(String.Format(" runningRoadCache.logisticsCode like '%{0}%'", logisticsCode))
            End If
            If creator.Length > 0 Then
                where.Add(String.Format(" runningRoadSubCache.creator='{0}'", creator))
            End If
            If status <> EnumRunningRoadReviewStatus.所有 Then
                where.Add(String.Format(" runningRoadSubCache.reviewStatus={0}", sCode))
            End If


            ' Both years must be after 1970 and endDate strictly later than beginDate, or no date
            ' filter is added.
            If endDate.Year > 1970 AndAlso beginDate.Year > 1970 AndAlso DateTime.Compare(endDate, beginDate) > 0 Then
                where.Add(String.Format(" (runningRoadSubCache.createDate <= '{0}' and runningRoadSubCache.createDate >= '{1}')", endDate, beginDate))
            End If
            If where.Count > 0 Then
                sqlstr = String.Format("{0} where {1}", sqlstr, String.Join("and", where))
            End If


            Return GetListFromReader(sqlCon, sqlstr, "ClassRunningRoadSubCacheManager_ GetListBy")

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ GetListBy")


        End Try
        ' Nothing here means the query threw and the exception was logged.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every sub-cache linked to one cache sn, each carrying that sn as cacheSn; Nothing
    ''' only after a logged exception.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, cacheSn As Integer) As List(Of ClassRunningRoadSubCache)
        Try

            Dim sqlstr As String = String.Format("SELECT   runningRoadSubCache.*,runningRoadCache.sn as cacheSn   
FROM      runningRoadSubCache INNER JOIN
                runningRoadCacheLink ON runningRoadSubCache.sn = runningRoadCacheLink.subCacheSn INNER JOIN
                runningRoadCache ON runningRoadCacheLink.cacheSn = runningRoadCache.sn where runningRoadCache.sn={0} ", cacheSn)

            Return GetListFromReader(sqlCon, sqlstr, "ClassRunningRoadSubCacheManager_ GetListBy")

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, "ClassRunningRoadSubCacheManager_ GetListBy")


        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the newest row by createDate whose creator column equals the integer argument
    ''' written as text.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetLast
        Dim sqlstr As String = String.Format("select top 1 * from RunningRoadSubCache where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, sqlstr, "ClassRunningRoadSubCacheManager_ GetLast")
    End Function
End Class

''' <summary>
''' 用于记录运输记录
''' </summary>
Public Class ClassRunningRoadSubCache
    ''' <summary>
    ''' Not written by Insert or Update; the joined list queries return a cacheSn column for it.
    ''' </summary>
    Private cacheSnValue As Integer
    ''' <summary>
    ''' 生成调度订单的 缓存订单的sn值
    ''' </summary>
    Public Property cacheSn() As Integer
        Get
            Return cacheSnValue
        End Get
        Set(value As Integer)
            cacheSnValue = value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as empty strings rather than Nothing.
    ''' </summary>
    Private reviewPersonValue As String = ""
    ''' <summary>
    ''' 补录人
    ''' </summary>
    Public Property reviewPerson() As String
        Get
            Return reviewPersonValue
        End Get
        Set(value As String)
            reviewPersonValue = value
        End Set
    End Property
    Private numValue As Integer
    ''' <summary>
    ''' 车辆数量
    ''' </summary>
    Public Property num() As Integer
        Get
            Return numValue
        End Get
        Set(value As Integer)
            numValue = value
        End Set
    End Property
    ''' <summary>
    ''' Update and Delete match rows on this key; Insert does not write it.
    ''' </summary>
    Private snValue As Integer
    ''' <summary>
    ''' 子缓存的流水号
    ''' </summary>
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    Private creatorValue As String = ""
    ''' <summary>
    ''' 创建人
    ''' </summary>
    Public Property creator() As String
        Get
            Return creatorValue
        End Get
        Set(value As String)
            creatorValue = value
        End Set
    End Property
    Private reqVehicleListValue As String = ""
    ''' <summary>
    ''' 需求车辆代号列表
    ''' </summary>
    Public Property reqVehicleList() As String
        Get
            Return reqVehicleListValue
        End Get
        Set(value As String)
            reqVehicleListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Each Date field defaults to the time the object is constructed, so an object inserted
    ''' without setting it stores that time.
    ''' </summary>
    Private reqDateValue As Date = Now
    ''' <summary>
    ''' 需求日期
    ''' </summary>
    Public Property reqDate() As Date
        Get
            Return reqDateValue
        End Get
        Set(value As Date)
            reqDateValue = value
        End Set
    End Property
    Private reviewedVehicleListValue As String = ""
    ''' <summary>
    ''' 审批后的 车辆号码列表
    ''' </summary>
    Public Property reviewedVehicleList() As String
        Get
            Return reviewedVehicleListValue
        End Get
        Set(value As String)
            reviewedVehicleListValue = value
        End Set
    End Property
    Private reviewSuggestionValue As String = ""
    ''' <summary>
    ''' 审批意见
    ''' </summary>
    Public Property reviewSuggestion() As String
        Get
            Return reviewSuggestionValue
        End Get
        Set(value As String)
            reviewSuggestionValue = value
        End Set
    End Property
    Private reviewDateValue As Date = Now
    ''' <summary>
    ''' 审批日期
    ''' </summary>
    Public Property reviewDate() As Date
        Get
            Return reviewDateValue
        End Get
        Set(value As Date)
            reviewDateValue = value
        End Set
    End Property
    Private createDateValue As Date = Now
    ''' <summary>
    ''' 创建日期
    ''' </summary>
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the enum's zero value; Insert and Update write it as its Integer value.
    ''' </summary>
    Private reviewStatusValue As EnumRunningRoadReviewStatus
    Public Property reviewStatus() As EnumRunningRoadReviewStatus
        Get
            Return reviewStatusValue
        End Get
        Set(value As EnumRunningRoadReviewStatus)
            reviewStatusValue = value
        End Set
    End Property


End Class
