' Stores and reads rows of the RunningRoadCache table as ClassRunningRoadCache objects. Each
' method builds its SQL text with String.Format and passes it to NetLibrary helpers, which run it
' and map the rows. Write methods return what SqlExecuteNonQuery returns, or -1 after the
' exception is logged. Query methods inside a Try return Nothing after a logged exception.
' GetListRelateBy first selects matching caches through joins with the order, link and sub-cache
' tables. It then uses the two manager fields to load the orders and sub-caches for those
' logistics codes in bulk, and merges them into ClassRunningRoadCacheReport objects.
Imports System.Data.SqlClient
Imports CommonDll

Public Class ClassRunningRoadCacheManager
    Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache)

    ''' <summary>
    ''' Used only by GetListRelateBy, which loads all orders for the matched logistics codes in one
    ''' call.
    ''' </summary>
    Dim runningRoadOrderManager As New ClassRunningRoadOrderManager
    ''' <summary>
    ''' Used only by GetListRelateBy, which loads all sub-cache rows for the matched logistics codes
    ''' in one call before they are grouped per cache.
    ''' </summary>
    Dim runningRoadSubcacheManager As New ClassRunningRoadSubCacheManager
    ''' <summary>
    ''' 通过 Select 语句查询数据库，将查询数据放入List中
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetListFromReader
        ' Row-to-object mapping is done by the generic NetLibrary helper; tag is passed through so
        ' the helper's logging can name the caller.
        Return NetLibrary.GetListFromDataReader(Of ClassRunningRoadCache)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' 通过 select 语句读取一行数据为一个class，null表示错误
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="cmdTxt"></param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetClassFromReader
        Return NetLibrary.GetClassFromDataReader(Of ClassRunningRoadCache)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' 从datareader中读取一个class，null表示错误
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(r As System.Data.IDataReader) As ClassRunningRoadCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetClassFromReader

        ' This overload works on a reader the caller already holds and always uses a fixed tag.
        Return NetLibrary.GetClassFromDataReader(Of ClassRunningRoadCache)(r, "ClassRunningRoadCacheManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' 插入单条派签收单记录,失败返回-1
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).Insert
        Try

            Dim tmpCache As ClassRunningRoadCache = t
            ' The enum is copied into an Integer so String.Format writes its numeric value into
            ' the SQL, not the member name.
            Dim tempstatus As Integer = tmpCache.status
            ' Each text value is trimmed and has its single quotes doubled so it stays inside its
            ' quoted literal. createDate is always set to Now, not to t.createDate. sn is not in
            ' the column list.
            Dim cmdtxt As String = String.Format("INSERT INTO RunningRoadCache
                (logisticsCode, vehicleNum, status, creator, createDate, memo,dstCentersnStr,dstUserNameStr)
VALUES   ('{0}',{1},{2},'{3}','{4}','{5}','{6}','{7}')", Trim(tmpCache.logisticsCode).Replace("'", "''"), tmpCache.vehicleNum, tempstatus, Trim(tmpCache.creator).Replace("'", "''"), Now, Trim(tmpCache.memo).Replace("'", "''"), Trim(tmpCache.dstCentersnStr).Replace("'", "''"), Trim(tmpCache.dstUserNameStr).Replace("'", "''"))
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ Insert")
        End Try

        ' Reached only after the Catch has logged the exception, so -1 marks failure.
        Return -1
    End Function
    ''' <summary>
    '''  更新派发签收单状态
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).Update

        Try
            Dim tmpCache As ClassRunningRoadCache = t
            Dim tempstatus As Integer = tmpCache.status
            ' Overwrites every listed column of the row whose sn equals t.sn. createDate is set to
            ' Now again, so after an update it holds the update time rather than the insert time.
            Dim cmdtxt As String = String.Format("UPDATE  runningRoadCache
SET         logisticsCode ='{0}', vehicleNum ={1}, status ={2}, creator ='{3}', 
createDate ='{4}', memo ='{5}',dstCentersnStr='{6}',dstUserNameStr='{7}'  where sn={8}", Trim(tmpCache.logisticsCode).Replace("'", "''"), tmpCache.vehicleNum, tempstatus, Trim(tmpCache.creator).Replace("'", "''"), Now, Trim(tmpCache.memo).Replace("'", "''"), Trim(tmpCache.dstCentersnStr).Replace("'", "''"), Trim(tmpCache.dstUserNameStr).Replace("'", "''"), tmpCache.sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdtxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ Update")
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
            ' colName is wrapped in brackets with any "]" doubled so it stays one identifier. The
            ' value is always written as a quoted string, leaving conversion to the database.
            ' Example: colName "memo", colVal " ok ", sn 5 gives UPDATE RunningRoadCache SET
            ' [memo] ='ok' where sn=5.
            Dim commandTxt As String = String.Format("UPDATE  RunningRoadCache SET [{0}] ='{1}'  where sn={2}", colName.Replace("]", "]]"), Trim(colVal).Replace("'", "''"), sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, commandTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ UpdateByColumn")
        End Try

        Return -1
    End Function

    Public Function Delete(sqlCon As System.Data.IDbConnection, t As WindowsControlLibrary.ClassRunningRoadCache) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).Delete

        Try
            ' Only t.sn is used; every other field of t is ignored.
            Dim cmdTxt As String = String.Format("delete from RunningRoadCache where sn={0}", t.sn)
            Return NetLibrary.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ Delete")
        End Try

        Return -1
    End Function

    Public Function DeleteByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).DeleteByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As List(Of ClassRunningRoadCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As String) As List(Of ClassRunningRoadCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetListByFlag
        Throw New NotImplementedException()
    End Function

    Public Function GetClassByFlag(sqlCon As System.Data.IDbConnection, logisticsCode As String) As WindowsControlLibrary.ClassRunningRoadCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetClassByFlag
        ' Single quotes in the code are doubled before it is placed in the literal. The tag passed
        ' on names this lookup GetClassByLogisticsCode.
        Dim cmdtxt As String = String.Format("select * from RunningRoadCache where logisticsCode='{0}'", Replace(logisticsCode, "'", "''"))
        Return GetClassFromReader(sqlCon, cmdtxt, "ClassRunningRoadCacheManager_ GetClassByLogisticsCode")
    End Function

    Public Function GetClassById(sqlCon As System.Data.IDbConnection, id As Integer) As WindowsControlLibrary.ClassRunningRoadCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetClassByFlag
        ' Looks the row up by its sn key.
        Dim cmdtxt As String = String.Format("select * from RunningRoadCache where sn={0}", id)
        Return GetClassFromReader(sqlCon, cmdtxt, "ClassRunningRoadCacheManager_ GetClassById")
    End Function
    ''' <summary>
    ''' 根据状态查询所有派发签收单
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="status"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListBy(sqlCon As System.Data.IDbConnection, status As EnumRunningRoadCacheStatus) As List(Of ClassRunningRoadCache)
        Try


            ' Integer copy so the Case Else branch writes the numeric status into the SQL.
            Dim tempstatus As Integer = status
            Dim cmdTxt As String = "select * from RunningRoadCache"
            Dim sqlorList As New List(Of String)
            ' 所有 adds no condition. 未结束 matches every row whose status is not 结束. Any other value
            ' must match that exact status.
            Select Case status


                Case EnumRunningRoadCacheStatus.所有

                Case EnumRunningRoadCacheStatus.未结束
                    sqlorList.Add(String.Format(" status<>{0}", CInt(EnumRunningRoadCacheStatus.结束)))
                Case Else
                    sqlorList.Add(String.Format(" status={0}", tempstatus))
            End Select


            If sqlorList.Count > 0 Then
                ' Each condition starts with a space and they are joined with "and". With only 未结束
                ' and 结束 = 3, for example, the SQL becomes select * from RunningRoadCache where
                ' status<>3.
                cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join("and", sqlorList))
            End If


            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadCacheManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ GetListBy")
        End Try

        ' Nothing here means an exception was caught; a query with no matches returns whatever the
        ' helper gives for an empty result.
        Return Nothing
    End Function
    ''' <summary>
    ''' 关联查询实现派签收对象
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="status"></param>
    ''' <param name="creator"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListRelateBy(sqlCon As System.Data.IDbConnection, logisticCode As String, status As EnumRunningRoadCacheStatus, creator As String, beginDate As DateTime, endDate As DateTime, commissionNo As String, dispachtedUser As String, vehicleNo As String) As List(Of ClassRunningRoadCacheReport)
        Try


            ' Every text filter goes through FormatQueryPara first; after that, a zero-length
            ' value means its condition is left out.
            logisticCode = NetLibrary.FormatQueryPara(logisticCode)
            creator = NetLibrary.FormatQueryPara(creator)
            commissionNo = NetLibrary.FormatQueryPara(commissionNo)
            dispachtedUser = NetLibrary.FormatQueryPara(dispachtedUser)
            vehicleNo = NetLibrary.FormatQueryPara(vehicleNo)

            Dim tempstatus As Integer = status
            ' Because the joins are inner joins, a cache is returned only if it has an order with
            ' the same logistics code and a link to a sub-cache. distinct removes the repeats
            ' caused by several matching orders or links.
            Dim cmdTxt As String = "SELECT  distinct runningRoadCache.* 
FROM      runningRoadCache INNER JOIN
                runningRoadOrder ON runningRoadCache.logisticsCode = runningRoadOrder.logisticsCode INNER JOIN
                runningRoadCacheLink ON runningRoadCache.sn = runningRoadCacheLink.cacheSn INNER JOIN
                runningRoadSubCache ON runningRoadCacheLink.subCacheSn = runningRoadSubCache.sn"
            Dim sqlorList As New List(Of String)
            If logisticCode.Length > 0 Then
                ' Logistics code, dispatched user and vehicle use like '%…%' substring matches;
                ' creator and commission number below need exact equality.
                sqlorList.Add(String.Format(" runningRoadOrder.logisticsCode like '%{0}%'", logisticCode))
            End If
            If creator.Length > 0 Then
                sqlorList.Add(String.Format(" runningRoadCache.creator='{0}'", creator))
            End If
            If commissionNo.Length > 0 Then
                sqlorList.Add(String.Format(" runningRoadOrder.commissionNo='{0}'", commissionNo))
            End If
            If dispachtedUser.Length > 0 Then
                sqlorList.Add(String.Format(" runningRoadCache.dstUserNameStr like '%{0}%'", dispachtedUser))
            End If
            If vehicleNo.Length > 0 Then
                sqlorList.Add(String.Format(" runningRoadSubCache.reviewedVehicleList like '%{0}%'", vehicleNo))
            End If



            ' Same status rules as GetListBy, qualified with runningRoadCache because the joined
            ' tables are in scope.
            Select Case status


                Case EnumRunningRoadCacheStatus.所有

                Case EnumRunningRoadCacheStatus.未结束
                    sqlorList.Add(String.Format(" runningRoadCache.status<>{0}", CInt(EnumRunningRoadCacheStatus.结束)))
                Case Else
                    sqlorList.Add(String.Format(" runningRoadCache.status={0}", tempstatus))
            End Select


            ' The range is applied only when both years are after 1970 and endDate is strictly
            ' later than beginDate. A default DateTime (year 1), or equal dates, therefore turns
            ' the date filter off. The range is inclusive at both ends and tests the order's
            ' createDate.
            If endDate.Year > 1970 AndAlso beginDate.Year > 1970 AndAlso endDate > beginDate Then
                sqlorList.Add(String.Format(" (runningRoadOrder.createDate <= '{0}' and runningRoadOrder.createDate >= '{1}')", endDate, beginDate))
            End If

            If sqlorList.Count > 0 Then
                cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join("and", sqlorList))
            End If

            Dim repList As New List(Of ClassRunningRoadCacheReport)
            Dim cacheList = GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadCacheManager_ GetListRelateBy")
            ' No match gives an empty list, not Nothing.
            If (cacheList Is Nothing OrElse cacheList.Count = 0) Then
                Return repList
            End If

            ' Distinct codes, so each bulk load below runs once however many caches share a code.
            Dim logiscticCodeList = cacheList.Select(Function(cache) cache.logisticsCode).Distinct().ToList()
            Dim orderlist As List(Of ClassRunningRoadOrder) = runningRoadOrderManager.GetListByLogisticsCodes(sqlCon, logiscticCodeList)
            Dim subcachelist = runningRoadSubcacheManager.GetListByLogisticsCodes(sqlCon, logiscticCodeList)

            For Each c As ClassRunningRoadCache In cacheList
                Dim cacheReport As New ClassRunningRoadCacheReport
                With cacheReport
                    ' Order properties are copied by name onto the report, which inherits
                    ' ClassRunningRoadOrder. runningRoadCache is assigned after this copy, so the
                    ' values its setter writes are the ones that remain.
                    CommonDll.CopyDataByPropertyName(GetOrderBylogisticsCode(orderlist, c.logisticsCode), cacheReport)
                    .runningRoadCache = c
                    ' Sub-caches are matched to this cache in memory by cacheSn = c.sn from the
                    ' single bulk list.
                    .subCacheList = subcachelist.Where(Function(subc) subc.cacheSn = c.sn).ToList()

                    ' Each sub-cache's reviewedVehicleList is joined with commas; for example
                    ' "A,B" and "C" give "A,B,C". That string is passed to the NetLibrary split
                    ' helper and joined back into vehicles.
                    Dim tempvehicleSTR As String = String.Join(",", .subCacheList.Select(Function(cs) cs.reviewedVehicleList).ToList())
                    Dim tempvehicleList As New List(Of String)
                    ' When no sub-cache has vehicles the split is skipped and vehicles becomes "".
                    If tempvehicleSTR.Length > 0 Then
                        tempvehicleList = NetLibrary.ConvertStringSplitWithDouHao2ListOfString(tempvehicleSTR)
                    End If
                    .vehicles = String.Join(",", tempvehicleList)

                End With

                repList.Add(cacheReport)
            Next

            Return repList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ GetListRelateBy")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search that returns the first order with an equal logisticsCode, or Nothing when none
    ''' matches.
    ''' </summary>
    Private Function GetOrderBylogisticsCode(ByVal orderList As List(Of ClassRunningRoadOrder), logisticsCode As String) As ClassRunningRoadOrder
        For Each order In orderList
            If (order.logisticsCode = logisticsCode) Then
                Return order
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' 获取指定条件单号列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="logisticsCode"></param>
    ''' <param name="status"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListBy(sqlCon As System.Data.IDbConnection, logisticsCode As String, status As EnumRunningRoadCacheStatus, creator As String, beginDate As DateTime, endDate As DateTime) As List(Of ClassRunningRoadCache)
        ' Queries only the cache table. Unlike GetListRelateBy, the date range here tests the
        ' cache's own createDate.
        Try

            logisticsCode = NetLibrary.FormatQueryPara(logisticsCode)
            Dim tempstatus As Integer = status
            creator = NetLibrary.FormatQueryPara(creator)
            Dim cmdTxt As String = "select * from RunningRoadCache"
            Dim sqlorList As New List(Of String)
            If logisticsCode.Length > 0 Then
                ' Substring match on the logistics code; the creator condition below needs exact
                ' equality.
                sqlorList.Add(String.Format(" logisticsCode like '%{0}%'", logisticsCode))


            End If
            If creator.Length > 0 Then
                sqlorList.Add(String.Format(" creator='{0}'", creator))
            End If
            Select Case status


                Case EnumRunningRoadCacheStatus.所有

                Case EnumRunningRoadCacheStatus.未结束
                    sqlorList.Add(String.Format(" status<>{0}", CInt(EnumRunningRoadCacheStatus.结束)))
                Case Else
                    sqlorList.Add(String.Format(" status={0}", tempstatus))
            End Select
            ' Same rule as in GetListRelateBy: the range is used only when both years are after
            ' 1970 and endDate is later than beginDate.
            If endDate.Year > 1970 AndAlso beginDate.Year > 1970 AndAlso endDate > beginDate Then
                sqlorList.Add(String.Format(" (createDate <= '{0}' and createDate >= '{1}')", endDate, beginDate))
            End If

            If sqlorList.Count > 0 Then
                cmdTxt = String.Format("{0} where {1}", cmdTxt, String.Join("and", sqlorList))
            End If

            Return GetListFromReader(sqlCon, cmdTxt, "ClassRunningRoadCacheManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassRunningRoadCacheManager_ GetListBy")
        End Try

        Return Nothing
    End Function


    Public Function GetLast(sqlCon As System.Data.IDbConnection, centersn As Integer) As WindowsControlLibrary.ClassRunningRoadCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadCache).GetLast
        ' Returns the newest row by createDate among rows whose creator equals centersn written as
        ' text.
        Dim cmdtxt As String = String.Format("select top 1 * from RunningRoadCache where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, cmdtxt, "ClassRunningRoadCacheManager_ GetLast")
    End Function

End Class

''' <summary>
''' 表示一个派发签收单
''' </summary>
''' <remarks></remarks>
Public Class ClassRunningRoadCache

    ''' <summary>
    ''' Text fields default to "" so Insert and Update can call Trim and Replace on them without a
    ''' null value.
    ''' </summary>
    Public Property dstCentersnStr As String = ""

    ''' <summary>
    ''' Defaults to the time of construction; Insert and Update ignore it and write Now.
    ''' </summary>
    Public Property createDate As Date = Now
    Public Property sn() As Integer
    Public Property logisticsCode() As String = ""

    ''' <summary>
    ''' 装车数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property vehicleNum() As Integer
    Public Property dstUserNameStr As String = ""
    ''' <summary>
    ''' Written to the database as its Integer value by Insert and Update.
    ''' </summary>
    Public Property status() As EnumRunningRoadCacheStatus
    Public Property creator() As String = ""
    Public Property memo() As String = ""

End Class

''' <summary>
''' Combines the inherited order fields with values taken from one cache; vehicles holds the
''' comma-joined list built in GetListRelateBy.
''' </summary>
Public Class ClassRunningRoadCacheReport
    Inherits ClassRunningRoadOrder

    ''' <summary>
    ''' 装车数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property vehicleNum() As Integer

    Public Property dstUserNameStr As String = ""
    Public Property cacheStatus() As EnumRunningRoadCacheStatus


    Public Property vehicles As String = ""

    Public Property subCacheList As List(Of ClassRunningRoadSubCache) = New List(Of ClassRunningRoadSubCache)


    ''' <summary>
    ''' Starts as a new empty cache, so reading runningRoadCache gives a non-Nothing object until
    ''' another value is assigned.
    ''' </summary>
    Private runningRoadCacheValue As ClassRunningRoadCache = New ClassRunningRoadCache
    Public Property runningRoadCache() As ClassRunningRoadCache
        Get
            Return Me.runningRoadCacheValue
        End Get
        Set(ByVal value As ClassRunningRoadCache)
            ' The setter copies vehicleNum, dstUserNameStr and status into the report's own
            ' properties at assignment time. Later changes to the cache object do not update them,
            ' and assigning Nothing fails at the next line.
            Me.runningRoadCacheValue = value
            vehicleNum = Me.runningRoadCacheValue.vehicleNum
            dstUserNameStr = Me.runningRoadCacheValue.dstUserNameStr
            cacheStatus = runningRoadCacheValue.status
        End Set
    End Property
End Class
