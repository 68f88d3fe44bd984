' Reads and writes rows of the toolsSite table, joined with toolsBox and often toolsTable, and
' keeps them in memory in a Hashtable keyed by toolsBoxSn. Each key holds that box's list of
' sites. The constructor can preload every box of one orgCode. IsContainsToolsBox and
' IsContainsToolsSite check that table first, fall back to the database, and store what they find.
' Most data methods come in pairs: a connection-string form opens and disposes its own connection
' and delegates to a form taking an open IDbConnection, which builds SQL with String.Format and
' maps rows through one of three GetClassFromReader variants. Failures are logged and returned as
' -1 for writes or Nothing for reads instead of being thrown.
Imports CommonDll
Imports System.Data
Imports NetLibrary
Imports System.Data.SqlClient

Public Class ClassToolsSiteManager
    Implements InterfaceSqlCommon(Of ClassToolsSite)
    Dim _isEnableHash As Boolean
    ''' <summary>
    ''' Connection string that InitToolsSiteByOrgCode, IsContainsToolsBox and IsContainsToolsSite
    ''' use when they fill the cache.
    ''' </summary>
    Dim _dbStr As String
    '一个站位分机器管理
    Dim toolsSiteHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' The orgCode whose boxes InitToolsSiteByOrgCode preloads; it is set once in the constructor.
    ''' </summary>
    Private _orgCode As String = ""
    ''' <summary>
    ''' When isEnableHash is False nothing is preloaded, but the cache still fills lazily through
    ''' IsContainsToolsBox and IsContainsToolsSite.
    ''' </summary>
    Public Sub New(isEnableHash As Boolean, dbStr As String, orgCode As String)
        _isEnableHash = isEnableHash
        _dbStr = dbStr
        _orgCode = orgCode
        '只把工作机到服务器读出来的任务加入内存管理
        If isEnableHash Then
            InitToolsSiteByOrgCode()
        End If
    End Sub
    Public Sub InitToolsSiteByOrgCode()
        '根据站点初始化，站点下的工作机不做初始化操作
        Try
            ' Assigning a new table drops every cached box, including boxes added lazily; if the
            ' query below fails, the cache stays empty and later lookups go to the database.
            toolsSiteHash = Hashtable.Synchronized(New Hashtable)
            ' GetListByOrgCode returns its rows sorted by siteIndex, and returns Nothing only
            ' after a logged exception, which the check below handles.
            Dim toolsSiteList As List(Of ClassToolsSite) = GetListByOrgCode(_dbStr, _orgCode)
            If toolsSiteList IsNot Nothing Then
                ' Groups the flat list by box. For rows with toolsBoxSn 3, 5, 3 the keys are 3 and
                ' 5. Where keeps the incoming order, so each box's list stays sorted by siteIndex.
                Dim toolsBoxSnList As List(Of Integer) = toolsSiteList.Select(Function(ts As ClassToolsSite) ts.toolsBoxSn).Distinct.ToList
                For Each toolsBoxSn As Integer In toolsBoxSnList
                    Dim toolsSiteListOfToolsBox As List(Of ClassToolsSite) = toolsSiteList.Select(Function(ts As ClassToolsSite) ts).Where(Function(ts As ClassToolsSite) ts.toolsBoxSn = toolsBoxSn).ToList
                    ' Add cannot meet a duplicate key here, because the keys are distinct and the
                    ' table was just replaced.
                    toolsSiteHash.Add(toolsBoxSn, toolsSiteListOfToolsBox)
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsBoxManager_ InitToolsSiteByOrgCode")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the cached site list of a box and loads it from the database on a miss. A box with
    ''' no sites loads as an empty list, and that empty list is cached too. Nothing comes back only
    ''' when the database load itself failed.
    ''' </summary>
    Public Function IsContainsToolsBox(toolsBoxSn As Integer) As List(Of ClassToolsSite)
        '判断是否在内存中
        Dim toolsSiteList As List(Of ClassToolsSite) = toolsSiteHash.Item(toolsBoxSn)
        If toolsSiteList IsNot Nothing Then
            Return toolsSiteList
        Else
            '从数据库中查找，这个查找的机器上没有初始化的机器查找
            toolsSiteList = GetListByFlag(_dbStr, toolsBoxSn)
            ' Nothing here means GetListByToolsBoxSn hit an exception, so nothing is cached and
            ' the next call tries the database again.
            If toolsSiteList IsNot Nothing Then
                ' Another thread may have cached the cabinet since the lookup above, or the key
                ' may hold Nothing, so the entry is overwritten rather than added.
                toolsSiteHash.Item(toolsBoxSn) = toolsSiteList
                Return toolsSiteList
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Finds one site in up to three steps: the box list through IsContainsToolsBox (memory, then
    ''' database), the site within that list by siteIndex, then a single-row query by box and
    ''' siteIndex when the list lacks it.
    ''' </summary>
    Public Function IsContainsToolsSite(toolsBoxSn As Integer, toolsSiteSn As Integer) As ClassToolsSite
        '看机器容器中是否有
        Dim toolsSiteList As List(Of ClassToolsSite) = IsContainsToolsBox(toolsBoxSn)
        If toolsSiteList IsNot Nothing Then
            '看站点是否在内存中
            Dim toolsSite As ClassToolsSite = IsContainsToolsSite(toolsSiteList, toolsSiteSn)
            If toolsSite Is Nothing Then
                '查找数据库
                toolsSite = GetClassByToolsBoxSnSiteIndex(_dbStr, toolsBoxSn, toolsSiteSn)
                If toolsSite IsNot Nothing Then
                    ' Appending to the list held in the Hashtable turns the next lookup of this
                    ' site into a memory hit. The list is not sorted again, so it may no longer be
                    ' in siteIndex order.
                    toolsSiteList.Add(toolsSite)
                    Return toolsSite
                Else
                    Return Nothing
                End If
            Else
                Return toolsSite
            End If
        Else
            '内存中没有机器
            '从数据库中查找
            toolsSiteList = GetListByFlag(_dbStr, toolsBoxSn)
            ' IsContainsToolsBox returns Nothing only when its own database load failed, so this
            ' branch tries that load once more. On success the list is cached before the search.
            If toolsSiteList IsNot Nothing Then
                toolsSiteHash.Item(toolsBoxSn) = toolsSiteList
            Else
                Return Nothing
            End If
            ' Unlike the branch above, a site missing from this freshly loaded list is not looked
            ' up by the single-row query, so the result is simply Nothing.
            Return IsContainsToolsSite(toolsSiteList, toolsSiteSn)
        End If
    End Function
    '在站点列表中找站点
    Public Function IsContainsToolsSite(tsList As List(Of ClassToolsSite), toolsSiteSn As Integer) As ClassToolsSite
        ' Linear scan in which the first match by siteIndex wins. tsList must not be Nothing, and
        ' both callers check that first.
        For i As Integer = 0 To tsList.Count - 1
            If tsList(i).siteIndex = toolsSiteSn Then
                Return tsList(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a row of a query that joins toolsSite, toolsTable and toolsBox. A missing column, or a
    ''' value that cannot convert, throws; the throw is logged and becomes Nothing, and the
    ''' list-building callers skip such rows.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassToolsSite Implements InterfaceSqlCommon(Of ClassToolsSite).GetClassFromReader
        Try
            Dim t As New ClassToolsSite()
            With t
                ' Column values arrive as Object and are converted implicitly to the field types,
                ' so a DBNull in a numeric column throws into the Catch below.
                .sn = r("sn")
                .siteIndex = r("siteIndex")
                .toolsSn = r("toolsSn")
                .siteType = r("siteType")
                .toolsBoxSn = r("toolsBoxSn")
                ' toolName is read only for sites of type 刀具. Other types keep whatever toolsName
                ' a new ClassToolsSite starts with.
                If .siteType = EnumToolsSiteType.刀具 Then
                    .toolsName = r("toolName")
                End If

                .toolsBoxName = r("boxName")
                .lockSiteIndex = r("lockSiteIndex") '配套刀具中的轴线位置
            End With
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping without toolsBoxName and toolsName, for queries that select only toolsSite
    ''' columns, such as the one in GetClassByToolsSnOnly.
    ''' </summary>
    Public Function GetClassFromReaderNoName(r As IDataReader) As ClassToolsSite
        Try
            Dim t As New ClassToolsSite()
            With t
                .sn = r("sn")
                .siteIndex = r("siteIndex")
                .toolsSn = r("toolsSn")
                .siteType = r("siteType")
                .toolsBoxSn = r("toolsBoxSn")
                .lockSiteIndex = r("lockSiteIndex") '配套刀具中的轴线位置
            End With
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' For queries that join toolsBox but not toolsTable: boxName is read and toolsName is left
    ''' unset. GetClassByToolsBoxSnSiteIndex fills toolsName with a second query.
    ''' </summary>
    Public Function GetClassFromReaderNoToolsName(r As IDataReader) As ClassToolsSite
        Try
            Dim t As New ClassToolsSite()
            With t
                .sn = r("sn")
                .siteIndex = r("siteIndex")
                .toolsSn = r("toolsSn")
                .siteType = r("siteType")
                .toolsBoxSn = r("toolsBoxSn")
                .toolsBoxName = r("boxName")
                .lockSiteIndex = r("lockSiteIndex") '配套刀具中的轴线位置
            End With
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 插入
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(sqlCon As IDbConnection, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Insert
        Try
            With t
                ' The enum is cast to Byte so that String.Format writes its numeric value rather
                ' than the member name.
                Dim siteTypeValue As Byte = CType(.siteType, Byte)
                ' sn is not in the column list, and t.sn is not updated from the new row. Any code
                ' that needs the new sn must read it back itself.
                Dim sql As String = String.Format("INSERT INTO toolsSite " & _
            " (siteIndex, toolsSn, siteType,toolsBoxSn,lockSiteIndex)" & _
            "  VALUES  " & _
            " ({0},{1},{2},{3},{4})", _
             .siteIndex, .toolsSn, siteTypeValue, .toolsBoxSn,
             .lockSiteIndex '配套刀具中的轴线位置
             )
                ' Returns what SqlExecuteNonQuery reports for the statement. The -1 below marks an
                ' exception.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection for this one statement, and Using disposes it whether Insert returns or
    ''' throws. A failure to open is logged here, a failure in the statement inside the other
    ''' overload, and both give -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(sqlCon As IDbConnection, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Update
        Try
            With t
                ' Same Byte cast as in Insert, so the column gets the number and not the enum
                ' name.
                Dim siteTypeValue As Byte = CType(.siteType, Byte)
                ' The placeholder numbers follow the argument order, not the SET order: {4} is .sn
                ' in the WHERE clause and {5} is .lockSiteIndex. Adding a column means renumbering
                ' against the argument list. Every listed column, toolsBoxSn included, is
                ' overwritten from t.
                Dim sql As String = String.Format(" UPDATE  toolsSite " & _
                " SET siteIndex ={0}, toolsSn ={1}, siteType ={2},toolsBoxSn={3},lockSiteIndex={5} where sn={4}", _
                 .siteIndex, .toolsSn, siteTypeValue, .toolsBoxSn, .sn,
                 .lockSiteIndex '配套刀具中的轴线位置
                 )
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of Update; opening and disposal work as in the Insert wrapper.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(sqlCon As IDbConnection, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Delete
        Try
            With t
                ' Only t.sn picks the row; the other fields of t are ignored.
                Dim sql As String = String.Format(" delete from toolsSite " & _
                " where sn={0}", .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of Delete, with the same open, dispose and -1 pattern as the Insert
    ''' wrapper.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassToolsSite) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Fills the interface member by opening a connection and delegating to DeleteBySn, which runs
    ''' the same statement as Delete but takes the sn directly.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToolsSite).DeleteByFlag
        Try
            Dim sql As String = String.Format(" delete from toolsSite " & _
                       " where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of GetListByToolsBoxSn, and the loader that IsContainsToolsBox and
    ''' IsContainsToolsSite use on a cache miss.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, toolsBoxSn As Integer) As List(Of ClassToolsSite) Implements InterfaceSqlCommon(Of ClassToolsSite).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByToolsBoxSn(sqlCon, toolsBoxSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByToolsBoxSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据工作机编号查询所包含的站点
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="toolsBoxSn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByToolsBoxSn(sqlCon As IDbConnection, toolsBoxSn As Integer) As List(Of ClassToolsSite) Implements InterfaceSqlCommon(Of ClassToolsSite).GetListByFlag
        Try
            ' The INNER JOIN to toolsTable drops sites whose toolsSn has no toolsTable row. Those
            ' with a nonzero siteType come back through the lock-only query below. Trim turns the
            ' integer into text for the WHERE clause.
            Dim strSql As String = String.Format(" SELECT   toolsSite.*,toolsTable.*,toolsBox.* FROM     toolsSite INNER JOIN" & vbNewLine & _
            "                toolsTable  ON toolsSite.toolsSn=toolsTable.sn   INNER JOIN" & vbNewLine & _
            "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn  where toolsSite.toolsBoxSn={0}", Trim(toolsBoxSn))

            Dim toolSiteList As New List(Of ClassToolsSite)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetListByToolsBoxSn")
                While r.Read()
                    '这里添加工装上的刀具信息
                    Dim t As ClassToolsSite = Me.GetClassFromReader(r)
                    If t IsNot Nothing Then
                        ' A DBNull in either column throws into the outer Catch. That aborts the
                        ' whole method, so the caller gets Nothing rather than a partial list.
                        Dim serviceInYear As Integer = r("serviceInYear")
                        Dim storeDate As DateTime = r("storeDate")           '入库时间
                        ' The service period is added in years. With serviceInYear 1 and a
                        ' storeDate 2 years back, the due date is a year past, so the slot is
                        ' marked 过期. A due date equal to Now also counts as expired.
                        If DateTime.Compare(DateAdd(DateInterval.Year, serviceInYear, storeDate), Now) <= 0 Then
                            ' Rows not yet due keep the toolsStatus a new ClassToolsSite starts
                            ' with.
                            t.toolsStatus = EnumToolsSiteToolsStatus.过期
                        End If

                        toolSiteList.Add(t)
                    End If
                End While
            End Using
            '配套刀具
            Dim toolSiteListLockOnly As List(Of ClassToolsSite) = GetListByToolsBoxSnLockOnly(sqlCon, toolsBoxSn)
            ' The lock-only query reuses this connection and runs only after the reader above is
            ' disposed. Its rows get no expiry check and no toolsName.
            If toolSiteListLockOnly IsNot Nothing Then
                ' A lock-only row is added only if no row with the same sn is already present. For
                ' example, sns 4 and 7 from the join plus 7 and 9 from the lock-only query give 4,
                ' 7, 9.
                toolSiteList.AddRange(toolSiteListLockOnly.Where(Function(lt As ClassToolsSite) Not toolSiteList.Exists(Function(ts As ClassToolsSite) ts.sn = lt.sn)).ToList)
            End If
            If toolSiteList.Count > 1 Then
                ' Sorted by siteIndex so callers get slot order. List.Sort is not stable, so rows
                ' with equal siteIndex can come out in any order.
                toolSiteList.Sort(Function(a As ClassToolsSite, b As ClassToolsSite) (a.siteIndex.CompareTo(b.siteIndex)))
            End If

            ' An empty list means the box has no matching sites. Nothing means an exception was
            ' logged.
            Return toolSiteList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByToolsBoxSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据机器序列号获取附加刀具，附加刀具不能设定配套刀具（采用程序判断）
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="toolsBoxSn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByToolsBoxSnLockOnly(dbStr As String, toolsBoxSn As Integer) As List(Of ClassToolsSite)
        ' Connection-string form; opens its own connection and delegates to the overload below.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByToolsBoxSnLockOnly(sqlCon, toolsBoxSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByToolsBoxSnLockOnly")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据机器序列号获取附加刀具，附加刀具不能设定配套刀具（采用程序判断）
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="toolsBoxSn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByToolsBoxSnLockOnly(sqlCon As IDbConnection, toolsBoxSn As Integer) As List(Of ClassToolsSite)
        Try
            ' Leaving out the toolsTable join keeps rows whose tool has no toolsTable entry. Only
            ' rows whose siteType is not 0 are returned.
            Dim strSql As String = String.Format(" SELECT   toolsSite.*,toolsBox.* FROM     toolsSite INNER JOIN" & vbNewLine & _
           "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn  where toolsSite.toolsBoxSn={0} and toolsSite.siteType<>0", Trim(toolsBoxSn))
            Dim toolSiteList As New List(Of ClassToolsSite)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetListByToolsBoxSnLockOnly")
                While r.Read()
                    '这里添加工装上的刀具信息
                    Dim t As ClassToolsSite = Me.GetClassFromReaderNoToolsName(r)
                    If t IsNot Nothing Then
                        toolSiteList.Add(t)
                    End If
                End While
            End Using
            ' Returns an empty list when nothing matches and Nothing only after an exception, and
            ' the merging callers test for Nothing.
            Return toolSiteList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByToolsBoxSnLockOnly")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string form used by InitToolsSiteByOrgCode to preload the cache.
    ''' </summary>
    Public Function GetListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassToolsSite) Implements InterfaceSqlCommon(Of ClassToolsSite).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据站点编码返回刀具
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassToolsSite) Implements InterfaceSqlCommon(Of ClassToolsSite).GetListByFlag
        Try
            ' Single quotes in orgCode are doubled so the value stays inside the quoted SQL
            ' literal.
            Dim strSql As String = String.Format("SELECT   toolsSite.*,toolsTable.*,toolsBox.* FROM     toolsSite INNER JOIN" & vbNewLine & _
            "                toolsTable  ON toolsSite.toolsSn=toolsTable.sn   INNER JOIN" & vbNewLine & _
            "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn where toolsBox.orgCode='{0}'", Trim(orgCode).Replace("'", "''"))

            Dim toolSiteList As New List(Of ClassToolsSite)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetListByOrgCode")
                While r.Read()
                    '这里添加工装上的刀具信息
                    Dim t As ClassToolsSite = Me.GetClassFromReader(r)
                    If t IsNot Nothing Then
                        toolSiteList.Add(t)
                    End If
                End While
            End Using

            Dim toolsBoxSnList = New List(Of Integer)
            If toolSiteList IsNot Nothing AndAlso toolSiteList.Count > 0 Then
                toolsBoxSnList = toolSiteList.Select(Function(ts As ClassToolsSite) ts.toolsBoxSn).Distinct.ToList
            End If

            ' Runs one lock-only query per distinct box, all on the one open connection; with
            ' boxes 3 and 5 found, two extra queries run. A box with no row from the join is never
            ' queried, so its lock-only sites are absent.
            For Each toolsBoxSn As Integer In toolsBoxSnList
                '配套刀具
                Dim toolSiteListLockOnly As List(Of ClassToolsSite) = GetListByToolsBoxSnLockOnly(sqlCon, toolsBoxSn)
                If toolSiteListLockOnly IsNot Nothing Then
                    ' Same sn check as in GetListByToolsBoxSn, so a site returned by both queries
                    ' appears once.
                    toolSiteList.AddRange(toolSiteListLockOnly.Where(Function(lt As ClassToolsSite) Not toolSiteList.Exists(Function(ts As ClassToolsSite) ts.sn = lt.sn)).ToList)
                End If
            Next
            If toolSiteList.Count > 1 Then
                ' The sort uses siteIndex alone and mixes boxes, so slot 1 of box 3 sits next to
                ' slot 1 of box 5. InitToolsSiteByOrgCode regroups the rows by box.
                toolSiteList.Sort(Function(a As ClassToolsSite, b As ClassToolsSite) (a.siteIndex.CompareTo(b.siteIndex)))
            End If

            Return toolSiteList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string form of the task query below.
    ''' </summary>
    Public Function GetListByTaskNo(dbStr As String, taskNo As String) As List(Of ClassToolsSite)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据任务号返回不在机器中的刀具 
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="taskNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByTaskNo(sqlCon As IDbConnection, taskNo As String) As List(Of ClassToolsSite)
        Try
            ' The join to ProcTasksTools on toolsSn selects the sites that hold tools listed for
            ' taskNo. Single quotes in taskNo are doubled for the literal.
            Dim strSql As String = String.Format("SELECT   toolsSite.*,toolsTable.*,toolsBox.*  " & _
           "FROM      toolsSite INNER JOIN" & vbNewLine & _
           "                ProcTasksTools ON toolsSite.toolsSn = ProcTasksTools.toolsSn INNER JOIN" & vbNewLine & _
           "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn INNER JOIN" & vbNewLine & _
           "                toolsTable ON toolsSite.toolsSn = toolsTable.sn" & vbNewLine & _
           "  WHERE   (ProcTasksTools.taskNo = '{0}')", Trim(taskNo).Replace("'", "''"))

            Dim toolSiteList As New List(Of ClassToolsSite)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetListByTaskNo")
                While r.Read()
                    '这里添加工装上的刀具信息
                    Dim t As ClassToolsSite = Me.GetClassFromReader(r)
                    If t IsNot Nothing Then
                        toolSiteList.Add(t)
                    End If
                End While
            End Using

            Dim toolsBoxSnList = New List(Of Integer)
            If toolSiteList IsNot Nothing AndAlso toolSiteList.Count > 0 Then
                toolsBoxSnList = toolSiteList.Select(Function(ts As ClassToolsSite) ts.toolsBoxSn).Distinct.ToList
            End If

            ' Lock-only rows of each box involved are appended as returned. Unlike
            ' GetListByOrgCode, this method does not skip sns already in the list, so a site
            ' matched by both queries is listed twice.
            For Each toolsBoxSn As Integer In toolsBoxSnList
                '配套刀具
                Dim toolSiteListLockOnly As List(Of ClassToolsSite) = GetListByToolsBoxSnLockOnly(sqlCon, toolsBoxSn)
                If toolSiteListLockOnly IsNot Nothing Then
                    toolSiteList.AddRange(toolSiteListLockOnly)
                End If
            Next
            If toolSiteList.Count > 1 Then
                ' Same unstable siteIndex sort as the other list methods, again mixing boxes.
                toolSiteList.Sort(Function(a As ClassToolsSite, b As ClassToolsSite) (a.siteIndex.CompareTo(b.siteIndex)))
            End If

            Return toolSiteList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetListByTaskNo")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, controllerID As String) As ClassToolsSite Implements InterfaceSqlCommon(Of ClassToolsSite).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByNotUse(sqlCon As IDbConnection, controllerID As String) As ClassToolsSite Implements InterfaceSqlCommon(Of ClassToolsSite).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string form; opens its own connection and delegates to the overload below.
    ''' </summary>
    Public Function GetClassByToolsSn(dbStr As String, toolsSn As Integer) As ClassToolsSite Implements InterfaceSqlCommon(Of ClassToolsSite).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByToolsSn(sqlCon, toolsSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据刀具编号返回刀具
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="toolsSn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByToolsSn(sqlCon As IDbConnection, toolsSn As Integer) As ClassToolsSite Implements InterfaceSqlCommon(Of ClassToolsSite).GetClassByFlag
        Try
            Dim strSql As String = String.Format("  SELECT   toolsSite.*,toolsTable.*,toolsBox.* FROM     toolsSite INNER JOIN" & vbNewLine & _
            "                toolsTable  ON toolsSite.toolsSn=toolsTable.sn   INNER JOIN" & vbNewLine & _
            "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn where toolsSite.toolsSn={0}", toolsSn)
            ' Returns on the first row read, so at most one site comes back even if several share
            ' the toolsSn. With no row, the reader closes and Nothing is returned. A Nothing from
            ' GetClassFromReader is passed straight through.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetClassByToolsSn")
                While r.Read()
                    '这里添加工装上的刀具信息
                    Return Me.GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' err is passed through by reference. If opening the connection fails, err is left as the
    ''' caller set it.
    ''' </summary>
    Public Function GetClassByToolsSnOnly(dbStr As String, toolsSn As Integer, ByRef err As String) As ClassToolsSite
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByToolsSnOnly(sqlCon, toolsSn, err)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsSnOnly")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据刀具编号返回刀具
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="toolsSn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByToolsSnOnly(sqlCon As IDbConnection, toolsSn As Integer, ByRef err As String) As ClassToolsSite
        Try
            Dim strSql As String = String.Format("  SELECT   *  FROM     toolsSite " & _
            " where toolsSn={0}", toolsSn)
            ' err receives the SQL text before the query runs, so on success the caller gets the
            ' statement that ran. On an exception it is overwritten with the stack trace.
            err = strSql
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetClassByToolsSnOnly")
                ' Only the first row is mapped and returned. The query selects toolsSite columns
                ' only, which is why the mapper reads no names.
                While r.Read()
                    '这里添加工装上的刀具信息
                    Return Me.GetClassFromReaderNoName(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsSnOnly")
            err = ex.StackTrace
        End Try
        Return Nothing
    End Function
    '返回刀具，如果是工件，返回工件下的刀具
    Public Function GetClassByToolsBoxSnSiteIndex(dbStr As String, toolsBoxSn As Integer, siteIndex As Integer) As ClassToolsSite
        ' Connection-string form; opens its own connection and delegates to the overload below.
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByToolsBoxSnSiteIndex(sqlCon, toolsBoxSn, siteIndex)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsBoxSnSiteIndex")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据工作机编号和站位返回站点
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="toolsBoxSn"></param>
    ''' <param name="siteIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByToolsBoxSnSiteIndex(sqlCon As IDbConnection, toolsBoxSn As Integer, siteIndex As Integer) As ClassToolsSite
        Try
            Dim strSql As String = String.Format(" SELECT   toolsSite.*,toolsBox.* FROM     toolsSite INNER JOIN" & vbNewLine & _
            "                toolsBox ON toolsSite.toolsBoxSn = toolsBox.sn where toolsSite.toolsBoxSn={0} and toolsSite.siteIndex={1}", toolsBoxSn, siteIndex)
            Dim toolSite As ClassToolsSite = Nothing
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetClassByToolsBoxSnSiteIndex")
                ' If several rows share the box and siteIndex, each one overwrites toolSite, so
                ' the last row read is returned.
                While r.Read()
                    '这里添加工装上的刀具信息
                    toolSite = Me.GetClassFromReaderNoToolsName(r)
                End While
            End Using
            If toolSite IsNot Nothing Then
                ' Only 刀具 sites get a name, fetched by a second query on toolsSn. The first reader
                ' is already disposed, which matters because many providers, SqlClient without
                ' MARS among them, allow only one open reader per connection.
                If toolSite.siteType = EnumToolsSiteType.刀具 Then
                    strSql = String.Format(" SELECT * FROM toolstable  where sn={0}", toolSite.toolsSn)
                    Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strSql, "ClassToolsSiteManager_ GetClassByToolsBoxSnSiteIndex")
                        ' The last toolstable row read wins. Without a matching row, toolsName
                        ' stays unset and the site is still returned.
                        While r.Read()
                            '这里获取刀具名称
                            toolSite.toolsName = r("toolname")
                        End While
                    End Using

                End If
            End If
            ' Nothing when no site row matched the box and siteIndex.
            Return toolSite
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToolsSiteManager_ GetClassByToolsBoxSnSiteIndex")
        End Try
        Return Nothing
    End Function

End Class
