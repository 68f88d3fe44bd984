' Reads and writes bus stations, station-group links and the vehicles serving a station in a SQL
' database, through manager classes that implement InterfaceSqlCommonNew for plain data classes.
' Each manager builds SQL text with String.Format and hands it, with a log tag, to ModuleSql,
' which runs it on the caller's IDbConnection and fills the data classes. Stations join to roads
' through busRoadStation, and roads join to vehicles through busRoadVehicle, so the
' station-to-vehicle queries pass through both tables. Write methods log exceptions through
' ClassMyLog and return -1, so callers must check the result instead of catching.
Imports CommonDll
Imports NetLibrary
Public Class ClassBusStationManager
    Implements InterfaceSqlCommonNew(Of ClassBusStation)
    ''' <summary>
    ''' Recomputes the displayed lng/lat of every station from its lngOri/latOri through
    ''' CorrectLngLat, then saves each row with Update. Only c.lng and c.lat change: the lngOri and
    ''' latOri locals are reassigned, but the object's original fields are not, so running this
    ''' again starts from the same originals and gives the same result.
    ''' </summary>
    Sub Correct(sqlConn As IDbConnection)


        ' An empty creator makes GetListByCreator skip the LIKE filter, so this loads every
        ' station.
        Dim lst As List(Of ClassBusStation) = GetListByCreator(sqlConn, "")
        For Each c In lst
            Dim enum1 = NetLibrary.Mapx.EnumIsGoogleMap.EnumGooleMap
            Dim lngOri = c.lngOri
            Dim latOri = c.latOri
            Dim lng As Double = Convert.ToDouble(lngOri)
            Dim lat As Double = Convert.ToDouble(latOri)
            ' CorrectLngLat receives lng and lat ByRef-style and overwrites them in place. The
            ' Double results are written back into the Decimal properties through the locals by
            ' implicit conversion.
            NetLibrary.Mapx.ModuleMapx.CorrectLngLat(enum1, lng, lat)
            latOri = lat
            lngOri = lng
            c.lng = lngOri
            c.lat = latOri
            ' Update also sets createDate to Now, so after a correction pass every station's
            ' createDate is the time of that pass.
            Update(sqlConn, c)
        Next
    End Sub
    ''' <summary>
    ''' Passes the caller's tag through to ModuleSql so that log entries name the method that
    ''' started the query.
    ''' </summary>
    Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassBusStation) Implements InterfaceSqlCommonNew(Of ClassBusStation).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassBusStation)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStation)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Builds one object from the current row of an open reader owned by the caller.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStation)(r, "ClassBusStationManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' 返回-1表示失败
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassBusStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).Insert
        ' Any exception while building or running the statement falls to the catch block, which
        ' logs it and returns -1.
        Try
            With t
                ' Single quotes in name and creator are doubled so the text stays one SQL literal,
                ' for example O'Hare becomes O''Hare. createDate is always the current time, not
                ' t.createDate. Now and the Decimal coordinates are formatted with the current
                ' culture.
                Dim cmdTxt As String = String.Format("INSERT INTO busStation
                ( name, lng, lat, createDate, creator,lngOri,latOri)
VALUES   ('{0}',{1},{2},'{3}','{4}',{5},{6})", Trim(.name).Replace("'", "''"), .lng, .lat, Now, Trim(.creator).Replace("'", "''"), .lngOri, .latOri)
                ' Returns whatever SqlExecuteNonQuery reports, normally the count of affected
                ' rows.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationManager_ Insert")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn, including createDate with Now. When
    ''' no row matches, the statement affects nothing rather than failing.
    ''' </summary>
    Function Update(sqlCon As IDbConnection, ByVal t As ClassBusStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).Update
        Try
            With t
                Dim cmdTxt As String = String.Format("UPDATE  busStation
SET          name ='{0}', lng ={1}, lat ={2}, createDate ='{3}', creator ='{4}',lngOri={5},latOri={6} where sn={7}", Trim(.name).Replace("'", "''"), .lng, .lat, Now, Trim(.creator).Replace("'", "''"), .lngOri, .latOri, .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationManager_ Update")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Only t.sn is used. The other fields of t are ignored.
    ''' </summary>
    Function Delete(sqlCon As IDbConnection, ByVal t As ClassBusStation) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).Delete
        Try
            With t
                Dim cmdTxt As String = String.Format("delete from  busStation  where sn={0}", .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationManager_ Delete")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Finds vehicles on any road that includes the station, together with their last PlanetData
    ''' time. online is computed by the database server: a PlanetTime 5 minutes before getdate()
    ''' gives DATEDIFF 5 &gt; 3, so 0; one 2 minutes old gives 1.
    ''' </summary>
    Public Function GetVehicleListByStationSn(sqlCon As IDbConnection, stationSn As Integer) As List(Of ClassVehicleInfoBasic)
        ' DISTINCT merges identical rows that appear when one vehicle reaches the station through
        ' more than one road. Rows that differ in PlanetTime are still kept apart.
        Dim cmdTxt = String.Format("SELECT DISTINCT 
                Vehicle.VehicleSN, Vehicle.TerminalID, Vehicle.VehicleNO,PlanetData.PlanetTime,iif( DATEDIFF(MINUTE, PlanetData.PlanetTime,getdate())>3,0,1) as online
FROM      Vehicle INNER JOIN
                busRoadVehicle ON Vehicle.VehicleSN = busRoadVehicle.vehicleSn INNER JOIN
                busRoad ON busRoadVehicle.roadSn = busRoad.sn INNER JOIN
                busRoadStation ON busRoad.sn = busRoadStation.roadSn INNER JOIN
                PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN
WHERE   (busRoadStation.stationSn ={0})", stationSn)
        Return ModuleSql.GetListFromDataReader(Of ClassVehicleInfoBasic)(sqlCon, cmdTxt, "ClassBusStationManager_ GetVehicleListByStationSn")
    End Function
    ''' <summary>
    ''' SELECT * over three joined tables returns columns from each. A station on several roads of
    ''' the same vehicle appears once per road.
    ''' </summary>
    Function GetStationListByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As List(Of ClassBusStation)
        Dim cmdTxt = String.Format("SELECT * 
FROM      busStation INNER JOIN
                busRoadStation ON busStation.sn = busRoadStation.stationSn INNER JOIN
                busRoadVehicle ON busRoadStation.roadSn = busRoadVehicle.roadSn
WHERE   (busRoadVehicle.vehicleSn = {0})", vehicleSn)
        Return ModuleSql.GetListFromDataReader(Of ClassBusStation)(sqlCon, cmdTxt, "ClassBusStationManager_ GetStationListByVehicleSn")
    End Function
    ''' <summary>
    ''' 根本站点组的groupid 获取包含的站点列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="groupId"></param>
    ''' <returns></returns>
    Public Function GetStationListByGroupid(sqlCon As IDbConnection, groupId As Integer) As List(Of ClassBusStation)
        Dim cmdTxt = String.Format("SELECT   busStation.* 
FROM      busStationGroup INNER JOIN
                busStation ON busStationGroup.stationSn = busStation.sn
where busStationGroup.groupId={0}", groupId)
        Return ModuleSql.GetListFromDataReader(Of ClassBusStation)(sqlCon, cmdTxt, "ClassBusStationManager_ GetStationListByGroupid")
    End Function
    ''' <summary>
    ''' 根本路径的sn 获取站点列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="roadSn"></param>
    ''' <returns></returns>
    Public Function GetListByFlag(sqlCon As IDbConnection, roadSn As Integer) As List(Of ClassBusStation) Implements InterfaceSqlCommonNew(Of ClassBusStation).GetListByFlag
        Dim cmdTxt = String.Format("SELECT   busStation.*,busRoadStation.stationNo FROM      busStation INNER JOIN
                busRoadStation ON busStation.sn = busRoadStation.stationSn
where  busRoadStation.roadSn={0}", roadSn)
        Dim lst = GetListFromReader(sqlCon, cmdTxt, "ClassBusStationManager_ GetListByRoadSn")
        ' A Nothing or single-item list is returned as is. Otherwise the stations are sorted
        ' ascending by stationNo, for example 3,1,2 becomes 1,2,3. List.Sort is not stable, so
        ' stations with equal numbers may come back in any order.
        If Not lst Is Nothing AndAlso lst.Count > 1 Then
            lst.Sort(Function(x, y)
                         Return x.stationNo.CompareTo(y.stationNo)
                     End Function)
        End If
        Return lst
    End Function
    ''' <summary>
    ''' Implements the string-keyed GetListByFlag of the interface. A non-empty creator matches as a
    ''' substring anywhere in the creator column.
    ''' </summary>
    Function GetListByCreator(sqlCon As IDbConnection, ByVal creator As String) As List(Of ClassBusStation) Implements InterfaceSqlCommonNew(Of ClassBusStation).GetListByFlag
        Dim CmdTxt As String = String.Format("select * from busStation where creator like'%{0}%'", Trim(creator).Replace("'", "''"))
        ' The empty check uses the untrimmed value, so a blank of spaces still goes through LIKE
        ' '%%'.
        If creator.Length = 0 Then
            CmdTxt = "select * from busStation "
        End If
        Return GetListFromReader(sqlCon, CmdTxt, "ClassBusStationManager_ GetListByCreator")
    End Function
    ''' <summary>
    ''' 根绝站点的sn 获取站点
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="id"></param>
    ''' <returns></returns>
    Public Function GetClassById(sqlCon As IDbConnection, ByVal id As Integer) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassByFlag

        Dim CmdTxt As String = String.Format("select * from busStation where sn={0}", id)

        Return GetClassFromReader(sqlCon, CmdTxt, "ClassBusStationManager_ GetClassById")

    End Function
    ''' <summary>
    ''' Returns the most recently created station whose creator text equals centersn written as a
    ''' number, for example creator '12' for centersn 12. It returns Nothing when an exception is
    ''' logged.
    ''' </summary>
    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetLast
        Try
            Dim CmdTxt As String = String.Format("select top 1 * from busStation where creator='{0}' order by createDate desc", centersn)

            Return GetClassFromReader(sqlCon, CmdTxt, "ClassBusStationManager_ GetLast")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationManager_ GetLast")
        End Try
        Return Nothing
    End Function
End Class

''' <summary>
''' Mirrors a busStation row. lng/lat hold the corrected coordinates and lngOri/latOri the
''' originals. stationNo is filled only by queries that join busRoadStation, and otherwise keeps its
''' default of 0.
''' </summary>
Public Class ClassBusStation
    Public Property lngOri As Decimal
    Public Property latOri As Decimal
    Public Property stationNo As Integer
    Public Property sn As Integer
    Public Property name As String
    Public Property lng As Decimal
    Public Property lat As Decimal
    Public Property createDate As Date
    Public Property creator As String
    ''' <summary>
    ''' Copies only the fields a client needs to draw a stop, dropping the original coordinates,
    ''' createDate and creator.
    ''' </summary>
    Public Function ToSimple() As ClassBusStationSimple
        Return New ClassBusStationSimple With {.lat = Me.lat, .lng = Me.lng, .name = Me.name, .sn = Me.sn, .stationNo = Me.stationNo}
    End Function
End Class
Public Class ClassBusStationSimple
    Public Property stationNo As Integer
    Public Property sn As Integer
    Public Property name As String
    Public Property lng As Decimal
    Public Property lat As Decimal
End Class
''' <summary>
''' Maintains busStationGroup, the link table between a group id and a station sn that
''' GetStationListByGroupid reads.
''' </summary>
Public Class ClassBusStationGroupManager
    Implements InterfaceSqlCommonNew(Of ClassBusStationGroup)
    Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassBusStationGroup)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStationGroup)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStationGroup)(r, "ClassBusStationGroupManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' 返回-1表示失败
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassBusStationGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).Insert
        Try
            With t
                Dim cmdTxt As String = String.Format("INSERT INTO busStationGroup
                (stationSn, groupId, createDate)
VALUES   ({0},{1},'{2}')", .stationSn, .groupId, Now)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationGroupManager_ Insert")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Rewrites the link row chosen by t.sn and moves createDate to Now.
    ''' </summary>
    Function Update(sqlCon As IDbConnection, ByVal t As ClassBusStationGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).Update
        Try
            With t
                Dim cmdTxt As String = String.Format("UPDATE  busStationGroup
SET        stationSn ={0}, groupId ={1}, createDate ='{2}' where sn={3}", .stationSn, .groupId, Now, .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationGroupManager_ Update")
        End Try
        Return -1

    End Function
    Function Delete(sqlCon As IDbConnection, ByVal t As ClassBusStationGroup) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).Delete
        Try
            With t
                Dim cmdTxt As String = String.Format("delete from  busStationGroup  where sn={0}", .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationGroupManager_ Delete")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Does the same as Delete but takes the sn directly, and logs under the Delete tag.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).DeleteByFlag
        Try

            Dim cmdTxt As String = String.Format("delete from  busStationGroup  where sn={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationGroupManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes every link between the given station and group, so duplicate pairs go together. The
    ''' parameters are ordered groupId, stationSn, but the SQL fills them as stationSn then groupId.
    ''' </summary>
    Public Function DeleteBy(ByVal sqlCon As IDbConnection, groupId As Integer, stationSn As Integer) As Integer
        Try

            Dim cmdTxt As String = String.Format("delete from  busStationGroup  where stationSn={0} and groupId={1}", stationSn, groupId)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBusStationGroupManager_ DeleteBy")
        End Try
        Return -1
    End Function
End Class
Public Class ClassBusStationGroup

    ''' <summary>
    ''' Defaults to construction time, but Insert and Update write Now themselves and do not read
    ''' this value.
    ''' </summary>
    Property createDate As Date = Now
    Property groupId As Integer
    Property stationSn As Integer
    Property sn As Integer
End Class
''' <summary>
''' Reads, for a station, the terminals of vehicles whose roads pass it. Only the query side of the
''' interface has a body here.
''' </summary>
Public Class ClassBusStationVehicleManager
    Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle)
    Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassBusStationVehicle) Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassBusStationVehicle)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStationVehicle)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassBusStationVehicle)(r, "ClassBusStationVehicleManager_ GetClassFromReader")
    End Function
    ''' <summary>
    ''' Each row pairs a vehicle's TerminalID with the station's own lng/lat, not the vehicle's
    ''' position. distance, isReverse and roadName are not selected, so they keep their defaults of
    ''' 0, False and "". A vehicle appears once per road it shares with the station.
    ''' </summary>
    Public Function GetListByBusStation(sqlCon As IDbConnection, busStation As Integer) As List(Of ClassBusStationVehicle) Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetListByFlag
        Dim cmdTxt = String.Format("SELECT   Vehicle.TerminalID, busStation.lng, busStation.lat
FROM      busRoadVehicle INNER JOIN
                Vehicle ON busRoadVehicle.vehicleSn = Vehicle.VehicleSN INNER JOIN
                busRoad ON busRoadVehicle.roadSn = busRoad.sn INNER JOIN
                busRoadStation ON busRoad.sn = busRoadStation.roadSn INNER JOIN
                busStation ON busRoadStation.stationSn = busStation.sn
where busRoadStation.stationSn={0}", busStation)
        Return GetListFromReader(sqlCon, cmdTxt, "ClassBusStationVehicleManager_ GetListByBusStation")
    End Function
End Class
''' <summary>
''' TerminalID and roadName start as "" rather than Nothing, so string operations on rows that leave
''' them unset do not need a null check.
''' </summary>
Public Class ClassBusStationVehicle
    Public Property lat As Double
    Public Property lng As Double
    Public Property TerminalID As String = ""
    Public Property distance As Double
    Public Property isReverse As Boolean
    Public Property roadName As String = ""
End Class
