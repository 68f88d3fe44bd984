' Reads, writes and caches group records held in the GroupInfo table, along with the _Grouping
' links that tie groups to vehicles and centers. Nearly every database operation comes as a pair
' of overloads. One takes a connection string, opens a connection in a Using block and delegates
' to the other. The other runs on an IDbConnection that is already open, so a caller holding a
' connection can run several calls on it. Query results are mapped row by row through
' GetGroupInfoFromReader, and rows that fail to map are skipped. Exceptions are logged through
' ClassMyLog and turned into Nothing, -1 or 0 rather than rethrown, and the GroupList region keeps
' an in-memory list keyed by groupID that Add, Remove and the lookup methods share.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary
Public Class ClassGroupManager
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, and turns
    ''' Nothing into an empty string. For example, O'Neil becomes O''Neil. Only quotes are changed,
    ''' so % and _ in a value still act as wildcards wherever the result is placed in a LIKE
    ''' pattern.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal s As String) As String
        Return If(s, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' The connection opened from dbStr is disposed when the Using block exits, including the early
    ''' Return. A failure to open it, or any failure logged inside the inner overload, ends with
    ''' Nothing rather than an empty list, so callers must check for Nothing.
    ''' </summary>
    Public Function GetGroupListForCorrect(ByVal dbStr As String) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupListForCorrect(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupListForCorrect")
        End Try
        Return Nothing
    End Function
#Region " 类变量定义及属性 "

    Private IsSelectedValue As Boolean
    Public Property IsSelected() As Boolean
        Get
            Return IsSelectedValue
        End Get
        Set(ByVal Value As Boolean)
            IsSelectedValue = Value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Expects an open connection. The query walks UserInfo to _Grouping on matching CenterSN, then
    ''' _Grouping to GroupInfo on GroupID. It keeps only groups whose own CenterSN differs from the
    ''' user's center, so it finds groups linked under a center other than the one that owns them.
    ''' DISTINCT collapses the duplicates produced when several users share that center.
    ''' </summary>
    Public Function GetGroupListForCorrect(ByVal sqlCon As IDbConnection) As List(Of ClassGroup)
        Try
            '如果存在需更正的群组 
            Dim str As String

            str = " SELECT   distinct  GroupInfo.* " & _
                  " FROM         UserInfo INNER JOIN " & _
                  " _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
                  " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " & _
                  " where" & _
                  " groupinfo.centersn<>userinfo.centersn order by groupinfo.centersn"
            ' A row that fails to map is dropped, and no matching rows gives an empty list. An
            ' exception anywhere in the query gives Nothing instead.
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupListForCorrect")
                Dim mylist = New List(Of ClassGroup)
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
                Return mylist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupListForCorrect")
        End Try
        Return Nothing
    End Function
    Public Function GetPublicGroup(csn As Integer, dbStr As String) As List(Of ClassGroup)
        Try
            ' Same open-and-delegate pattern as the other connection-string overloads; csn is only
            ' passed through.
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetPublicGroup(csn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPublicGroup")
        End Try
        Return Nothing
    End Function

    Public Function GetPublicGroup(csn As Integer, sqlCon As IDbConnection) As List(Of ClassGroup)
        Try

            ' Selects every group flagged isshare=1 from the whole table. The reader is logged
            ' under the tag GetGroupInfoByGroupID, which is the name to search for in the log when
            ' this query fails.
            Dim str = "select * from groupinfo where isshare=1"
            Dim g5 = New List(Of ClassGroup)
            Using r2 = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByGroupID")
                While r2.Read()
                    Dim g2 = GetGroupInfoFromReader(r2)
                    If g2 IsNot Nothing Then g5.Add(g2)
                End While
            End Using
            Return g5

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPublicGroup")
        End Try
        Return Nothing
    End Function
    Public Function GetAllSubGroup(groupId As Integer, dbStr As String) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllSubGroup(groupId, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllSubGroup")
        End Try
        Return Nothing
    End Function

    Public Function GetAllSubGroup(groupId As Integer, sqlCon As IDbConnection) As List(Of ClassGroup)
        Try

            ' Recursive CTE: the anchor row is the group itself, and each pass adds the rows whose
            ' belongto equals a groupid already found. For example, if group 5 has child 8 and 8
            ' has child 12, the result is 5, 8, 12, with the starting group included. An unknown
            ' groupId returns an empty list. A belongto chain that loops back keeps recursing
            ' until the server stops the query; that error is logged and Nothing is returned.
            Dim str = $"            With temp_users As(
            Select * From GroupInfo Where groupId = {groupId}
            union all
                Select  a.* From GroupInfo A, temp_users B Where b.groupid = a.belongto)
            Select * From temp_users"
            Dim g5 = New List(Of ClassGroup)
            Using r2 = ModuleSql.SqlGetReader(sqlCon, str, "GetAllSubGroup")
                While r2.Read()
                    Dim g2 = GetGroupInfoFromReader(r2)
                    If g2 IsNot Nothing Then g5.Add(g2)
                End While
            End Using
            Return g5

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllSubGroup")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByGroupID(ByVal groupID As Integer, ByVal sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try


            ' Joins each _Grouping link of the group to its Vehicle row and to the group row, so
            ' every result row carries both vehicle and group columns.
            ' ClassVehicleInfoManager.GetVehicleInfoFromReader maps each row with the flags True
            ' and False. Rows it returns as Nothing are skipped. A group with no links yields an
            ' empty list.
            Dim str As String = "SELECT     Vehicle.*, GroupInfo.*  " & _
                 "FROM         Vehicle INNER JOIN " & _
                    " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                    " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " & _
                          " where _Grouping.GroupID = " & groupID

            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetVehicleListByGroupID")
                Dim mylist = New List(Of ClassVehicleInfo)
                While r.Read()
                    Dim v = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, True, False)
                    If v IsNot Nothing Then mylist.Add(v)
                End While
                Return mylist
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates to the overload above; any failure is logged and
    ''' gives Nothing.
    ''' </summary>
    Public Function GetVehicleListByGroupID(ByVal groupID As Integer, ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByGroupID(groupID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function

    Public Function GetGroupInfoByGroupID(ByVal groupID As Integer, ByVal sqlCon As IDbConnection) As ClassGroup
        Try

            ' Returns the first row that maps successfully. If no row matches, or every row fails
            ' to map, the loop ends and the method falls through to Nothing, the same result the
            ' Catch gives on an exception.
            Dim str As String = "SELECT  * FROM GroupInfo WHERE    GroupID=" & groupID
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByGroupID")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then Return g
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupID")
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection from dbStr and returns whatever the connection overload returns, or
    ''' Nothing if opening fails.
    ''' </summary>
    Public Function GetGroupInfoByGroupID(ByVal groupID As Integer, ByVal dbStr As String) As ClassGroup
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByGroupID(groupID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only g.groupID is read from g. If g is Nothing, the inner overload fails and logs the
    ''' exception. When an exception is caught here, the function ends without a Return, so Visual
    ''' Basic yields 0, the default Integer.
    ''' </summary>
    Public Function DeleteGroupInfoByCenterSNGroupID(g As ClassGroup, centersn As Integer, ByVal dbStr As String) As Integer
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteGroupInfoByCenterSNGroupID(g, centersn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSNGroupID")
        End Try

    End Function
    Public Function DeleteGroupInfoByCenterSNGroupID(g As ClassGroup, centersn As Integer, ByVal sqlCon As IDbConnection) As Integer
        Try


            ' Both conditions must hold, so a groupID owned by a different center deletes nothing.
            ' Only the GroupInfo row is removed; _Grouping links and child groups whose belongto
            ' points at it are not touched here. The result is whatever
            ' ModuleSql.SqlExecuteNonQuery returns, or 0 after a logged exception.
            Dim str = String.Format("delete from groupInfo where groupid={0} and centersn={1}", g.groupID, centersn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSNGroupID")
        End Try

    End Function

    ''' <summary>
    ''' Opens its own connection; on a caught exception the function ends without a Return and
    ''' yields 0.
    ''' </summary>
    Public Function DeleteGroupInfoByGroupID(groupID As Integer, ByVal dbStr As String) As Integer
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteGroupInfoByGroupID(groupID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByGroupID")
        End Try
    End Function
    Public Function DeleteGroupInfoByGroupID(groupID As Integer, ByVal sqlCon As IDbConnection) As Integer
        Try


            ' Deletes by groupID alone, whatever center owns the group. Exceptions are logged
            ' under the tag DeleteGroupInfoByCenterSNGroupID, not this method's own name.
            Dim str = String.Format("delete from groupInfo where groupid={0}", groupID)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSNGroupID")
        End Try

    End Function


    ''' <summary>
    ''' Opens its own connection; a caught exception makes the function yield 0, the Integer
    ''' default.
    ''' </summary>
    Public Function DeleteGroupInfoByCenterSN(centersn As Integer, ByVal dbStr As String) As Integer
        Try


            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteGroupInfoByCenterSN(centersn, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSN")
        End Try

    End Function
    Public Function DeleteGroupInfoByCenterSN(centersn As Integer, ByVal sqlCon As IDbConnection) As Integer
        Try


            ' Removes every GroupInfo row of the center in one statement, parents and children
            ' alike, whatever their belongto.
            Dim str = String.Format("delete from groupInfo where  centersn={0}", centersn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSN")
        End Try

    End Function
 
    ''' <summary>
    ''' Opens its own connection; a caught exception makes the function yield 0.
    ''' </summary>
    Public Function DeleteGroupInfoByGroupName(groupName As String, ByVal dbStr As String) As Integer
        Try


            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteGroupInfoByGroupName(groupName, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByGroupName")
        End Try

    End Function
    Public Function DeleteGroupInfoByGroupName(groupName As String, ByVal sqlCon As IDbConnection) As Integer
        Try


            ' Unlike the insert and lookup methods, groupName is not trimmed here, so it must
            ' match the stored text exactly. Stored names are trimmed on insert, so " A" does not
            ' match "A". Matching rows of every center are deleted.
            Dim str = String.Format("delete from groupInfo where groupName='{0}'", EscapeSql(groupName))
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByGroupName")
        End Try

    End Function
    ''' <summary>
    ''' There is no Try here. A failure to open the connection propagates to the caller instead of
    ''' being logged. Failures inside the inner overload are logged there and give 0.
    ''' </summary>
    Public Function InsertGroupInfo(ByVal g As ClassGroup, dbstr As String) As Integer
        Using sqlCon = ModuleSql.GetIDbConntion(dbstr)
            sqlCon.Open()
            Return InsertGroupInfo(g, sqlCon)
        End Using
    End Function
    Public Function InsertGroupInfo(ByVal g As ClassGroup, ByVal sqlCon As IDbConnection) As Integer
        Try
            ' GroupID and CreateDate are not in the column list, so their values come from the
            ' table itself. Text fields are trimmed and then escaped. IsShare is concatenated as
            ' the text True or False. For example, Centersn 3, GroupName " Fleet A ", belongto -1
            ' and IsShare True produce VALUES (3,'Fleet A', ..., -1,'True').
            Dim str As String = "INSERT INTO GroupInfo " & _
               "([CenterSN], [GroupName], [GroupManager], [GroupAddress], [GroupPhone], [belongto], [isShare]) " & _
               "VALUES (" & _
               g.Centersn & ",'" & EscapeSql(Trim(g.GroupName)) & "', '" & EscapeSql(Trim(g.GroupManager)) & "', '" & EscapeSql(Trim(g.GroupAddress)) & "', '" & EscapeSql(Trim(g.GroupPhone)) & "'," & g.belongto & ",'" & g.IsShare & "')"



            ' Returns whatever ModuleSql.SqlExecuteNonQuery returns. After a logged exception the
            ' function ends without a Return and yields 0.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertGroupInfo")
        End Try
    End Function
 
    ''' <summary>
    ''' Returns -1 both when opening the connection fails and when the inner overload fails. Callers
    ''' can therefore test for -1 to detect any failure of this pair.
    ''' </summary>
    Public Function UpdateGroupInfo(ByVal g As ClassGroup, ByVal dbStr As String) As Integer

        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateGroupInfo(g, sqlCon)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateGroupInfo")
        End Try
        Return -1
    End Function
    Public Function UpdateGroupInfo(ByVal g As ClassGroup, ByVal sqlCon As IDbConnection) As Integer

        Try
            ' Rewrites name, manager, address, phone, isShare and belongto for the row with
            ' g.groupID, leaving CenterSN and CreateDate as stored. A groupID with no row updates
            ' nothing and raises no error.
            Dim str As String = "UPDATE GroupInfo SET " & _
               "GroupName = '" & EscapeSql(Trim(g.GroupName)) & "', GroupManager = '" & EscapeSql(Trim(g.GroupManager)) & "', GroupAddress = '" & EscapeSql(Trim(g.GroupAddress)) & "', GroupPhone = '" & EscapeSql(Trim(g.GroupPhone)) & "' , isShare='" & g.IsShare & "',belongto=" & g.belongto & "  " & _
               " WHERE  GroupID = " & g.groupID


            Return ModuleSql.SqlExecuteNonQuery(sqlCon, str)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateGroupInfo")
        End Try
        Return -1
    End Function


  
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetEmptyGroupList(dbStr As String, centersn As Integer) As List(Of ClassGroup)
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEmptyGroupList(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEmptyGroupList")
        End Try
        Return Nothing
    End Function
    Public Function GetEmptyGroupList(ByVal sqlCon As IDbConnection, centersn As Integer) As List(Of ClassGroup)
        Try

      
            ' The subquery collects the center's group IDs that appear in at least one _Grouping
            ' row. NOT IN then keeps the center's groups with no links at all. For example, if
            ' center 2 owns groups 4 and 6 and only 4 has links, the result is group 6.
            Dim str As String = " select * from GroupInfo where GroupID not in " & _
                " (SELECT     GroupInfo.groupid " & _
                " FROM         GroupInfo INNER JOIN " & _
                "                      _Grouping ON GroupInfo.GroupID = _Grouping.GroupID where groupinfo.CenterSN =" & centersn & ")" & _
                "                       and groupinfo.CenterSN=" & centersn
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetEmptyGroupList")
                Dim myList = New List(Of ClassGroup)
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then myList.Add(g)
                End While
                Return myList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEmptyGroupList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a ClassGroup from the current row. It needs the columns GroupID, belongto, Centersn,
    ''' IsShare and CreateDate, so every query feeding it selects GroupInfo.* or *. A DBNull or
    ''' unconvertible value in those columns makes CInt, CBool or CDate throw. That error is logged
    ''' as Critical and the method returns Nothing, which every caller treats as a row to skip. Text
    ''' fields go through ModuleIsDBNull.isStrDbNull and are trimmed.
    ''' </summary>
    Public Function GetGroupInfoFromReader(ByVal r As IDataReader) As ClassGroup
        Try
            Dim group = New ClassGroup With {.groupID = CInt(r("GroupID")),
             .GroupName = Trim(ModuleIsDBNull.isStrDbNull(r, "GroupName")),
            .GroupManager = Trim(ModuleIsDBNull.isStrDbNull(r, "GroupManager")),
            .GroupAddress = Trim(ModuleIsDBNull.isStrDbNull(r, "GroupAddress")),
            .GroupPhone = Trim(ModuleIsDBNull.isStrDbNull(r, "GroupPhone")),
            .belongto = CInt(r("belongto")),
            .Centersn = CInt(r("Centersn")),
            .IsShare = CBool(r("IsShare")),
            .CreateDate = CDate(r("CreateDate"))}
            Return group
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' There is no Try here, so a failure to open the connection reaches the caller. Failures
    ''' inside the inner overload are logged and give Nothing.
    ''' </summary>
    Public Function GetGroupInfoList(ByVal dbStr As String) As List(Of ClassGroup)
        Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
            sqlCon.Open()
            Return GetGroupInfoList(sqlCon)
        End Using
    End Function
  
    Public Function GetGroupInfoList(ByVal sqlCon As IDbConnection) As List(Of ClassGroup)
        Try
            Dim myList = New List(Of ClassGroup)
            ' Reads the whole table, every center included, without ordering.
            Dim str As String = "select * from groupinfo "

            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoList")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then myList.Add(g)
                End While
            End Using
            Return myList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoList")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupName(centersn As Integer, groupName As String, ByVal sqlCon As IDbConnection) As ClassGroup
        Try

            ' The name is trimmed and escaped before comparison. The first row that maps is
            ' returned, and Nothing is returned when no group of that center has the name.
            Dim str As String = "SELECT    * FROM GroupInfo WHERE   CenterSN = " & _
                centersn & " and GroupName='" & EscapeSql(Trim(groupName)) & "'"
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByCentersnGroupName")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then Return g
                End While

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupNameBelongTo(centersn As Integer, groupName As String, belongTo As Integer, ByVal sqlCon As IDbConnection) As ClassGroup
        Try

            ' Adding belongTo lets the same name exist under different parents in one center and
            ' still be found. Both the reader and the log use the tag
            ' GetGroupInfoByCentersnGroupName.
            Dim str As String = $"SELECT    * FROM GroupInfo WHERE   CenterSN = {centersn} and GroupName='{EscapeSql(Trim(groupName))}' and belongTo={belongTo}"
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByCentersnGroupName")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then Return g
                End While

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the lookup above; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoByCentersnGroupName(centersn As Integer, groupName As String, ByVal dbStr As String) As ClassGroup
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByCentersnGroupName(centersn, groupName, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByGroupManager(GroupManager As String, ByVal sqlCon As IDbConnection) As ClassGroup
        Try

            ' If one manager runs several groups, only the first row returned is used. With no
            ' ORDER BY, which row comes first is up to the database.
            Dim str As String = "SELECT    * FROM GroupInfo WHERE    GroupManager='" & EscapeSql(Trim(GroupManager)) & "'"
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByGroupManager")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then Return g
                End While

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupManager")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoByGroupManager(GroupManager As String, ByVal dbStr As String) As ClassGroup
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByGroupManager(GroupManager, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupManager")
        End Try
        Return Nothing
    End Function

    Public Function GetGroupInfoByVehiclesn(vehiclesn As Integer, sqlCon As IDbConnection) As List(Of ClassGroup)
        Try

            ' Lists every group the vehicle is linked to through _Grouping, across all centers.
            Dim str As String = "SELECT     GroupInfo.* " & _
                " FROM         GroupInfo INNER JOIN " & _
                " _Grouping ON GroupInfo.GroupID = _Grouping.GroupID " & _
                " where" & _
                " _Grouping.VehicleSN=" & vehiclesn
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByVehiclesn")
                Dim myList = New List(Of ClassGroup)
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then myList.Add(g)
                End While
                ' No links returns Nothing rather than an empty list, so callers must test for
                ' Nothing in both the empty and the failed case.
                If myList.Count > 0 Then
                    Return myList
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByVehiclesn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoByVehiclesn(vehicleSn As Integer, dbStr As String) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByVehiclesn(vehicleSn, sqlCon)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByVehiclesn")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByVehiclesn(sqlCon As IDbConnection, vehiclesn As Integer, centersn As Integer) As ClassGroup
        Try
            ' Narrows the links to one center through _Grouping.CenterSN and returns a single
            ' group. Mapping is done by ModuleSql.GetClassFromDataReader(Of ClassGroup), not by
            ' GetGroupInfoFromReader, so its column handling can differ from the other lookups.
            Dim str = $"SELECT   GroupInfo.* 
FROM      GroupInfo INNER JOIN 
                _Grouping ON GroupInfo.GroupID = _Grouping.GroupID 
 where  _Grouping.CenterSN={centersn} and                _Grouping.VehicleSN={vehiclesn}"
            Return ModuleSql.GetClassFromDataReader(Of ClassGroup)(sqlCon, str, "GetGroupInfoByVehiclesn")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByVehiclesn")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByVehiclesn(dbStr As String, vehiclesn As Integer, centersn As Integer) As ClassGroup
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByVehiclesn(sqlCon, vehiclesn, centersn)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByVehiclesn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' isShare chooses the share filter and isOriTxt chooses whether the name is trimmed. With both
    ''' defaults, the trimmed name is matched and shared and unshared groups are both returned.
    ''' </summary>
    Public Function GetGroupInfoByGroupName(groupName As String, ByVal sqlCon As IDbConnection, Optional isShare As EnumYesNoAll = EnumYesNoAll.无, Optional ByVal isOriTxt As Boolean = False) As List(Of ClassGroup)
        Try

            Dim str As String = "SELECT * FROM GroupInfo WHERE    GroupName='" & EscapeSql(Trim(groupName)) & "' "
            ' With isOriTxt set, the name is escaped but not trimmed, so leading or trailing
            ' spaces must match the stored value exactly.
            If isOriTxt Then str = "SELECT * FROM GroupInfo WHERE    GroupName='" & EscapeSql(groupName) & "' "
            ' EnumYesNoAll.否 appends isShare='False' and EnumYesNoAll.是 appends isShare='True',
            ' since a Boolean concatenated to a String gives that text. Any other value, including
            ' the default EnumYesNoAll.无, adds no filter.
            Select Case isShare
                Case EnumYesNoAll.否
                    str += " and isShare='" & False & "'"
                Case EnumYesNoAll.是
                    str += " and isShare='" & True & "'"
            End Select
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByGroupName")
                Dim mylist = New List(Of ClassGroup)
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
                ' No matching row returns Nothing rather than an empty list, just as an exception
                ' does.
                If mylist.Count > 0 Then
                    Return mylist
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes both optional arguments through unchanged to the connection overload.
    ''' </summary>
    Public Function GetGroupInfoByGroupName(groupName As String, dbStr As String, Optional isShare As EnumYesNoAll = EnumYesNoAll.无, Optional ByVal isOriTxt As Boolean = False) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByGroupName(groupName, sqlCon, isShare, isOriTxt)

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupName")
        End Try
        Return Nothing
    End Function
 
    Public Function GetGroupInfoByCentersnGroupID(csn As Integer, groupID As Integer, ByVal sqlCon As IDbConnection) As ClassGroup
        Try

            ' Matches only when the group exists and belongs to center csn, so a known groupID
            ' from another center gives Nothing.
            Dim str As String = "SELECT  * FROM GroupInfo WHERE GroupID=" & groupID & "  and  CenterSN = " & csn
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoByCentersnGroupID")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then Return g
                End While

            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoByCentersnGroupID(csn As Integer, groupID As Integer, ByVal dbStr As String) As ClassGroup
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoByCentersnGroupID(csn, groupID, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoListByGroupNameGroupPhone(dbStr As String, ByVal groupName As String, groupPhone As String) As List(Of ClassGroup)
        Try


            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByGroupNameGroupPhone(sqlCon, groupName, groupPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameGroupPhone")
        End Try
        Return Nothing
    End Function

    Public Function GetGroupInfoListByGroupNameGroupPhone(sqlCon As IDbConnection, groupName As String, groupPhone As String) As List(Of ClassGroup)
        Try

            Dim mylist = New List(Of ClassGroup)
            ' Both values are trimmed and must match exactly. The search spans every center and
            ' returns an empty list when nothing matches.
            Dim str As String = "select * from groupinfo where groupName='" & EscapeSql(Trim(groupName)) & "' and groupPhone='" & EscapeSql(Trim(groupPhone)) & "'"
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByGroupNameGroupPhone")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameGroupPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoListByGroupNameLike(ByVal dbStr As String, groupName As String, centersn As Integer) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByGroupNameLike(sqlCon, groupName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupNameLike(ByVal sqlCon As IDbConnection, groupName As String, centersn As Integer) As List(Of ClassGroup)
        Try

            Dim mylist = New List(Of ClassGroup)
            ' Matches the trimmed name anywhere inside groupName within one center. For example,
            ' "bus" finds "School bus 2". An empty name becomes '%%' and returns every group of
            ' the center.
            Dim str As String = "select * from groupinfo where groupName like '%" & EscapeSql(Trim(groupName)) & "%' and centersn=" & centersn
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByGroupNameLike")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates to the overload that searches all centers.
    ''' </summary>
    Public Function GetGroupInfoListByGroupName(ByVal dbStr As String, groupName As String) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByGroupName(sqlCon, groupName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupName(ByVal sqlCon As IDbConnection, groupName As String) As List(Of ClassGroup)
        Try

            Dim mylist = New List(Of ClassGroup)
            ' Exact trimmed-name match over every center, with no center filter, unlike the
            ' overload that also takes centersn.
            Dim str As String = "select * from groupinfo where groupName='" & EscapeSql(Trim(groupName)) & "'"
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByGroupName")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates to the center-filtered overload.
    ''' </summary>
    Public Function GetGroupInfoListByGroupName(ByVal dbStr As String, groupName As String, centersn As Integer) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByGroupName(sqlCon, groupName, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupName(ByVal sqlCon As IDbConnection, groupName As String, centersn As Integer) As List(Of ClassGroup)
        Try

            Dim mylist = New List(Of ClassGroup)
            ' Same exact trimmed-name match, restricted to one center.
            Dim str As String = "select * from groupinfo where groupName='" & EscapeSql(Trim(groupName)) & "' and centersn=" & centersn
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByGroupName")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoListByCentersnBelongTo(centersn As Integer, ByVal dbStr As String, gid As Integer) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByCentersnBelongTo(centersn, sqlCon, gid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByCentersnBelongTo")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByCentersnBelongTo(centersn As Integer, sqlCon As IDbConnection, gid As Integer) As List(Of ClassGroup)
        Try

            Dim mylist = New List(Of ClassGroup)
            ' Returns only the direct children of gid in the center, one level deep.
            ' GetAllSubGroupsByGroupID walks the whole subtree instead. A gid of -1 returns the
            ' center's top-level groups when belongto -1 marks a root, as
            ' GetGroupInfoListByCentersn treats it.
            Dim str As String = "select * from groupinfo where centersn=" & centersn & " and belongto=" & gid
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByCentersnBelongTo")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByCentersnBelongTo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetAllSubGroupsByGroupID(centersn As Integer, ByVal dbStr As String, gid As Integer) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllSubGroupsByGroupID(centersn, sqlCon, gid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllSubGroupsByGroupID")
        End Try
        Return Nothing
    End Function

    Public Function GetAllSubGroupsByGroupID(centersn As Integer, sqlCon As IDbConnection, gid As Integer) As List(Of ClassGroup)
        Try
            ' The anchor row is restricted to the center, but the recursive step is not.
            ' Descendants are followed by belongto alone and can include groups owned by other
            ' centers. A gid that is not in the center yields an empty list.
            Dim str = "with temp_groups as( " & _
                      " select * from groupinfo where centersn=" & centersn & " and groupid=" & gid & " " & _
                      "union all " & _
                      " select  a.* from groupinfo A,temp_groups B where b.groupid=a.belongto) " & _
                      " select * from temp_groups "
            Dim mylist = New List(Of ClassGroup)

            ' The reader is given an empty tag, unlike the other queries.
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllSubGroupsByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; failures give Nothing.
    ''' </summary>
    Public Function GetGroupInfoListByGroupIdList(ByVal dbStr As String, ByVal groupIDList As List(Of Integer)) As List(Of ClassGroup)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByGroupIdList(sqlCon, groupIDList)


            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupIdList")
        End Try

        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupIdList(ByVal sqlCon As IDbConnection, ByVal groupIDList As List(Of Integer)) As List(Of ClassGroup)
        Try
            Dim mylist = New List(Of ClassGroup)
            ' String.Join turns the IDs into the IN list, so [4, 9, 15] gives in(4,9,15) and the
            ' rows are sorted by name. An empty list gives in(), which the server rejects. A
            ' Nothing list makes String.Join throw. Both cases are logged and return Nothing.
            Dim str As String = String.Format("SELECT  *  FROM GroupInfo where groupid in({0}) order by groupName asc", String.Join(",", groupIDList))
            Using r = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByGroupIdList")
                While r.Read()
                    Dim g = GetGroupInfoFromReader(r)
                    If g IsNot Nothing Then mylist.Add(g)
                End While
            End Using
            Return mylist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupIdList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and delegates; exceptions are logged under the tag
    ''' GetGroupInfoByCentersn.
    ''' </summary>
    Public Function GetGroupInfoListByCentersn(centersn As Integer, ByVal dbStr As String) As List(Of ClassGroup)
        Try

            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetGroupInfoListByCentersn(centersn, sqlCon)


            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByCentersn(centersn As Integer, sqlCon As IDbConnection) As List(Of ClassGroup)
        Try
           
            Dim myList = New List(Of ClassGroup)
            ' Unions three sets of group IDs. The first is the center's groups whose belongto
            ' names an existing group. The second is the center's groups with belongto -1. The
            ' third is any group linked by a _Grouping row of this center, even one owned
            ' elsewhere. A center group whose parent row is missing and whose belongto is not -1
            ' appears only through the third set. UNION removes duplicate IDs before the outer
            ' query sorts by name.
            Dim str As String = "SELECT  *  " & _
                                    "FROM GroupInfo as c  " & _
                                    "WHERE     (c.GroupID IN " & _
                                                " (SELECT b.groupid " & _
                                                "FROM GroupInfo as b,GroupInfo as a " & _
                                                "where  " & _
                                                "(b.centersn=" & centersn & " and a.GroupID=b.belongto ) " & _
                                                "union " & _
                                                " select b.groupid from groupinfo as b " & _
                                                "where (b.centersn=" & centersn & " and b.belongto=-1) " & _
                                                "union " & _
                                             " SELECT d.GroupID " & _
                                             "FROM  GroupInfo as d INNER JOIN " & _
                                             "_Grouping ON d.GroupID = _Grouping.GroupID " & _
                                             "WHERE (_Grouping.CenterSN = " & centersn & ")" & _
                                                                               ")" & _
                                   ") order by groupName asc"
            Using r2 = ModuleSql.SqlGetReader(sqlCon, str, "GetGroupInfoListByCentersn")
                While r2.Read()
                    Dim g2 = GetGroupInfoFromReader(r2)
                    If g2 IsNot Nothing Then myList.Add(g2)
                End While
            End Using
            Return myList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a ClassGroup from a split text message through ClassGroup.FromStr. The fields start
    ''' at index 3 when isClient is 0, at 4 for EnumIsClient.服务器端, and at 3 for any other value.
    ''' </summary>
    Public Function GetGroupFromStr(mystr As String(), isClient As EnumIsClient) As ClassGroup
        Try
            Dim startNum As Integer = 3
            Select Case isClient
                Case 0
                    startNum = 3
                Case EnumIsClient.服务器端
                    startNum = 4
            End Select
            Dim g = New ClassGroup
            ' An array shorter than seven elements returns a blank ClassGroup rather than Nothing,
            ' so Add still stores it.
            If mystr.Length < 7 Then Return g
            g.FromStr(mystr, startNum)
            Return g
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromStr")
        End Try
        Return Nothing
    End Function
 
#Region " 群组列表 "
    ''' <summary>
    ''' This is the in-memory list every method in this region reads and changes. The setter
    ''' replaces the reference, so Clear and Add act on whatever list was last assigned, including
    ''' one the caller still holds.
    ''' </summary>
    Private groupListValue As New List(Of ClassGroup)
    Public Property GroupList() As List(Of ClassGroup)
        Get
            Return groupListValue
        End Get
        Set(ByVal Value As List(Of ClassGroup))
            groupListValue = Value
        End Set
    End Property
    Public Sub Clear()
        GroupList.Clear()
    End Sub
    ''' <summary>
    ''' Parses the message with GetGroupFromStr and passes the result to the Add overload below. A
    ''' parse failure gives Nothing, which that overload ignores.
    ''' </summary>
    Public Sub Add(mystr As String(), isClient As EnumIsClient)
        Add(GetGroupFromStr(mystr, isClient))
    End Sub
    ''' <summary>
    ''' Adds or replaces by groupID. When no entry has the groupID, g is appended. Otherwise the
    ''' existing entry at that index is replaced by g. For example, adding a renamed group 7
    ''' overwrites the old group 7 in place and keeps its position.
    ''' </summary>
    Public Sub Add(g As ClassGroup)

        If g IsNot Nothing Then
            If IsContainsGroup(g) Is Nothing Then
                GroupList.Add(g)
            Else
                Dim i As Integer = GetGroupIndex(g)
                If i <> -1 Then GroupList(i) = g
            End If

        End If
    End Sub
    ''' <summary>
    ''' Removes the stored entry with the same groupID, which need not be the same instance as g.
    ''' Nothing happens when no entry matches or g is Nothing.
    ''' </summary>
    Public Sub Remove(ByVal g As ClassGroup)
        If g IsNot Nothing Then
            Dim mymes = IsContainsGroup(g)
            If mymes IsNot Nothing Then
                GroupList.Remove(mymes)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Linear scan returning the first stored group with g's groupID, or Nothing. If g is Nothing
    ''' and the list is not empty, the access throws, is logged, and Nothing is returned.
    ''' </summary>
    Public Function IsContainsGroup(ByVal g As ClassGroup) As ClassGroup
        Try
            Dim Ret As ClassGroup

            For i As Integer = 0 To GroupList.Count - 1
                If GroupList(i).groupID = g.groupID Then
                    Ret = GroupList(i)
                    Return Ret
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsGroup")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same scan as IsContainsGroup, but returns the position, or -1 when there is no match. Add
    ''' relies on -1 to skip the replacement.
    ''' </summary>
    Public Function GetGroupIndex(ByVal g As ClassGroup) As Integer
        Try
            Dim Ret As Integer

            For i As Integer = 0 To GroupList.Count - 1
                If GroupList(i).groupID = g.groupID Then
                    Ret = i
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Compares gname with the stored names unchanged. Names loaded from the database were trimmed,
    ''' so a padded gname does not match. The first match is returned, or Nothing.
    ''' </summary>
    Public Function GetGroupByGroupName(ByVal gname As String) As ClassGroup
        Try


            For i As Integer = 0 To GroupList.Count - 1
                If GroupList(i).GroupName = gname Then
                    Return GroupList(i)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupByGroupName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first stored group with this groupID, or Nothing; the lookup by ID over the
    ''' cached list, without a database call.
    ''' </summary>
    Public Function GetGroupByGroupId(ByVal gid As Integer) As ClassGroup
        Try


            For i As Integer = 0 To GroupList.Count - 1
                If GroupList(i).groupID = gid Then
                    Return GroupList(i)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupByGroupId")
        End Try
        Return Nothing
    End Function
#End Region

End Class
