' Loads, looks up, inserts, updates and deletes route records held in the roadOrders table, and
' reads or clears the staging table roadOrdersTmp. Most operations come as a pair. The overload
' taking a connection string opens its own connection and hands it to the overload taking an
' IDbConnection. That overload builds the SQL text, runs it through ModuleSql and maps each row
' with GetClassFromReader or GetClassFromReaderTmp. Every failure is logged through ClassMyLog and
' turned into -1 or Nothing instead of being rethrown. A caller that already holds an open
' connection can chain several calls on it without reopening.
Imports NetLibrary
Imports CommonDll

''' <summary>
''' Several members are Private but carry an Implements clause, so the interface's GetClassByFlag,
''' GetListByFlag and DeleteByFlag overloads can only be reached through an InterfaceSqlCommon
''' reference, where they forward to the public methods.
''' </summary>
Public Class ClassRoadOrdersManager
    Implements InterfaceSqlCommon(Of ClassRoadOrders)

    ''' <summary>
    ''' 清空临时数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TruncateTmp(dbStr As String) As Integer
        Try
            ' The Using block disposes the connection even when the inner call returns early, so
            ' each call on this overload pays for one open and close.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The inner overload catches its own errors and returns -1, so the Catch below
                ' only sees failures from creating or opening the connection.
                Return TruncateTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ TruncateTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 清空临时数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TruncateTmp(sqlCon As IDbConnection) As Integer

        Try
            ' Truncate removes every staging row in one statement and leaves roadOrders untouched;
            ' the returned count is whatever ModuleSql.SqlExecuteNonQuery reports.
            Dim sqlStr As String = "truncate table roadOrdersTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_TruncateTmp ")
        End Try
        Return -1
    End Function
    Public Function GetListFromTmp(dbStr As String) As List(Of ClassRoadOrders)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetListFromTmp(sqlCon As IDbConnection) As List(Of ClassRoadOrders)
        Try
            Dim sqlStr As String = "select * from roadOrdersTmp"

            Dim lst As New List(Of ClassRoadOrders)
            ' Staging rows go through GetClassFromReaderTmp, which reads oprState and skips
            ' createMan, unlike the mapper used for roadOrders.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetListFromTmp")
                Do While r.Read
                    Dim ret As ClassRoadOrders = GetClassFromReaderTmp(r)
                    ' A row the mapper cannot convert comes back as Nothing and is dropped, so the
                    ' list can be shorter than the table without any error reaching the caller.
                    If ret IsNot Nothing Then
                        lst.Add(ret)
                    End If
                Loop
                ' An empty table gives an empty list, while a query or connection failure gives
                ' Nothing, so callers can tell "no rows" from "failed".
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetListFromRoadOrders(dbStr As String) As List(Of ClassRoadOrders)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromRoadOrders(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromRoadOrders")
        End Try
        Return Nothing
    End Function
    Public Function GetListFromRoadOrders(sqlCon As IDbConnection) As List(Of ClassRoadOrders)
        Try
            ' Every route is loaded with no filter; use GetListBycentersn to limit the result to
            ' one center.
            Dim sqlStr As String = "select * from roadOrders"

            Dim lst As New List(Of ClassRoadOrders)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetListFromRoadOrders")
                Do While r.Read
                    Dim ret As ClassRoadOrders = GetClassFromReader(r)
                    If ret IsNot Nothing Then
                        lst.Add(ret)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromRoadOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 如果返回-1表示不包含区间，否则是包含区间的index
    ''' </summary>
    ''' <param name="roadOrders"></param>
    ''' <param name="zoneSn"></param>
    ''' <param name="excludeOrdersn">排除指定路线</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsRoadOrdersContainsZonesn(roadOrders As List(Of ClassRoadOrders), zoneSn As Integer, excludeOrdersn As Integer) As Integer
        ' The result is a position in the list passed in, not an orderSn, so it is only meaningful
        ' against that same list.
        Dim index As Integer = 0
        For Each r As ClassRoadOrders In roadOrders
            ' VB's And evaluates both sides, so ZoneSnListArr is always read even for the excluded
            ' route. Example: routes [orderSn 5 with zones {3,7}, orderSn 8 with zones {7}],
            ' zoneSn 7 and excludeOrdersn 5: the first is skipped by the exclusion, the second
            ' matches, and 1 is returned.
            If r.ZoneSnListArr.Contains(zoneSn) = True And r.orderSn <> excludeOrdersn Then
                Return index
            End If
            index += 1
        Next
        ' Also returned for an empty list, or when only the excluded route holds the zone.
        Return -1
    End Function
    Public Function Delete(dbStr As String, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Delete

        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(sqlCon As IDbConnection, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Delete

        Try
            ' Only t.orderSn is used, so this issues the same statement as DeleteByorderSn; the
            ' other fields of t do not affect which row is removed.
            Dim sqlStr As String = "delete  from roadOrders where orderSn=" & t.orderSn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_Delete ")
        End Try
        Return -1
    End Function
    Public Function DeleteByFlag(dbStr As String, orderSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The interface's DeleteByFlag is keyed by orderSn here and deletes the same
                ' single route as Delete.
                Return DeleteByorderSn(sqlCon, orderSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_DeleteByorderSn ")
        End Try
        Return -1

    End Function
    Public Function DeleteByorderSn(sqlCon As IDbConnection, orderSn As Integer) As Integer

        Try
            Dim sqlStr As String = "delete  from roadOrders where orderSn=" & orderSn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ DeleteByorderSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Lets a caller holding an open connection delete through the interface with the same orderSn
    ''' rule.
    ''' </summary>
    Private Function DeleteByFlag1(sqlCon As IDbConnection, orderSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).DeleteByFlag
        Return DeleteByorderSn(sqlCon, orderSn)
    End Function
    ''' <summary>
    ''' In this overload the interface's string flag is the route name, so the lookup goes to
    ''' GetClassByorderName rather than by number.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, orderName As String) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByorderName(sqlCon, orderName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderName")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByorderSn(sqlCon As IDbConnection, orderSn As Integer) As ClassRoadOrders

        Try
            ' orderSn is numeric and is written straight into the text without quotes.
            Dim sqlStr As String = "select * from roadOrders where orderSn=" & orderSn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetClassByorderSn")
                ' The loop body returns on the first row, so at most one record comes back; no
                ' matching row ends the loop and falls through to Nothing. The Using disposes the
                ' reader on either path.
                Do While r.Read
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_GetClassByorderSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The interface's integer GetClassByFlag on a connection resolves to the lookup by orderSn.
    ''' </summary>
    Private Function GetClassByorderSn1(sqlCon As IDbConnection, orderSn As Integer) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Return GetClassByorderSn(sqlCon, orderSn)
    End Function
    Public Function GetClassByorderSn(dbStr As String, orderSn As Integer) As ClassRoadOrders
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByorderSn(sqlCon, orderSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same orderSn mapping for the connection-string form of the interface call.
    ''' </summary>
    Private Function GetClassByorderSnDbStr(dbStr As String, orderSn As Integer) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Return GetClassByorderSn(dbStr, orderSn)
    End Function
    Public Function GetClassByorderSnCsn(sqlCon As IDbConnection, orderSn As Integer, csn As Integer) As ClassRoadOrders

        Try
            ' Both conditions must hold, so a route whose orderSn exists under a different
            ' centersn yields Nothing; this lets a caller confirm that a route belongs to a given
            ' center.
            Dim sqlStr As String = "select * from roadOrders where orderSn=" & orderSn & " and centersn=" & csn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetClassByorderSnCsn")
                Do While r.Read
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_GetClassByorderSnCsn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByorderSnCsn(dbStr As String, orderSn As Integer, csn As Integer) As ClassRoadOrders
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByorderSnCsn(sqlCon, orderSn, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderSnCsn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByorderName(sqlCon As IDbConnection, orderName As String) As ClassRoadOrders

        Try
            ' The name is trimmed and every single quote is doubled before being placed in quotes,
            ' so A'B becomes 'A''B'. Insert and Update store names trimmed the same way, so a
            ' lookup with stray spaces still matches.
            Dim sqlStr As String = "select * from roadOrders where orderName='" & Trim(orderName).Replace("'", "''") & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetClassByorderName")
                Do While r.Read
                    ' When several routes share a name, the row returned is the first the database
                    ' yields, with no ordering; GetLastBycentersn picks the newest instead.
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderName")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByorderName1(sqlCon As IDbConnection, orderName As String) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Return GetClassByorderName(sqlCon, orderName)
    End Function
    ''' <summary>
    ''' Fields are read by column name with late binding. A value that cannot be converted to its
    ''' target property raises an exception, which is logged here and turned into Nothing so list
    ''' loaders skip the row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassFromReader

        Try
            Dim cur As New ClassRoadOrders
            With cur
                .centersn = r!centersn
                .createDate = r!createDate
                ' The stored name is trimmed on read, so names compare without padding whatever
                ' the column type keeps.
                .orderName = Trim(r!orderName)
                .orderSn = r!orderSn
                .zoneList = r!zoneList
                .createMan = r!createMan
                .avoidZoneList = r!avoidZoneList
            End With
            Return cur
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Mapper for roadOrdersTmp rows: it fills oprState, which the main mapper leaves unset, and
    ''' does not read createMan, which stays at its default.
    ''' </summary>
    Public Function GetClassFromReaderTmp(r As IDataReader) As ClassRoadOrders

        Try
            Dim cur As New ClassRoadOrders
            With cur
                .centersn = r!centersn
                .createDate = r!createDate
                .oprState = r!oprState
                .orderName = Trim(r!orderName)
                .orderSn = r!orderSn
                .zoneList = r!zoneList
                .avoidZoneList = r!avoidZoneList
            End With
            Return cur
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' In this overload the interface's integer flag is the center number.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBycentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListBycentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListBycentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassRoadOrders)

        Try
            ' The query filters on centersn only, so it returns every route of one center, and an
            ' empty list if the center has none.
            Dim sqlStr As String = "select * from roadOrders where centersn=" & centersn

            Dim lst As New List(Of ClassRoadOrders)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetListBycentersn")
                Do While r.Read
                    Dim ret As ClassRoadOrders = GetClassFromReader(r)
                    If ret IsNot Nothing Then
                        lst.Add(ret)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListBycentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-based form of the interface call, also keyed by centersn.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Return GetListBycentersn(sqlCon, centersn)
    End Function
    Public Function GetListByVsn(dbStr As String, vsn As Integer) As List(Of ClassRoadOrders)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVsn(sqlCon, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByVsn(sqlCon As IDbConnection, vsn As Integer) As List(Of ClassRoadOrders)

        Try
            ' Routes are selected through their TangCiSet links for one vsn. There is no DISTINCT,
            ' so a route linked to that vsn by several TangCiSet rows appears once per link, and
            ' only roadOrders columns are returned so the common mapper applies.
            Dim sqlStr As String = "SELECT roadOrders.*  FROM roadOrders INNER JOIN  TangCiSet ON roadOrders.orderSn = TangCiSet.orderSn " &
                " WHERE     (TangCiSet.vsn = " & vsn & ") "

            Dim lst As New List(Of ClassRoadOrders)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetListBycentersn")
                Do While r.Read
                    Dim ret As ClassRoadOrders = GetClassFromReader(r)
                    If ret IsNot Nothing Then
                        lst.Add(ret)
                    End If
                Loop
                Return lst
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据名字求某中心最近一条路线
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastBycentersn(dbStr As String, centersn As Integer, orderName As String) As ClassRoadOrders
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastBycentersn(sqlCon, centersn, orderName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetLastBycentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetLastBycentersn(sqlCon As IDbConnection, centersn As Integer, orderName As String) As ClassRoadOrders

        Try
            ' Both Insert and Update stamp createDate with the current time, so "top 1 ... order
            ' by createDate desc" gives the route of that name in that center that was most
            ' recently inserted or updated. Rows with equal stamps have no defined order between
            ' them. This is also a way to find the orderSn that Insert does not return.
            Dim sqlStr As String = "select top 1 * from roadOrders where centersn=" & centersn & " and orderName='" & Trim(orderName).Replace("'", "''") & "' order by createDate desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlStr, "GetListBycentersn")
                Do While r.Read
                    ' The database already limits the result to one row, so the loop at most maps
                    ' that row; no match returns Nothing.
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetLastBycentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(dbStr As String, flag As String) As List(Of ClassRoadOrders)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag1(dbStr As String, flag As String) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadOrders)

        Try

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag1(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    Public Function Insert(dbStr As String, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Insert

        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(sqlCon As IDbConnection, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Insert

        Try
            With t
                ' orderSn is not in the column list, so its value is left to the table. createDate
                ' comes from the clock, not from t.createDate. Text fields are trimmed and have
                ' their quotes doubled; centersn is numeric and unquoted. The result is the count
                ' from SqlExecuteNonQuery, not the new key.
                Dim sqlStr As String = "INSERT INTO roadOrders " &
            " (centersn, createDate, orderName, zoneList, createMan, avoidZoneList) " &
            " VALUES (" & t.centersn & ",'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Trim(.orderName).Replace("'", "''") & "','" & Trim(.zoneList).Replace("'", "''") & "','" & Trim(.createMan).Replace("'", "''") & "','" & Trim(.avoidZoneList).Replace("'", "''") & "')"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Update

        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(sqlCon As IDbConnection, t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Update

        Try
            With t
                ' Every update overwrites createDate with the current time, which moves the route
                ' to the top for GetLastBycentersn. createMan is not in the SET list, so the
                ' original creator is kept. The row is chosen by t.orderSn, so an orderSn with no
                ' row changes nothing.
                Dim sqlStr As String = "UPDATE roadOrders " &
            " SET centersn =" & .centersn & ", createDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', orderName ='" & Trim(.orderName).Replace("'", "''") & "', zoneList ='" & Trim(.zoneList).Replace("'", "''") & "',avoidZoneList='" & Trim(.avoidZoneList).Replace("'", "''") & "' where ordersn=" & t.orderSn
                ' The caller receives the count reported by SqlExecuteNonQuery, or -1 from the
                ' Catch when building or running the statement fails.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Update")
        End Try
        Return -1
    End Function

End Class
