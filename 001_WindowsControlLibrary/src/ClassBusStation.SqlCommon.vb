Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassBusStationGroupManager
    ''' <summary>
    ''' Left empty (Nothing): ClassBusStationGroupManager holds no lookup of a busStationGroup row;
    ''' whether the number is the row's sn, a groupId or a stationSn is not evident.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): busStationGroup has no text column (sn, groupId, stationSn, createDate),
    ''' so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no newest-row query for busStationGroup, and what centersn
    ''' would narrow (creator, center or a parent sn) is not evident from its members; writing one would
    ''' be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetLast
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): ClassBusStationGroupManager holds no list query of busStationGroup rows;
    ''' whether the number is a groupId or a stationSn is not evident.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): busStationGroup has no text column (sn, groupId, stationSn, createDate) to
    ''' list by.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
End Class
Partial Public Class ClassBusStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).DeleteByFlag
        Dim t = GetClassById(sqlCon, flag)
        If t Is Nothing Then Return 0
        Return Delete(sqlCon, t)
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the busStation table has no text key the class looks a single row up by
    ''' (it finds one row only by sn; creator is matched with like for lists), so a String flag names
    ''' nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassByFlag
        Return Nothing
    End Function
End Class
Partial Public Class ClassBusStationVehicleManager
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Delete
        Return 0
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).DeleteByFlag
        Return 0
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetLast
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationVehicle) Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_Insert(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Insert
        Return 0
    End Function
    ''' <summary>
    ''' Left empty: ClassBusStationVehicle is a read-only row of a join over busRoadVehicle, Vehicle,
    ''' busRoad, busRoadStation and busStation (GetListByBusStation); it has no table or key of its own
    ''' to write or look one row up by.
    ''' </summary>
    Public Function ISqlCommonNew_Update(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Update
        Return 0
    End Function
End Class
