Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Imports NetLibrary.ModuleDate
Imports System.Data.SqlClient

''' <summary>
''' Reads vehicle position records from the PlanetData table, from tables whose names GetTableName
''' derives from a date, and from stored procedures, and turns each row into a ClassSendMsg. It also
''' writes and updates PlanetData rows. Most queries come in two overloads: one takes a connection
''' string, opens its own connection and delegates, and the other runs on a connection the caller
''' has already opened. Every row goes through GetPlanetDataFromReader, which also sets the online
''' flag from _isOnlineTime.
''' </summary>
Public Class ClassPlanetDataManager
    ''' <summary>
    ''' Number of minutes a record's SystemTime may trail Now before GetPlanetDataFromReader marks
    ''' it offline. The 10 is only the initial value, because the constructor always overwrites it.
    ''' </summary>
    Dim _isOnlineTime As Integer = 10
    ''' <summary>
    ''' The caller chooses the online window here, and it applies to every record this instance
    ''' later maps. For example, New ClassPlanetDataManager(5) reports a vehicle as offline once its
    ''' last SystemTime is more than 5 minutes old.
    ''' </summary>
    Sub New(isOnlineTime As Integer)
        _isOnlineTime = isOnlineTime
    End Sub

    ''' <summary>
    ''' Connection-string overload. The Using block disposes the connection once the inner overload
    ''' returns. Any failure, including a bad connection string or a failed Open, is logged and
    ''' turns into Nothing, so callers cannot tell an error apart from a missing result unless they
    ''' get an empty list.
    ''' </summary>
    Public Function GetLastPlanetdataByGroupid(dbstr As String, groupId As Integer) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbstr)
                dbConn.Open()
                Return GetLastPlanetdataByGroupid(dbConn, groupId)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByGroupid")
        End Try
        Return Nothing
    End Function
    Public Function GetLastPlanetdataByGroupid(sqlCon As IDbConnection, groupId As Integer) As List(Of ClassSendMsg)
        Try
            ' Only groupId is put into the text, and as an Integer it can hold only digits and a
            ' sign. The two joins limit the rows to vehicles that are members of that group, and
            ' each row carries the vehicle's terminal ID, number and type.
            Dim sqlStr As String = String.Format("SELECT PlanetData.*, Vehicle.TerminalID, 
      Vehicle.VehicleNO,vehicle.vehicleType 
FROM PlanetData INNER JOIN
      _Grouping ON PlanetData.VehicleSN = _Grouping.VehicleSN INNER JOIN
      Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN
WHERE (_Grouping.GroupID = {0})", groupId)
            Dim grist As New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetdataByGroupid")
                Do While r.Read
                    ' isContainsVno True fills Vno and MySendInfoSeq from VehicleNO. isCorrect
                    ' False keeps the raw Longitude and Latitude rather than the BigLongitude and
                    ' BigLatitude pair.
                    Dim info = GetPlanetDataFromReader(r, r("terminalid"), True, False)
                    ' Runs after the mapping, so it replaces any AccX value that
                    ' GetPlanetDataFromReader took from the packed AreaName string. Callers of
                    ' this method therefore find the vehicle type in AccX.
                    info.AccX = r("vehicletype")
                    grist.Add(info)
                Loop
            End Using
            Return grist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByGroupid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the hour-based offline query and returns Nothing if anything
    ''' fails.
    ''' </summary>
    Public Function GetAllVehiclesNotOnlineByHour(dbstr As String, inHour As Integer) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbstr)
                dbConn.Open()
                Return GetAllVehiclesNotOnlineByHour(dbConn, inHour)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesNotOnlineByHour")
        End Try
        Return Nothing
    End Function
    Public Function GetAllVehiclesNotOnlineByHour(sqlCon As IDbConnection, inHour As Integer) As List(Of ClassSendMsg)
        Try
            Dim classSendMsgs As New List(Of ClassSendMsg)
            ' A vehicle is listed only if none of its PlanetData rows has a SystemTime later than
            ' the database clock minus inHour hours. With inHour = 24, one row stamped an hour ago
            ' removes the vehicle entirely. The outer join then returns one result per remaining
            ' PlanetData row of that vehicle.
            Dim sqlStr As String = String.Format("SELECT     Vehicle.*,planetdata.*
FROM  Vehicle INNER JOIN PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN
WHERE (Vehicle.VehicleSN NOT IN
                          (SELECT     VehicleSN
                            FROM          PlanetData AS PlanetData_1
                            WHERE      (SystemTime > DATEADD(hour, - {0}, GETDATE()))))", inHour)
            Dim msgList = New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllVehiclesNotOnlineByHour")
                Do While r.Read
                    Dim sm As New ClassSendMsg
                    ' This result is filled by hand rather than through GetPlanetDataFromReader.
                    ' Only number, terminal, position and SystemTime are set, so isOnline and the
                    ' packed state fields keep their defaults.
                    sm.Vno = r("VehicleNO")
                    ' The vehicle number is copied into MySendInfoSeq as well, which matches what
                    ' GetPlanetDataFromReader does when isContainsVno is set.
                    sm.MySendInfoSeq = sm.Vno
                    sm.MyTerminalID = r("TerminalID")
                    sm.MyRecLongtitude = r("Longitude")
                    sm.MyRecLatitude = r("Latitude")
                    sm.MyRecDate = r("SystemTime")
                    msgList.Add(sm)
                Loop
            End Using
            ' msgList is collected first and then copied into the returned list. The contents and
            ' their order are the same as the reader's row order.
            classSendMsgs.AddRange(msgList)
            Return classSendMsgs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesNotOnlineByHour")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the per-user monthly count, and it returns Nothing on any
    ''' error.
    ''' </summary>
    Public Function GetAllVehiclesPlanetdataCountInByCentersn(dbstr As String, month As Integer, userName As String, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbstr)
                dbConn.Open()
                Return GetAllVehiclesPlanetdataCountInByCentersn(dbConn, month, userName, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataCountInByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetAllVehiclesPlanetdataCountInByCentersn(sqlCon As IDbConnection, month As Integer, userName As String, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Dim classSendMsgs As New List(Of ClassSendMsg)
            ' Builds a date in the requested month of the current year and clamps the day so the
            ' constructor never gets an invalid day. For example, with Now on the 31st of March in
            ' a leap year and month = 2, Min(31, 29) gives 29 February. A month outside 1 to 12
            ' throws, and the method then returns Nothing.
            Dim tableName As String = GetTableName(New DateTime(Now.Year, month, Math.Min(Now.Day, Date.DaysInMonth(Now.Year, month))), NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
            ' A missing period table gives Nothing rather than an empty list. An empty list
            ' therefore means the table exists but holds no rows for this user.
            If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
            ' Doubling single quotes keeps the user name inside its SQL string literal when it is
            ' concatenated below.
            userName = Replace(userName, "'", "''")
            ' Counts position rows per vehicle in the chosen month table for the center that the
            ' named user belongs to. The grouping is by vehicle number, SIM number and terminal
            ' ID, so each vehicle yields one row with its count.
            Dim sqlStr = "SELECT    Vehicle.VehicleNO,vehicle.TerminalID, Vehicle.SimNO,COUNT(vehicle.vehicleno) as planetdataCount  FROM  " & tableName & " INNER JOIN  _Grouping ON " & tableName & ".VehicleSN = _Grouping.VehicleSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  UserInfo ON _Grouping.CenterSN = UserInfo.Centersn  WHERE     (UserInfo.UserName = '" & userName & "') group by vehicle.VehicleNO,vehicle.SimNO, vehicle.TerminalID "
            Dim msgList = New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllVehiclesPlanetdataCountInByCentersn")
                Do While r.Read
                    Dim sm As New ClassSendMsg
                    sm.Vno = r("VehicleNO")
                    sm.MyTerminalID = r("TerminalID")
                    ' The fields are reused: MySendInfoSeq carries the SIM number and vehicleSn
                    ' carries the row count, not a serial number. Callers must read them that way.
                    sm.MySendInfoSeq = r("SimNO")
                    sm.vehicleSn = r("planetdataCount")
                    msgList.Add(sm)
                Loop
            End Using
            classSendMsgs.AddRange(msgList)
            Return classSendMsgs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataCountInByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the time-range query and returns Nothing on failure.
    ''' </summary>
    Public Function GetAllVehiclesPlanetdataInByCentersn(dbstr As String, st As DateTime, et As DateTime, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbstr)
                dbConn.Open()
                Return GetAllVehiclesPlanetdataInByCentersn(dbConn, st, et, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataInByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetAllVehiclesPlanetdataInByCentersn(sqlCon As IDbConnection, st As DateTime, et As DateTime, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            ' Clamping the end to Now means GetMonthStr never produces periods in the future.
            If et > Now Then et = Now
            Dim dimonths As New List(Of DateInMonth)
            ' GetMonthStr fills dimonths with DateInMonth entries for the range. Each entry's
            ' StartDate selects the table and its StartDate and EndDate bound the rows read from
            ' it.
            GetMonthStr(st, et, dimonths, tableStoreType)

            Dim classSendMsgs As New List(Of ClassSendMsg)
            For Each dm In dimonths
                Dim tableName As String = GetTableName(dm.StartDate, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                ' Periods whose table does not exist are skipped without a message, so a range
                ' that reaches before the oldest table simply returns fewer rows.
                If CheckIsTableExist(tableName, sqlCon) Then
                    ' Both time bounds are strict, so a row stamped exactly at a period's
                    ' StartDate or EndDate is left out. The date values are put in with their
                    ' default string conversion. A vehicle that belongs to several groups appears
                    ' once per group because of the _Grouping join.
                    Dim sqlStr = "SELECT " & tableName & ".*,  GroupInfo.GroupName,   Vehicle.TerminalID, Vehicle.VehicleNO  FROM  " & tableName & " INNER JOIN  _Grouping ON " & tableName & ".VehicleSN = _Grouping.VehicleSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID  where " & tableName & ".systemtime>'" & dm.StartDate & "' and " & tableName & ".systemtime<'" & dm.EndDate & "'"
                    Dim msgList As New List(Of ClassSendMsg)
                    Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllVehiclesPlanetdataInByCentersn")
                        Do While r.Read
                            Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, False)
                            ' The Nothing check drops rows that GetPlanetDataFromReader could not
                            ' map, for example ones with a DBNull in a column it reads directly.
                            If sm IsNot Nothing Then msgList.Add(sm)
                        Loop
                    End Using
                    classSendMsgs.AddRange(msgList)
                End If
            Next
            ' Results keep the order of dimonths, and within each period they keep the database's
            ' row order, since no ORDER BY is given.
            Return classSendMsgs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesPlanetdataInByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the role-based route query and returns Nothing on failure.
    ''' </summary>
    Public Function GetAllLastPlanetdataInByRoleTypeForRunningRoad(dbstr As String, ui As ClassUserInfo) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbstr)
                dbConn.Open()
                Return GetAllLastPlanetdataInByRoleTypeForRunningRoad(dbConn, ui)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllLastPlanetdataInByRoleTypeForRunningRoad")
        End Try
        Return Nothing
    End Function
    Public Function GetAllLastPlanetdataInByRoleTypeForRunningRoad(sqlCon As IDbConnection, ui As ClassUserInfo) As List(Of ClassSendMsg)
        Try
            ' Default query with no WHERE clause. It stays in effect when roleTypeList is empty or
            ' holds only roles that have no branch below.
            Dim sqlStr As String = String.Format("SELECT     PlanetData.*, 
                      runningRoadOrder.platformCarrierOrgCode, runningRoadOrder.platformClientOrgCode, runningRoadTask.driverPhone, 
runningRoadTask.terminalId as TerminalID, 
                      runningRoadTask.vehicleNo as VehicleNO, runningRoadOrder.routeName as GroupName 
FROM         PlanetData INNER JOIN
                      runningRoadTask ON PlanetData.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                      runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode")
            ' Each matching role overwrites sqlStr, so the last matching role in the list decides
            ' the filter. For example, a list holding the driver role and then the 管理人员角色 role
            ' ends with the unfiltered query, while the reverse order ends with the phone filter.
            For Each r In ui.userRole.roleTypeList
                Select Case CType(r, EnumUserRoleType)
                    ' Restricts the rows to route orders whose clientOrgCode equals the user's
                    ' OrgCode, with quotes doubled inside the literal.
                    Case EnumUserRoleType.业主角色
                        sqlStr = String.Format("SELECT     PlanetData.* , 
runningRoadTask.terminalId as TerminalID, 
                      runningRoadTask.vehicleNo as VehicleNO, runningRoadOrder.routeName as GroupName 
FROM         PlanetData INNER JOIN
                      runningRoadTask ON PlanetData.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                      runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode 
 where runningRoadOrder.clientOrgCode='{0}'", Replace(ui.OrgCode, "'", "''"))
                    ' Restricts the rows to tasks whose carrierOrgCode equals the user's OrgCode.
                    Case EnumUserRoleType.承运商角色
                        sqlStr = String.Format("SELECT   PlanetData.*, runningRoadTask.terminalId AS TerminalID, 
                runningRoadTask.vehicleNo AS VehicleNO, runningRoadOrder.routeName AS GroupName                 
FROM      PlanetData INNER JOIN
                runningRoadTask ON PlanetData.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode
WHERE   (runningRoadTask.carrierOrgCode = '{0}')", Replace(ui.OrgCode, "'", "''"))
                    ' These three roles get the same unfiltered text as the default. Listing them
                    ' still matters because they overwrite a filter that an earlier role in the
                    ' list had set.
                    Case EnumUserRoleType.管理人员角色, EnumUserRoleType.系统角色, EnumUserRoleType.审核角色
                        sqlStr = String.Format("SELECT     PlanetData.*, 
runningRoadTask.terminalId as TerminalID, 
                      runningRoadTask.vehicleNo as VehicleNO, runningRoadOrder.routeName as GroupName 
FROM         PlanetData INNER JOIN
                      runningRoadTask ON PlanetData.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                      runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode")
                    ' Restricts the rows to tasks whose driverPhone equals the user's phone.
                    Case EnumUserRoleType.驾驶员角色
                        sqlStr = String.Format("SELECT     PlanetData.*, 
runningRoadTask.terminalId as TerminalID, 
                      runningRoadTask.vehicleNo as VehicleNO, runningRoadOrder.routeName as GroupName 
FROM         PlanetData INNER JOIN
                      runningRoadTask ON PlanetData.VehicleSN = runningRoadTask.vehicleSn INNER JOIN
                      runningRoadOrder ON runningRoadTask.logisticsCode = runningRoadOrder.logisticsCode 
 where runningRoadTask.driverPhone='{0}'", Replace(ui.Phone, "'", "''"))

                    ' These roles have empty branches, so they leave whatever query an earlier
                    ' role or the default set.
                    Case EnumUserRoleType.库房主管角色

                    Case EnumUserRoleType.物资专责角色

                    Case EnumUserRoleType.派车角色

                    Case EnumUserRoleType.费用录入角色

                End Select
            Next
            Dim sm = New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllLastPlanetdataInByRoleTypeForRunningRoad")
                Do While r.Read
                    ' TerminalID and GroupName come from the aliases in the query, so the terminal
                    ' is taken from runningRoadTask rather than from Vehicle.
                    Dim info = GetPlanetDataFromReader(r, r("TerminalID"), True, False)
                    If info IsNot Nothing Then sm.Add(info)
                Loop
            End Using
            Return sm
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllLastPlanetdataInByRoleTypeForRunningRoad")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string overload of the radius search and returns Nothing on failure.
    ''' </summary>
    Public Function GetNearbySMlist(dbStr As String, lng As Double, lat As Double, distance As Double) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetNearbySMlist(dbConn, lng, lat, distance)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNearbySMlist")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the positions of one center's vehicles inside a rectangle and time window. The table
    ''' is always the day-store table for startTime, so rows that lie only in later days' tables are
    ''' not read, even when endTime is later.
    ''' </summary>
    Public Function GetSMlistInRect(sqlCon As IDbConnection, lngLeft As Double, latLeft As Double, lngRight As Double, latRight As Double, startTime As DateTime, endTime As DateTime, centersn As Integer) As List(Of ClassSendMsg)
        Try
            Dim tableName As String = GetTableName(startTime, ModuleEnum.EnumTableName.planetData, ModuleEnum.EnumTableStoreType.day)
            If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
            ' The rectangle treats (lngLeft, latLeft) as the west-north corner and (lngRight,
            ' latRight) as the east-south corner. For example, 116.0/40.0 and 117.0/39.0 keep
            ' points with longitude from 116 to 117 and latitude from 39 to 40. All bounds, and
            ' both time limits, are inclusive.
            Dim sqlStr As String = String.Format("SELECT   Vehicle.VehicleNO,{0}.*
FROM         {1} INNER JOIN
                   Vehicle ON {2}.VehicleSN = Vehicle.VehicleSN INNER JOIN
                   _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
 where  _Grouping.CenterSN={3} and {4}.longitude>={5} and {6}.latitude<={7} 
 and {8}.longitude<={9} and {10}.latitude>={11} and {12}.systemTime>='{13}' and {14}.systemTime<='{15}'", tableName, tableName, tableName, centersn, tableName, lngLeft, tableName, latLeft, tableName, lngRight, tableName, latRight, tableName, startTime, tableName, endTime)
            Dim grist As New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetNearbySMlist")
                Do While r.Read
                    ' An empty terminal ID is passed, so MyTerminalID stays empty. isContainsVno
                    ' True reads the Vehicle.VehicleNO column that the query selects.
                    Dim info = GetPlanetDataFromReader(r, "", True, False)
                    If info IsNot Nothing Then grist.Add(info)
                Loop
            End Using
            Return grist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSMlistInRect")
        End Try
        Return Nothing
    End Function
    Public Function GetNearbySMlist(sqlCon As IDbConnection, lng As Double, lat As Double, distance As Double) As List(Of ClassSendMsg)
        Try
            ' GetDegreeCoordinates returns the corner points around the centre. Only a result of
            ' exactly four points is used, and any other length falls through to Return Nothing.
            Dim coords() As MMapPoint = GetDegreeCoordinates(lng, lat, distance, 4)
            If coords.Length = 4 Then
                ' The query treats coords(0) as the corner with the smaller longitude and larger
                ' latitude and coords(2) as the opposite corner. It keeps only points strictly
                ' between them.
                Dim minPoint As MMapPoint = coords(0)
                Dim maxPoint As MMapPoint = coords(2)
                ' Only rows with IsNavigation = 1 are returned. The coordinates are joined into
                ' the text with their default string conversion.
                Dim sqlStr As String = "SELECT     PlanetData.*, Vehicle.VehicleNO " &
                    " FROM         PlanetData INNER JOIN " &
                    " Vehicle ON PlanetData.VehicleSN = Vehicle.VehicleSN " &
                    " where PlanetData.IsNavigation=1 and  planetdata.Longitude>" & minPoint.X & " and planetdata.Longitude<" & maxPoint.X & " and planetdata.Latitude>" & maxPoint.Y & " and planetdata.Latitude< " & minPoint.Y
                Dim grist As New List(Of ClassSendMsg)
                Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetNearbySMlist")
                    Do While r.Read
                        Dim info = GetPlanetDataFromReader(r, "", True, False)
                        If info IsNot Nothing Then grist.Add(info)
                    Loop
                End Using
                Return grist
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNearbySMlist")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the radius search that is limited to taxi-call terminals, and
    ''' it returns Nothing on failure.
    ''' </summary>
    Public Function GetNearbySMlistForNetCall(dbStr As String, lng As Double, lat As Double, distance As Double, isEnableValide As Boolean) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetNearbySMlistForNetCall(dbConn, lng, lat, distance, isEnableValide)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNearbySMlistForNetCall")
        End Try
        Return Nothing
    End Function
    Public Function GetNearbySMlistForNetCall(sqlCon As IDbConnection, lng As Double, lat As Double, distance As Double, isEnableValide As Boolean) As List(Of ClassSendMsg)
        Try
            Dim coords() As MMapPoint = GetDegreeCoordinates(lng, lat, distance, 4)
            If coords.Length = 4 Then
                Dim minPoint As MMapPoint = coords(0)
                Dim maxPoint As MMapPoint = coords(2)
                ' Adds a join to taxiCallUserinfo on the terminal ID matching the phone, with
                ' userType = 1. Vehicles without such a user row are left out.
                Dim sqlStr As String = "SELECT     PlanetData.*, Vehicle.VehicleNO " &
                    " FROM         PlanetData INNER JOIN " &
                    " Vehicle ON PlanetData.VehicleSN = Vehicle.VehicleSN " &
                    " INNER JOIN " &
                    " taxiCallUserinfo ON Vehicle.TerminalID = taxiCallUserinfo.phone " &
                    " where taxiCallUserinfo.userType = 1 and  planetdata.Longitude>" & minPoint.X & " and planetdata.Longitude<" & maxPoint.X & " and planetdata.Latitude>" & maxPoint.Y & " and planetdata.Latitude< " & minPoint.Y
                ' The IsNavigation filter is optional here, unlike GetNearbySMlist where it is
                ' always applied. It is added as one more AND condition after the rectangle
                ' bounds.
                If isEnableValide Then
                    sqlStr += " and  PlanetData.IsNavigation=1  "
                End If
                Dim grist As New List(Of ClassSendMsg)
                Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetNearbySMlistForNetCall")
                    Do While r.Read
                        Dim info = GetPlanetDataFromReader(r, "", True, False)
                        If info IsNot Nothing Then grist.Add(info)
                    Loop
                End Using
                Return grist
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNearbySMlistForNetCall")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Compresses a track into runs of unchanged IsPowerOn and returns the first record of each
    ''' run. Each returned record's LastAccStateTime holds the seconds until the run ended.
    ''' </summary>
    Public Function GetAccChangeList(smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        ' Lists of zero or one entries come back as the same list, untouched, with no
        ' LastAccStateTime filled in.
        If smList Is Nothing Then Return Nothing
        If smList.Count <= 1 Then
            Return smList
        End If
        ' Sorts the caller's list in place by MyRecDate, so the caller sees the new order. The
        ' returned records are the same objects, now with LastAccStateTime changed.
        smList.Sort(Function(a As ClassSendMsg, b As ClassSendMsg) a.MyRecDate.CompareTo(b.MyRecDate))
        If smList.Count > 0 Then
            Dim newSmList As New List(Of ClassSendMsg)
            Dim i As Integer = 1
            ' cmsg is the first record of the run being measured. It moves forward only when the
            ' power state changes.
            Dim cmsg = smList.Item(0)
            Do Until i >= smList.Count
                ' When the last record is reached, the open run is closed at that record's time.
                ' The last record itself is never added as a run start, even if its state differs.
                ' For example, at 0 s on and 60 s off, the result is one entry, "on", lasting 60
                ' s.
                If i = smList.Count - 1 And i > 0 Then
                    cmsg.LastAccStateTime = DateDiff(DateInterval.Second, cmsg.MyRecDate, smList(i).MyRecDate)
                    newSmList.Add(cmsg)
                ElseIf smList(i).IsPowerOn <> cmsg.IsPowerOn Then
                    cmsg.LastAccStateTime = DateDiff(DateInterval.Second, cmsg.MyRecDate, smList(i).MyRecDate)
                    newSmList.Add(cmsg)
                    cmsg = smList(i)
                End If
                i = i + 1
            Loop
            Return newSmList
        Else
            Return Nothing
        End If
    End Function

    '获取当前离线的CC报告
    Public Function GetOfflineVehicleReportByCentersn(csn As Integer, dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetOfflineVehicleReportByCentersn(csn, dbConn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOfflineVehicleReportByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetOfflineVehicleReportByCentersn(csn As Integer, sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try
            ' Runs the stored procedure of the same name with the center number as @centersn. The
            ' procedure decides which vehicles count as offline.
            Using comm As IDbCommand = sqlCon.CreateCommand
                comm.Connection = sqlCon
                comm.CommandType = CommandType.StoredProcedure
                comm.CommandText = "GetOfflineVehicleReportByCentersn"
                With comm
                    AddIdbSQLParameter("@centersn", csn, comm)
                    Using r = .ExecuteReader
                        Dim cv As New List(Of ClassVehicleInfo)
                        Do While r.Read
                            ' Rows are mapped by ClassVehicleInfoManager.GetVehicleInfoFromReader,
                            ' not by the PlanetData mapper, and rows it returns Nothing for are
                            ' dropped.
                            Dim vi As ClassVehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, False, True)
                            If vi IsNot Nothing Then cv.Add(vi)
                        Loop
                        Return cv
                    End Using
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOfflineVehicleReportByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the online report. Its log entries are labelled
    ''' GetOnlineVehicleListByCentersn.
    ''' </summary>
    Public Function GetOnlineVehicleReportByCentersn(csn As Integer, dbStr As String) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetOnlineVehicleReportByCentersn(csn, dbConn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOnlineVehicleListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetOnlineVehicleReportByCentersn(csn As Integer, sqlCon As IDbConnection) As List(Of ClassSendMsg)
        Try
            Using comm As IDbCommand = sqlCon.CreateCommand
                comm.Connection = sqlCon
                comm.CommandType = CommandType.StoredProcedure
                comm.CommandText = "GetOnlineVehicleReportByCentersn"
                With comm
                    AddIdbSQLParameter("@centersn", csn, comm)
                    Using r = .ExecuteReader
                        Dim cv As New List(Of ClassSendMsg)
                        Do While r.Read
                            ' isContainsVno False avoids reading the vehicle number during
                            ' mapping. Terminal ID and number are then set from the procedure's
                            ' terminalID and vehicleNo columns.
                            Dim vi As ClassSendMsg = GetPlanetDataFromReader(r, "", False, False)
                            If vi IsNot Nothing Then
                                vi.MyTerminalID = r("terminalID")
                                vi.Vno = r("vehicleNo")
                                cv.Add(vi)
                            End If
                        Loop
                        Return cv
                    End Using
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOnlineVehicleListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload. Besides logging, it appends the exception message to err so the
    ''' caller can show why Nothing came back.
    ''' </summary>
    Public Function GetPlanetDataByTidList(tidList As String, dbStr As String, startDate As DateTime, endDate As DateTime, ByRef err As String, downZero As Boolean, isReal As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetPlanetDataByTidList(tidList, dbConn, startDate, endDate, err, downZero, isReal, isContainsInvalid, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByTidList")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    Public Function GetPlanetDataByTidList(tidList As String, sqlCon As IDbConnection, startDate As DateTime, endDate As DateTime, ByRef err As String, downZero As Boolean, isReal As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            ' The end time is clamped to Now before the range is split, as in the range query
            ' above.
            If endDate > Now Then endDate = Now
            Dim dimonths As New List(Of DateInMonth)
            GetMonthStr(startDate, endDate, dimonths, tableStoreType)
            Dim classSendMsgs As New List(Of ClassSendMsg)
            For Each d In dimonths
                ' Each period is queried separately. A period without a table returns Nothing and
                ' adds no rows, so the result is the concatenation over the periods that exist.
                Dim msgList As List(Of ClassSendMsg) = GetPlanetDataByTidList(tidList, sqlCon, d, downZero, isReal, isContainsInvalid, tableStoreType)
                If msgList IsNot Nothing Then classSendMsgs.AddRange(msgList)
            Next
            Return classSendMsgs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByTidList")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads one period's table for a comma-separated list of terminal IDs. The public overload
    ''' passes its isReal flag in as isCorrect, which chooses between the corrected and the raw
    ''' coordinates.
    ''' </summary>
    Private Function GetPlanetDataByTidList(tidList As String, dbConn As IDbConnection, dm As DateInMonth, downZero As Boolean, isCorrect As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Dim tableName As String = GetTableName(dm.StartDate, (NetLibrary.ModuleEnum.EnumTableName.planetData), tableStoreType)
            If CheckIsTableExist(tableName, dbConn) = False Then Return Nothing
            ' The default query drops stationary rows (speed 0). Both time bounds are strict.
            Dim sqlStr = "SELECT " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN  WHERE     ((" & tableName & ".systemtime> '" & dm.StartDate & "' and " & tableName & ".systemtime<'" & dm.EndDate & "') ) and " & tableName & ".speed<>0 "
            ' downZero replaces the whole query with one that has no speed filter, so stationary
            ' points are kept.
            If downZero Then
                sqlStr = "SELECT " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE  ((" & tableName & ".systemtime> '" & dm.StartDate & "' and " & tableName & ".systemtime<'" & dm.EndDate & "') )  "
            End If
            ' Unless invalid fixes are wanted, rows with IsNavigation 0 are excluded.
            If isContainsInvalid = False Then
                sqlStr += " and " & tableName & ".IsNavigation <> 0 "
            End If

            ' GetSQLStatementsSplitWithComma turns tidList into the text placed inside IN(...).
            ' That text is used as returned.
            Dim tidListStr As String = GetSQLStatementsSplitWithComma(tidList)
            sqlStr += " and vehicle.terminalid in(" & tidListStr & ")"
            sqlStr += " order by PlanetTime asc  "
            Dim grist As New List(Of ClassSendMsg)
            ' String.Replace is case-sensitive, so only the lower-case "systemtime" used in the
            ' time bounds becomes PlanetTime. The rows are therefore filtered on the device time
            ' while the table is still chosen by period.
            sqlStr = sqlStr.Replace("systemtime", "PlanetTime")
            Using r As IDataReader = SqlGetReader(dbConn, sqlStr, "GetPlanetDataByTidList")
                Do While r.Read
                    Dim info = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If info IsNot Nothing Then grist.Add(info)
                Loop
            End Using
            Return grist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload for one vehicle serial number. It appends the exception message
    ''' to err on failure.
    ''' </summary>
    Public Function GetPlanetDataByVehicleSn(vsn As Integer, dbStr As String, startDate As DateTime, endDate As DateTime, ByRef err As String, downZero As Boolean, isCorrect As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetPlanetDataByVehicleSn(vsn, dbConn, startDate, endDate, err, downZero, isCorrect, isContainsInvalid, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehicleSn")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    Public Function GetPlanetDataByVehicleSn(vsn As Integer, sqlCon As IDbConnection, startDate As DateTime, endDate As DateTime, ByRef err As String, downZero As Boolean, isCorrect As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            ' The end time is clamped to Now, and then each period returned by GetMonthStr is read
            ' on the shared connection and appended in order.
            If endDate > Now Then endDate = Now
            Dim dimonths As New List(Of DateInMonth)
            GetMonthStr(startDate, endDate, dimonths, tableStoreType)
            Dim classSendMsgs As New List(Of ClassSendMsg)
            For Each d In dimonths
                Dim msgList As List(Of ClassSendMsg) = GetPlanetDataByVehicleSn(vsn, sqlCon, d, downZero, isCorrect, isContainsInvalid, tableStoreType)
                If msgList IsNot Nothing Then classSendMsgs.AddRange(msgList)
            Next
            Return classSendMsgs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehicleSn")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Per-period query for one vehicle. Unlike the terminal-list version, the start bound here is
    ''' inclusive (&gt;=) and the end bound is strict.
    ''' </summary>
    Private Function GetPlanetDataByVehicleSn(vsn As Integer, dbConn As IDbConnection, dm As DateInMonth, downZero As Boolean, isCorrect As Boolean, isContainsInvalid As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Dim tableName As String = GetTableName(dm.StartDate, (NetLibrary.ModuleEnum.EnumTableName.planetData), tableStoreType)
            If CheckIsTableExist(tableName, dbConn) = False Then Return Nothing
            ' vsn is an Integer, so concatenating it puts only a number into the text. Rows with
            ' speed 0 are excluded unless downZero is set.
            Dim sqlStr = "SELECT " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (" & tableName & ".VehicleSN = " & vsn & ") and ((" & tableName & ".systemtime>= '" & dm.StartDate & "' and " & tableName & ".systemtime<'" & dm.EndDate & "')) and " & tableName & ".speed<>0 "
            If downZero Then
                sqlStr = "SELECT " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (" & tableName & ".VehicleSN = " & vsn & ") and ((" & tableName & ".systemtime>= '" & dm.StartDate & "' and " & tableName & ".systemtime<'" & dm.EndDate & "'))  "
            End If
            If isContainsInvalid = False Then
                sqlStr += " and " & tableName & ".IsNavigation <> 0 "
            End If
            sqlStr += " order by PlanetTime asc  "
            Dim grist As New List(Of ClassSendMsg)
            ' The lower-case systemtime bounds are rewritten to PlanetTime, so the filtering and
            ' the ascending order both use the device time.
            sqlStr = sqlStr.Replace("systemtime", "PlanetTime")
            Using r As IDataReader = SqlGetReader(dbConn, sqlStr, "GetPlanetDataByVehiclesn")
                Do While r.Read
                    Dim info = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If info IsNot Nothing Then grist.Add(info)
                Loop
            End Using
            Return grist
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPlanetDataByVehiclesn1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for the newest valid fix in the current period and then in earlier ones. It stops at
    ''' the first hit, or as soon as a lookup reports an error in err.
    ''' </summary>
    Public Function GetLastValidPlanetDataByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            ' If the current period's table is missing, no earlier period is tried.
            If CheckIsTableExist(GetTableName(Now, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType), sqlCon) = False Then Return Nothing
            Dim n As DateTime = Now
            Dim i As Integer = 0
            ' Month storage tries the current and the previous month. Day storage tries today and
            ' the two days before, so on 5 March it reads the tables for 5, 4 and 3 March.
            Dim regenerateMonthTableCount As Integer = 2
            If tableStoreType = ModuleEnum.EnumTableStoreType.day Then
                regenerateMonthTableCount = 3
            End If
            Do While i < regenerateMonthTableCount
                ' For a store type other than month or day, newn stays Now, so the same table is
                ' queried on each pass.
                Dim newn As DateTime = Now
                Select Case tableStoreType
                    Case ModuleEnum.EnumTableStoreType.month
                        newn = DateAdd(DateInterval.Month, 0 - i, n)
                    Case ModuleEnum.EnumTableStoreType.day
                        newn = DateAdd(DateInterval.Day, 0 - i, n)
                End Select
                ' err is cleared before each attempt. A non-empty err after a Nothing result
                ' therefore means that attempt threw, and the search stops instead of trying older
                ' periods.
                err = ""
                Dim sm As ClassSendMsg = GetLastValidPlanetDataByTerminalid(newn, tid, sqlCon, err, isCorrect, tableStoreType)
                If sm IsNot Nothing Then Return sm
                If err.Length > 0 Then Exit Do
                i += 1
            Loop
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Newest fix with IsNavigation 1 or 2 for one terminal, read from the table for period d. On
    ''' any exception it replaces err with the exception message, which the caller uses to stop
    ''' searching.
    ''' </summary>
    Private Function GetLastValidPlanetDataByTerminalid(d As DateTime, tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            ' For month storage, the lower bound is the first of d's month. For day storage, sd is
            ' d itself, including the clock time carried over from Now. For example, d = 4 March
            ' 14:30 keeps only rows of that day at or after 14:30.
            Dim sd As DateTime = New DateTime(d.Year, d.Month, 1)
            If tableStoreType = NetLibrary.ModuleEnum.EnumTableStoreType.day Then sd = d
            Dim tableName As String = GetTableName(d, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
            If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
            tid = Replace(tid, "'", "''")
            ' The newest rows come first because of the descending order. Vehicle.* is selected so
            ' that tanksize is available below.
            Dim sqlStr = "SELECT   " & tableName & ".*, Vehicle.* FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE   Vehicle.TerminalID = '" & tid & "' and (" & tableName & ".IsNavigation=1 or " & tableName & ".IsNavigation=2) and " & tableName & ".SystemTime>='" & sd & "'  order by " & tableName & ".systemtime desc "
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastValidPlanetDataByTerminalid")
                Do While r.Read
                    Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If sm IsNot Nothing Then
                        sm.Vno = r("vehicleNo")
                        ' The stored oil value is multiplied by the vehicle's tanksize. If
                        ' tanksize is DBNull, the multiplication throws and the method returns
                        ' Nothing with err set.
                        sm.Oil = r("tanksize") * sm.Oil
                        Return sm
                    End If
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
            err = ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the latest-record lookup by terminal, and it returns Nothing
    ''' on failure.
    ''' </summary>
    Public Function GetLastPlanetdataByTid(dbStr As String, tid As String, isCorrect As Boolean) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetdataByTid(dbConn, tid, isCorrect)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetLastPlanetdataByTid(sqlCon As IDbConnection, tid As String, isCorrect As Boolean) As ClassSendMsg
        Try
            tid = Replace(tid, "'", "''")
            ' Reads the PlanetData table for the terminal, which has no date suffix. There is no
            ' ORDER BY, so if several rows match, the first row the database returns wins.
            Dim sqlStr As String = "SELECT     Vehicle.*, planetdata.*  FROM         Vehicle INNER JOIN  PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN " & _
                " WHERE     Vehicle.TerminalID = '" & tid & "'"
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetdataByTid")
                Do While r.Read
                    ' isContainsVno False skips the number during mapping, and Vno is then set
                    ' directly from the vehicleNo column. Oil is scaled by tanksize in the same
                    ' way as in the valid-fix lookup.
                    Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), False, isCorrect)
                    If info IsNot Nothing Then
                        info.Vno = r("vehicleNo")
                        info.Oil = r("tanksize") * info.Oil
                        Return info
                    End If
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the partial terminal search, and it returns Nothing on
    ''' failure.
    ''' </summary>
    Public Function GetLastPlanetdataByTidLike(dbStr As String, tidLen As Integer, tidLike As String, Optional isContainsSimNo As Boolean = False) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetdataByTidLike(dbConn, tidLen, tidLike, isContainsSimNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTidLike")
        End Try
        Return Nothing
    End Function
    Public Function GetLastPlanetdataByTidLike(sqlCon As IDbConnection, tidLen As Integer, tidLike As String, Optional isContainsSimNo As Boolean = False) As List(Of ClassSendMsg)
        Try
            tidLike = Replace(tidLike, "'", "''")
            ' Matches terminal IDs of exactly tidLen characters that contain tidLike anywhere. For
            ' example, tidLen 11 and "1234" match any 11-character ID with "1234" inside. Quotes
            ' are doubled, but % and _ in tidLike still act as LIKE wildcards.
            Dim sqlStr As String = "SELECT     Vehicle.TerminalID,vehicle.simno, planetdata.*  FROM         Vehicle INNER JOIN  PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN " & _
                " WHERE     (LEN(Vehicle.TerminalID) = " & tidLen & ") AND (Vehicle.TerminalID LIKE '%" & tidLike & "%') "
            Dim infos As New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetdataByTidLike")
                Do While r.Read
                    ' When isContainsSimNo is set, the mapper puts the simno column into
                    ' MyProtocolNo in place of the default protocol number.
                    Dim info = GetPlanetDataFromReader(r, r("TerminalID"), False, False, isContainsSimNo)
                    If (info IsNot Nothing) Then infos.Add(info)
                Loop
                Return infos
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetdataByTidLike")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload. It appends the exception message to err, while the inner search
    ''' itself clears and overwrites err on each attempt.
    ''' </summary>
    Public Function GetLastValidPlanetDataByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastValidPlanetDataByTerminalid(tid, dbConn, err, isCorrect, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastValidPlanetDataByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns up to lastTopNum records strictly before baseTime, newest first. isHasSpeed limits
    ''' them to speed above 10. The day-storage branch collects the records across the daily tables
    ''' of baseTime's month.
    ''' </summary>
    Public Function GetLastTopPlanetDataByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, lastTopNum As Integer, baseTime As DateTime, isHasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            tid = Replace(tid, "'", "''")
            Select Case tableStoreType
                Case NetLibrary.ModuleEnum.EnumTableStoreType.month
                    Dim tableName As String = GetTableName(baseTime, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                    If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                    ' err receives the SQL text even on success, so callers find the last query
                    ' there rather than an error message.
                    Dim sqlStr = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <'" & baseTime & "' order by systemtime desc "
                    If isHasSpeed Then
                        sqlStr = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <'" & baseTime & "' and " & tableName & ".speed >10 order by systemtime desc "
                    End If
                    err = sqlStr
                    Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastTopPlanetDataByTerminalid")
                        Dim sms = New List(Of ClassSendMsg)
                        Do While r.Read
                            Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                            If sm IsNot Nothing Then sms.Add(sm)
                        Loop
                        Return sms
                    End Using
                Case NetLibrary.ModuleEnum.EnumTableStoreType.day
                    ' d counts the day of the month down from baseTime's day. Each pass reads the
                    ' table for baseTime shifted by d - baseTime.Day days, and the search never
                    ' goes back past the 1st of that month.
                    Dim d = baseTime.Day
                    Dim sms = New List(Of ClassSendMsg)
                    Do While d > 0
                        Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, d - baseTime.Day, baseTime), NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                        ' A missing table for baseTime's own day gives Nothing. A missing table
                        ' for an earlier day ends the walk and returns what was collected so far.
                        If CheckIsTableExist(tableName, sqlCon) = False Then
                            If d = baseTime.Day Then Return Nothing
                            Exit Do
                        End If
                        Dim sqlStr = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <'" & baseTime & "' order by systemtime desc "
                        If isHasSpeed Then
                            sqlStr = "SELECT  top " & lastTopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <'" & baseTime & "' and " & tableName & ".speed >10 order by systemtime desc "
                        End If
                        err = sqlStr
                        Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastTopPlanetDataByTerminalid")
                            Do While r.Read
                                Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                                ' Each day's query returns up to lastTopNum rows, but only enough
                                ' are kept to reach the limit. For example, with lastTopNum = 5,
                                ' if day 10 gives 3 rows and day 9 gives 4, two rows from day 9
                                ' are added and the method returns.
                                If sm IsNot Nothing AndAlso sms.Count < lastTopNum Then sms.Add(sm)
                            Loop
                            If sms.Count >= lastTopNum Then Return sms
                        End Using
                        d = d - 1
                    Loop
                    ' Fewer than lastTopNum records come back only when the walk reached day 1 or
                    ' a missing table. A store type other than month or day falls through to
                    ' Nothing.
                    Return sms
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastTopPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the forward search. It appends the exception message to err on
    ''' failure.
    ''' </summary>
    Public Function GetTopPlanetDataByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean, TopNum As Integer, baseTime As DateTime, hasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetTopPlanetDataByTerminalid(tid, dbConn, err, isCorrect, TopNum, baseTime, hasSpeed, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTopPlanetDataByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns up to TopNum records strictly after baseTime in ascending time order. isHasSpeed
    ''' limits them to speed above 10, and err is set to the last SQL text.
    ''' </summary>
    Public Function GetTopPlanetDataByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, TopNum As Integer, baseTime As DateTime, isHasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            tid = Replace(tid, "'", "''")
            Select Case tableStoreType
                Case NetLibrary.ModuleEnum.EnumTableStoreType.month
                    Dim tableName As String = GetTableName(baseTime, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                    If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                    Dim sqlStr = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime >'" & baseTime & "' order by systemtime asc "
                    If isHasSpeed Then
                        sqlStr = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime >'" & baseTime & "' and " & tableName & ".speed >10 order by systemtime asc "
                    End If
                    err = sqlStr
                    Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetTopPlanetDataByTerminalid")
                        Dim sms = New List(Of ClassSendMsg)
                        Do While r.Read
                            Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                            If sm IsNot Nothing Then sms.Add(sm)
                        Loop
                        Return sms
                    End Using
                Case NetLibrary.ModuleEnum.EnumTableStoreType.day
                    Dim d As Integer = 0
                    ' Only the month is compared, not the year. If the month matches the current
                    ' one, d is baseTime's day, otherwise it is the last day of baseTime's month.
                    If baseTime.Month = Now.Month Then
                        d = baseTime.Day
                    Else
                        d = Date.DaysInMonth(baseTime.Year, baseTime.Month)
                    End If
                    Dim i As Integer = d
                    ' The offset i - d is 0 on the first pass, so the first table read is
                    ' baseTime's own day. That pass always returns, with the list or with Nothing
                    ' if the table is missing, so no later day is ever read.
                    Do While i >= baseTime.Day
                        Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, i - d, baseTime), NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                        If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                        Dim sqlStr = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime >'" & baseTime & "' order by systemtime asc "
                        If isHasSpeed Then
                            sqlStr = "SELECT  top " & TopNum & "  " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime >'" & baseTime & "' and " & tableName & ".speed >10 order by systemtime asc "
                        End If
                        err = sqlStr
                        Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetTopPlanetDataByTerminalid")
                            Dim sms = New List(Of ClassSendMsg)
                            Do While r.Read
                                Dim sm = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                                If sm IsNot Nothing Then sms.Add(sm)
                            Loop
                            Return sms
                        End Using
                    Loop

            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTopPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the last-record-with-load-state lookup. It appends the
    ''' exception message to err on failure.
    ''' </summary>
    Public Function GetLastPlanetDataLoadedOnByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean, baseTime As DateTime, hasSpeed As Boolean, loadOnState As EnumLoadOnState, tableStoreType As ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataLoadedOnByTerminalid(tid, dbConn, err, isCorrect, baseTime, hasSpeed, loadOnState, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataLoadedOnByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Newest record at or before baseTime whose LoadedOn equals the given state, with speed above
    ''' 10 when isHasSpeed is set. The first matching row is returned as mapped, even if mapping
    ''' gives Nothing.
    ''' </summary>
    Public Function GetLastPlanetDataLoadedOnByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, baseTime As DateTime, isHasSpeed As Boolean, loadOnState As EnumLoadOnState, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            ' The enum is narrowed to Byte so that its number, not its name, goes into the
            ' LoadedOn comparison.
            Dim state As Byte = loadOnState
            tid = Replace(tid, "'", "''")
            Select Case tableStoreType
                Case NetLibrary.ModuleEnum.EnumTableStoreType.day
                    Dim d = baseTime.Day
                    ' Day storage walks back from baseTime's day to the 1st. A missing table at
                    ' any step ends the search with Nothing, even if earlier days had no match.
                    Do While d > 0
                        Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, d - baseTime.Day, baseTime), NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                        If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                        Dim sqlStr = "SELECT   " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' and LoadedOn=" & state & " order by systemtime desc "
                        If isHasSpeed Then
                            sqlStr = "SELECT    " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "'  and LoadedOn=" & state & " and " & tableName & ".speed >10 order by systemtime desc "
                        End If
                        err = sqlStr
                        Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataLoadedOnByTerminalid")
                            Do While r.Read
                                Return GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                            Loop
                        End Using
                        d = d - 1
                    Loop
                Case NetLibrary.ModuleEnum.EnumTableStoreType.month
                    ' Month storage reads only baseTime's month table. A month without a matching
                    ' row returns Nothing.
                    Dim tableName As String = GetTableName(baseTime, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                    If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                    Dim sqlStr = "SELECT   " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' and LoadedOn=" & state & " order by systemtime desc "
                    If isHasSpeed Then
                        sqlStr = "SELECT    " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "'  and LoadedOn=" & state & " and " & tableName & ".speed >10 order by systemtime desc "
                    End If
                    err = sqlStr
                    Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataLoadedOnByTerminalid")
                        Do While r.Read
                            Return GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                        Loop
                    End Using
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataLoadedOnByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the last-record lookup before a base time. It appends the
    ''' exception message to err on failure.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean, baseTime As DateTime, hasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByTerminalid(tid, dbConn, err, isCorrect, baseTime, hasSpeed, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same walk as the load-state lookup without the LoadedOn filter: the newest record at or
    ''' before baseTime, searched backwards day by day or in one month table.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean, baseTime As DateTime, isHasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As ClassSendMsg
        Try
            tid = Replace(tid, "'", "''")
            Select Case tableStoreType
                Case NetLibrary.ModuleEnum.EnumTableStoreType.day
                    Dim d = baseTime.Day
                    Do While d > 0
                        Dim tableName As String = GetTableName(DateAdd(DateInterval.Day, d - baseTime.Day, baseTime), NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                        Dim sqlStr = "SELECT   " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' order by systemtime desc "
                        If isHasSpeed Then
                            sqlStr = "SELECT    " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' and " & tableName & ".speed >10 order by systemtime desc "
                        End If
                        ' The SQL is built before the table is checked, but a missing table still
                        ' returns Nothing before err is set or any query runs.
                        If CheckIsTableExist(tableName, sqlCon) = False Then
                            Return Nothing
                        End If
                        err = sqlStr
                        ' The day branch logs its reader under the load-state method's name, so
                        ' log entries from here carry that label.
                        Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataLoadedOnByTerminalid")
                            Do While r.Read
                                Return GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                            Loop
                        End Using
                        d = d - 1
                    Loop
                Case NetLibrary.ModuleEnum.EnumTableStoreType.month
                    Dim tableName As String = GetTableName(baseTime, NetLibrary.ModuleEnum.EnumTableName.planetData, tableStoreType)
                    If CheckIsTableExist(tableName, sqlCon) = False Then Return Nothing
                    Dim sqlStr = "SELECT   " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' order by systemtime desc "
                    If isHasSpeed Then
                        sqlStr = "SELECT    " & tableName & ".*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') and SystemTime <='" & baseTime & "' and " & tableName & ".speed >10 order by systemtime desc "
                    End If
                    err = sqlStr
                    Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataByTerminalid")
                        Do While r.Read
                            Return GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                        Loop
                    End Using
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the backward top-N search. It appends the exception message to
    ''' err on failure.
    ''' </summary>
    Public Function GetLastTopPlanetDataByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean, lastTopNum As Integer, baseTime As DateTime, hasSpeed As Boolean, tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastTopPlanetDataByTerminalid(tid, dbConn, err, isCorrect, lastTopNum, baseTime, hasSpeed, tableStoreType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastTopPlanetDataByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Latest record for a terminal from the PlanetData table, newest SystemTime first. Rows that
    ''' fail to map are skipped until one maps or the rows run out.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(tid As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            tid = Replace(tid, "'", "''")
            Dim sqlStr = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.TerminalID = '" & tid & "') order by systemtime desc "
            err = sqlStr
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataByTerminalid")
                Do While r.Read
                    Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If info IsNot Nothing Then
                        Return info
                    End If
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the latest-record lookup by terminal. It appends the exception
    ''' message to err on failure.
    ''' </summary>
    Public Function GetLastPlanetDataByTerminalid(tid As String, dbStr As String, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByTerminalid(tid, dbConn, err, isCorrect)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByTerminalid")
            err += ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the latest-record lookup by vehicle number.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleNo(vno As String, dbStr As String, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByVehicleNo(vno, dbConn, err, isCorrect)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleNo")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    Public Function GetLastPlanetDataByVehicleNo(vno As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            vno = Replace(vno, "'", "''")
            ' Same lookup keyed by vehicle number. Quotes are doubled so the number stays inside
            ' its literal, and err carries the SQL text.
            Dim sqlStr = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (Vehicle.VehicleNO = '" & vno & "') order by systemtime desc "
            err = sqlStr
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataByVehicleNo")
                Do While r.Read
                    Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If info IsNot Nothing Then
                        Return info
                    End If
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleNo")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Latest PlanetData rows for a comma-separated list of vehicle serial numbers, newest first.
    ''' Each row's oil is scaled by the vehicle's fullCostOil.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleSnList(vsnList As String, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim sp(0) As Char
            sp(0) = ","
            ' Empty entries are removed, so "12,,34," gives two numbers.
            Dim sns As String() = vsnList.Split(sp, StringSplitOptions.RemoveEmptyEntries)

            Dim tids As String = String.Empty
            For Each sn In sns
                ' CLng makes a non-numeric entry throw, so only numbers reach the SQL text and a
                ' bad list returns Nothing. "12,34" becomes "planetdata.VehicleSN = 12 or
                ' planetdata.VehicleSN = 34 or ", and the trailing "or " is then cut off.
                tids = tids & "planetdata.VehicleSN = " & CLng(sn) & " or "
            Next
            ' An empty list leaves tids empty, and Mid then gets a start position below 1 and
            ' throws, so the method returns Nothing rather than running a bare WHERE.
            If Mid(tids, tids.Length - 3 + 1, 3) = "or " Then
                tids = Mid(tids, 1, tids.Length - 3)
            End If
            Dim sqlStr = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID,vehicle.fullCostOil " &
                " FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN" &
                " WHERE    " & tids
            ' err is captured before ORDER BY is appended, so it holds the query without the
            ' ordering.
            err = sqlStr
            sqlStr += " order by systemtime desc "
            Dim sms As New List(Of ClassSendMsg)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataByVehicleSnList")
                Do While r.Read
                    Dim sm As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If sm IsNot Nothing Then
                        ' fullCostOil is read as Decimal and converted to Single before scaling. A
                        ' DBNull value throws and ends the whole call with Nothing.
                        Dim f As Decimal = r("fullCostOil")
                        sm.Oil = sm.Oil * Convert.ToSingle(f)
                        sms.Add(sm)
                    End If
                Loop
            End Using
            Return sms
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSnList")
        End Try
        Return Nothing
    End Function
    '只适用于一台车只有一个tid,不适于两箱一卡
    Public Function GetLastPlanetDataByVehicleSnList(vsnList As String, dbStr As String, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByVehicleSnList(vsnList, dbConn, err, isCorrect)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSnList")
            err += ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The WHERE clause comes from GetSQLStatementsSplitWithCommaLike applied to the number list
    ''' and the Vehicle.VehicleNo column. This method opens its own connection and has no connection
    ''' overload.
    ''' </summary>
    Public Function GetLastPlanetDataByVnoList(vnoList As String, dbStr As String, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim tids = GetSQLStatementsSplitWithCommaLike(vnoList, "Vehicle.VehicleNo")
            Dim sqlStr = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN" &
                " WHERE  " & tids
            ' err again holds the query before ORDER BY is added.
            err = sqlStr
            sqlStr += " order by systemtime desc "
            Dim sms As New List(Of ClassSendMsg)
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Using r As IDataReader = SqlGetReader(dbConn, sqlStr, "GetLastPlanetDataByVnoList")
                    Do While r.Read
                        Dim sm As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                        If sm IsNot Nothing Then sms.Add(sm)
                    Loop
                End Using
            End Using
            Return sms
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVnoList")
            err += ex.Message
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Latest record for one serial number from the PlanetData table, newest SystemTime first. vsn
    ''' is an Integer, so only a number enters the text.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleSn(vsn As Integer, sqlCon As IDbConnection, recDate As DateTime, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            Dim sqlStr = "SELECT   planetdata.*, Vehicle.VehicleNO, Vehicle.TerminalID FROM  planetdata INNER JOIN  Vehicle ON planetdata.VehicleSN = Vehicle.VehicleSN WHERE     (planetdata.VehicleSN = " & vsn & ") order by systemtime desc "
            err = sqlStr
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastPlanetDataByVehicleSn")
                Do While r.Read
                    Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("TerminalID"), True, isCorrect)
                    If info IsNot Nothing Then
                        Return info
                    End If
                Loop
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload by serial number. It appends the exception message to err on
    ''' failure.
    ''' </summary>
    Public Function GetLastPlanetDataByVehicleSn(vsn As Integer, dbStr As String, recDate As DateTime, ByRef err As String, isCorrect As Boolean) As ClassSendMsg
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByVehicleSn(vsn, dbConn, recDate, err, isCorrect)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
            err += ex.Message
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the stored procedure GetLastPlanetDataWithVNOByUsername, passing the user name as a
    ''' parameter rather than in the SQL text. It maps each row with the procedure's terminalid
    ''' column.
    ''' </summary>
    Public Function GetLastPlanetDataByUsernameWithVno(userName As String, dbStr As String, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim grist As New List(Of ClassSendMsg)
            ' err is cleared first, so after the call a non-empty err means this call failed.
            err = ""
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Using comm As IDbCommand = dbConn.CreateCommand
                    comm.Connection = dbConn
                    comm.CommandType = CommandType.StoredProcedure
                    comm.CommandText = "GetLastPlanetDataWithVNOByUsername"
                    With comm
                        AddIdbSQLParameter("@userName", userName, comm)
                        Using r = .ExecuteReader
                            Do While r.Read
                                Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("terminalid"), True, isCorrect)
                                If info IsNot Nothing Then grist.Add(info)
                            Loop
                        End Using
                    End With
                End Using
            End Using
            Return grist

        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByUsernameWithVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload of the position update. It returns -1 if the connection or the
    ''' update fails.
    ''' </summary>
    Public Function UpdateLastPlanetdataByVsn(dbStr As String, lng As Double, lat As Double, vsn As Integer) As Integer
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return UpdateLastPlanetdataByVsn(dbConn, lng, lat, vsn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateLastPlanetdataByVsn")
        End Try
        Return -1
    End Function
    Public Function UpdateLastPlanetdataByVsn(sqlCon As IDbConnection, lng As Double, lat As Double, vsn As Integer) As Integer
        Try
            ' Overwrites the raw and the Big coordinates with the same values on every PlanetData
            ' row of the vehicle. Longitude and BigLongitude both get lng, and Latitude and
            ' BigLatitude both get lat. The doubles are formatted by String.Format with the
            ' current culture.
            Dim sqlStr As String = String.Format("update planetdata set Longitude={0},Latitude={1},BigLatitude={1},BigLongitude={0} where vehiclesn={2}", lng, lat, vsn)
            ' Returns whatever SqlExecuteNonQuery reports. -1 from this method means an exception
            ' was logged.
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateLastPlanetdataByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Connection-string overload of the insert. It returns -1 if opening or inserting fails.
    ''' </summary>
    Public Function InsertPlanetdata(dbStr As String, sm As ClassSendMsg) As Integer
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return InsertPlanetdata(dbConn, sm)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertPlanetdata")
        End Try
        Return -1
    End Function
    Public Function InsertPlanetdata(sqlCon As IDbConnection, sm As ClassSendMsg) As Integer
        Try
            With sm
                Dim tLng, tLat As Double
                ' The reported position is copied into tLng and tLat and passed through
                ' CorrectLngLat with the standard option. The values after that call are stored as
                ' BigLongitude and BigLatitude, while the raw values go to Longitude and Latitude.
                tLng = Convert.ToDouble(sm.MyRecLongtitude)
                tLat = Convert.ToDouble(sm.MyRecLatitude)
                CorrectLngLat(EnumIsGoogleMap.standard, tLng, tLat)
                ' The load state is cast to Byte so that its number is written into the packed
                ' state string.
                Dim ls = CType(sm.LastLoadOnState, Byte)
                ' Packs 22 values into the AreaName column, in the exact order
                ' GetPlanetDataFromReader splits them back out. No value may contain a comma, or
                ' every later field would shift. Tag, bdLng and bdLat are not written, so reading
                ' the row back calls BatchBaidu.
                Dim states As String = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21}", .LastAccStateTime, .CurAccStateTime, ls, .LastLoadOnTime, .CurLoadOnTime, .DataUsage, .presure, .weight, .AccX, .AccY, .AccZ, .ps1, .ps2, .ps3, .ps4, .pd1, .pd2, .pd3, .pd4, .humidity, .ocSensor, .driverWorkInfo)
                Dim isValideGps As Byte = sm.IsValideGpsInfo
                Dim lo As Byte = sm.IsLoadOn
                Dim acc As Byte = sm.IsPowerOn
                ' EnterArea, LeaveArea and the alarm columns are always written as 'false'. The
                ' state string is quote-doubled because it sits inside a literal. IsNavigation,
                ' LoadedOn and PowerOn take the numbers of the Byte-cast enums.
                Dim sqlStr As String = String.Format("INSERT INTO PlanetData (VehicleSN, SystemTime, IsNavigation, PlanetTime, Longitude,  Latitude, Speed, Direction, EnterArea, LeaveArea,  AreaName, oil, BigLongitude, mile, BigLatitude,  AreaOverSpeed, OverSpeed, Alert, CutElectricity, LowerVoltage,  ConnectedElectricity, LoadedOn, PowerOn, temp, altitude,  voltage) VALUES ({0},'{1}',{2},'{3}',{4},{5},{6},{7},'{8}','{9}','{10}',{11},{12},{13},{14},'{15}','{16}','{17}','{18}','{19}','{20}',{21},'{22}',{23},{24},{25})", .vehicleSn, .SystemTime, isValideGps, .MyRecDate, .MyRecLongtitude, .MyRecLatitude, .MyRecSpeed, .MyRecAngel, "false", "false", Replace(states, "'", "''"), .Oil, tLng, .Distance, tLat, "false", "false", "false", "false", "false", "false", lo, acc, .temp, .altitude, .voltage)
                Return SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertPlanetdata")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Latest records for a center's vehicles. A vehicleType or excludeVehicleType of -1 means no
    ''' type filter, and 所有状态 means no review-status filter.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersnWithVnoNoVsn(csn As Integer, dbStr As String, ByRef err As String, isCorrect As Boolean, reviewStatus As EnumReviewStatus, vehicleType As Integer, excludeVehicleType As Integer) As List(Of ClassSendMsg)
        Try
            Dim grist As New List(Of ClassSendMsg)
            err = ""
            ' The query is built in steps. For example, csn 3, vehicleType -1, excludeVehicleType
            ' 2 and review status value 1 give "...WHERE (_Grouping.CenterSN = 3) and
            ' Vehicle.vehicletype<>2 and Vehicle.reviewStatus=1".
            Dim sqlStr = String.Format("SELECT   PlanetData.*, Vehicle.* 
FROM      PlanetData INNER JOIN
                _Grouping ON PlanetData.VehicleSN = _Grouping.VehicleSN INNER JOIN
                Vehicle ON PlanetData.VehicleSN = Vehicle.VehicleSN
WHERE   (_Grouping.CenterSN = {0})", csn)
            If vehicleType <> -1 Then
                sqlStr = String.Format("SELECT   PlanetData.*, Vehicle.* 
FROM      PlanetData INNER JOIN
                _Grouping ON PlanetData.VehicleSN = _Grouping.VehicleSN INNER JOIN
                Vehicle ON PlanetData.VehicleSN = Vehicle.VehicleSN
WHERE   (_Grouping.CenterSN = {0} and Vehicle.vehicletype={1})", csn, vehicleType)
            End If
            If excludeVehicleType <> -1 Then
                sqlStr = String.Format("{0} and Vehicle.vehicletype<>{1}", sqlStr, excludeVehicleType)
            End If
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                ' The enum is converted to Integer so that its number, not its name, is placed in
                ' the SQL.
                Dim s As Integer = reviewStatus
                sqlStr = String.Format("{0} and Vehicle.reviewStatus={1} ", sqlStr, s)
            End If
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Using r As IDataReader = SqlGetReader(dbConn, sqlStr, "GetLastPlanetDataByCentersnWithVnoNoVsn")
                    Do While r.Read
                        Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("terminalid"), True, isCorrect)
                        If info IsNot Nothing Then
                            ' Scaling by tanksize is attempted on its own. If it fails, for
                            ' example on a DBNull tanksize, Oil keeps the stored value and the
                            ' record is still added.
                            Try
                                info.Oil = info.Oil * r("tanksize")
                            Catch ex As Exception

                            End Try
                            grist.Add(info)
                        End If
                    Loop
                End Using
            End Using
            Return grist
        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVnoNoVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload for the stored procedure GetLastPlanetDataWithVNO. It appends the
    ''' exception message to err on failure.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersnWithVno(csn As Integer, dbStr As String, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByCentersnWithVno(csn, dbConn, err, isCorrect)
            End Using
        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVno")
        End Try
        Return Nothing
    End Function
    Public Function GetLastPlanetDataByCentersnWithVno(csn As Integer, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim grist As New List(Of ClassSendMsg)
            err = ""
            Using comm As IDbCommand = sqlCon.CreateCommand
                comm.Connection = sqlCon
                comm.CommandType = CommandType.StoredProcedure
                ' The center number goes in as the @csn parameter. The procedure decides which
                ' rows come back.
                comm.CommandText = "GetLastPlanetDataWithVNO"
                With comm
                    AddIdbSQLParameter("@csn", csn, comm)
                    Using r = .ExecuteReader
                        Do While r.Read
                            ' The vehiclesn column is passed as the terminal ID, so MyTerminalID
                            ' holds the serial number as text for these records.
                            Dim info As ClassSendMsg = GetPlanetDataFromReader(r, r("vehiclesn"), True, isCorrect)
                            If info IsNot Nothing Then grist.Add(info)
                        Loop
                    End Using
                End With
            End Using
            Return grist
        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByCentersnWithVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as above but uses the procedure GetLastPlanetData and does not read a vehicle number.
    ''' Its log entries carry the label GetLastPlanetDataByVehicleSN.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersn(csn As Integer, sqlCon As IDbConnection, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim grist As New List(Of ClassSendMsg)
            err = ""
            Using comm As IDbCommand = sqlCon.CreateCommand
                comm.Connection = sqlCon
                comm.CommandType = CommandType.StoredProcedure
                comm.CommandText = "GetLastPlanetData"
                With comm
                    AddIdbSQLParameter("@csn", csn, comm)
                    Using r = .ExecuteReader
                        Do While r.Read
                            Dim info = GetPlanetDataFromReader(r, r("vehiclesn"), False, isCorrect)
                            If info IsNot Nothing Then grist.Add(info)
                        Loop
                    End Using
                End With
            End Using
            Return grist
        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string overload. err is cleared and then filled only if opening or the inner call
    ''' throws.
    ''' </summary>
    Public Function GetLastPlanetDataByCentersn(csn As Integer, dbStr As String, ByRef err As String, isCorrect As Boolean) As List(Of ClassSendMsg)
        Try
            Dim grist As New List(Of ClassSendMsg)
            err = ""
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetLastPlanetDataByCentersn(csn, dbConn, err, isCorrect)
            End Using
        Catch ex As Exception
            err += ex.Message
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastPlanetDataByVehicleSN")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one PlanetData-shaped row. Any exception from a missing column or from a DBNull read
    ''' directly makes it log and return Nothing, which is why every caller checks for Nothing.
    ''' </summary>
    Public Function GetPlanetDataFromReader(r As IDataReader, tid As String, isContainsVno As Boolean, isCorrect As Boolean, Optional isContainsSimNo As Boolean = False) As ClassSendMsg
        Try
            Dim info As New ClassSendMsg
            With r
                ' This is the default protocol number. It is replaced by the simno column when
                ' isContainsSimNo is set.
                info.MyProtocolNo = AckInfo.RecIntervalPosition
                info.MyTerminalID = tid
                ' These are the raw coordinates. They stay in the result unless isCorrect swaps in
                ' BigLongitude and BigLatitude further down.
                info.MyRecLongtitude = r("Longitude")
                info.MyRecLatitude = r("Latitude")
                info.IsPowerOn = CType(r("poweron"), CommonDll.EnumIsPowerOn)
                info.IsLoadOn = CType(r("LoadedOn"), CommonDll.EnumLoadOnState)
                ' Oil, mile, PlanetTime and Speed go through DBNull-tolerant helpers. temp,
                ' altitude, voltage, Direction and the other direct reads throw on DBNull and make
                ' the whole row return Nothing.
                info.Oil = isSingleDbNull(r, "oil")
                info.Distance = isSingleDbNull(r, "mile")
                info.temp = r("temp")
                info.altitude = r("altitude")
                info.voltage = r("voltage")
                info.IsValideGpsInfo = CType(r("IsNavigation"), CommonDll.EnumIsValideGps)
                info.MyRecDate = isDateDbNull(r, "PlanetTime")
                info.MyRecSpeed = isByteDbNull(r, "Speed")
                info.MyRecAngel = r("Direction")
                info.SystemTime = r("systemTime")
                ' MyRecBytesTotal and MyRecInterval carry the Big coordinates scaled by 100000.
                ' For example, a BigLongitude of 116.39712 becomes 11639712.
                info.MyRecBytesTotal = r("BigLongitude") * 100000
                info.MyRecInterval = r("BigLatitude") * 100000
                ' The serial number fills both MyRemotePort and vehicleSn.
                info.MyRemotePort = r("vehiclesn")
                info.vehicleSn = r("vehiclesn")
                ' The areaname column holds the comma-packed state string that InsertPlanetdata
                ' writes. Values of five characters or fewer, DBNull included, are skipped.
                Dim extend = isStrDbNullReturnEmpty(r, "areaname")
                If extend.Length > 5 Then
                    Try
                        ' The first eleven fields are read unconditionally. A shorter string
                        ' raises an index error that the inner Catch logs, which keeps the fields
                        ' already set, skips the rest including BatchBaidu, and still returns the
                        ' record.
                        Dim strs() As String = extend.Split(",")
                        Dim j As Integer = 0
                        info.LastAccStateTime = IsDBStrEmptyULong(strs(j))
                        ' Durations above 1000000 are treated as invalid and set to 0, and the
                        ' same cap applies to the other timers below.
                        If info.LastAccStateTime > 1000000 Then info.LastAccStateTime = 0
                        j += 1
                        info.CurAccStateTime = IsDBStrEmptyULong(strs(j))
                        If info.CurAccStateTime > 1000000 Then info.CurAccStateTime = 0
                        j += 1
                        info.LastLoadOnState = IsDBStrEmptyByte(strs(j))
                        If info.LastLoadOnState > 1000000 Then info.LastLoadOnState = 0
                        j += 1
                        info.LastLoadOnTime = IsDBStrEmptyULong(strs(j))
                        If info.LastLoadOnTime > 1000000 Then info.LastLoadOnTime = 0
                        j += 1
                        info.CurLoadOnTime = IsDBStrEmptyULong(strs(j))
                        If info.CurLoadOnTime > 1000000 Then info.CurLoadOnTime = 0
                        j += 1
                        info.DataUsage = IsDBStrEmptyULong(strs(j))
                        j += 1
                        info.presure = IsDBStrEmptyDouble(strs(j))
                        j += 1
                        info.weight = IsDBStrEmptyDouble(strs(j))
                        j += 1
                        info.AccX = strs(j)
                        j += 1
                        info.AccY = strs(j)
                        j += 1
                        info.AccZ = strs(j)
                        j += 1
                        ' The eight sensor fields ps1 to pd4 are read only when more than eleven
                        ' fields are present, and they are expected as a block.
                        If strs.Length > j Then
                            info.ps1 = strs(j)
                            j += 1
                            info.ps2 = strs(j)
                            j += 1
                            info.ps3 = strs(j)
                            j += 1
                            info.ps4 = strs(j)
                            j += 1

                            info.pd1 = strs(j)
                            j += 1
                            info.pd2 = strs(j)
                            j += 1
                            info.pd3 = strs(j)
                            j += 1
                            info.pd4 = strs(j)
                            j += 1

                            ' Each trailing field after the sensors is optional and is read only
                            ' if the string is long enough to hold it.
                            If strs.Length > j Then
                                info.humidity = strs(j)
                                j += 1
                            End If
                            If strs.Length > j Then
                                info.ocSensor = strs(j)
                                j += 1
                            End If
                            If strs.Length > j Then
                                info.driverWorkInfo = strs(j)
                                j += 1
                            End If
                            If strs.Length > j Then
                                info.Tag = strs(j)
                                j += 1
                            End If
                            ' Stored bdLng and bdLat are used when present, otherwise BatchBaidu
                            ' computes them. At this point MyRecLongtitude is still the raw value,
                            ' because the isCorrect swap comes after.
                            If strs.Length > j Then
                                info.bdLng = strs(j)
                                j += 1
                                info.bdLat = strs(j)
                            Else
                                BatchBaidu(info)
                            End If
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTrackData215")
                    End Try
                End If
                ' isCorrect switches the returned position to the BigLongitude and BigLatitude
                ' columns, which is the pair InsertPlanetdata stores after CorrectLngLat.
                If isCorrect Then
                    info.MyRecLongtitude = r("BigLongitude")
                    info.MyRecLatitude = r("BigLatitude")
                End If
                If isContainsVno Then
                    info.MySendInfoSeq = r("vehicleno")
                    info.Vno = r("vehicleno")
                End If
                If isContainsSimNo Then
                    info.MyProtocolNo = r("simno")
                End If
                ' Rounds the values by formatting them as text and assigning back. For example,
                ' 116.3971284 becomes "116.397128". Oil and weight keep two decimals.
                info.MyRecLongtitude = info.MyRecLongtitude.ToString("f6")
                info.MyRecLatitude = info.MyRecLatitude.ToString("f6")
                info.Oil = info.Oil.ToString("f2")
                info.weight = info.weight.ToString("f2")
                ' Compares SystemTime with the local clock. With _isOnlineTime at 10, a record
                ' stamped at 12:00 and read at 12:30 gives 30 minutes and is marked offline.
                If DateDiff(DateInterval.Minute, info.SystemTime, Now) > _isOnlineTime Then
                    info.isOnline = False
                Else
                    info.isOnline = True
                End If
            End With
            Return info
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTrackData21")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Converts the raw coordinates with CorrectLngLat using the baidu option and then
    ''' ConvertLL2MC, writing the results into bdLng and bdLat. It works on copies, so the raw
    ''' coordinates are left unchanged.
    ''' </summary>
    Public Sub BatchBaidu(sm As ClassSendMsg)
        Dim lat, lng As Double
        lat = Convert.ToDouble(sm.MyRecLatitude)
        lng = Convert.ToDouble(sm.MyRecLongtitude)
        CorrectLngLat(EnumIsGoogleMap.baidu, lng, lat)

        ConvertLL2MC(lng, lat, sm.bdLng, sm.bdLat)
    End Sub
    ''' <summary>
    ''' An empty or non-numeric string gives 0. A value that does not fit a Byte, such as "300",
    ''' makes the conversion throw, and a Nothing string throws on Length; in both cases the empty
    ''' Catch falls through to 0.
    ''' </summary>
    Public Function IsDBStrEmptyByte(s As String) As Byte
        Try
            If s.Length > 0 Then
                If IsNumeric(s) = True Then
                    Return s
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Same rules for ULong. "-5" is numeric but cannot convert, so it throws and the result is 0.
    ''' </summary>
    Public Function IsDBStrEmptyULong(s As String) As ULong
        Try
            If s.Length > 0 Then
                If IsNumeric(s) = True Then
                    Return s
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Same rules for Double. Any string that IsNumeric accepts converts, so the fallback to 0
    ''' applies only to empty, non-numeric or Nothing input.
    ''' </summary>
    Public Function IsDBStrEmptyDouble(s As String) As Double
        Try
            If s.Length > 0 Then
                If IsNumeric(s) = True Then
                    Return s
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
    ''' <summary>
    ''' DataRow version with fewer columns. It reads temp, altitude and voltage through the
    ''' DBNull-tolerant helper, sets no SystemTime, serial number, vehicle number or packed state,
    ''' leaves isOnline at its default, and always calls BatchBaidu.
    ''' </summary>
    Public Function GetPlanetDataFromReader(r As DataRow, tid As String) As ClassSendMsg
        Try
            Dim info As New ClassSendMsg
            With r
                info.MyProtocolNo = AckInfo.RecIntervalPosition
                info.MyTerminalID = tid
                info.MyRecLongtitude = r("Longitude")
                info.MyRecLatitude = r("Latitude")
                info.IsPowerOn = CType(r("poweron"), CommonDll.EnumIsPowerOn)
                info.IsLoadOn = CType(r("LoadedOn"), CommonDll.EnumLoadOnState)
                info.Oil = isSingleDbNull(r, "oil")
                info.Distance = isSingleDbNull(r, "mile")
                info.temp = isSingleDbNull(r, "temp")
                ' The value from isSingleDbNull is converted to UShort for altitude and to Decimal
                ' for voltage. A negative altitude throws and makes the row return Nothing.
                info.altitude = CUShort(isSingleDbNull(r, "altitude"))
                info.voltage = CDec(isSingleDbNull(r, "voltage"))
                info.IsValideGpsInfo = CType(r("IsNavigation"), CommonDll.EnumIsValideGps)
                info.MyRecDate = isDateDbNull(r, "PlanetTime")
                info.MyRecSpeed = isByteDbNull(r, "Speed")
                info.MyRecAngel = r("Direction")
                info.MyRecBytesTotal = r("BigLongitude") * 100000
                info.MyRecInterval = r("BigLatitude") * 100000
                BatchBaidu(info)
            End With
            Return info
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTrackData211")
        End Try
        Return Nothing
    End Function
End Class
