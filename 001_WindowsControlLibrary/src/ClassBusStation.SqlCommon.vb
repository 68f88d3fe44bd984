Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassBusStationGroupManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationGroup Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationGroup) Implements InterfaceSqlCommonNew(Of ClassBusStationGroup).GetListByFlag
        Return Nothing
    End Function
End Class
Partial Public Class ClassBusStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStation).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStation Implements InterfaceSqlCommonNew(Of ClassBusStation).GetClassByFlag
        Return Nothing
    End Function
End Class
Partial Public Class ClassBusStationVehicleManager
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Delete
        Return 0
    End Function
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusStationVehicle Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusStationVehicle) Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_Insert(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Insert
        Return 0
    End Function
    Public Function ISqlCommonNew_Update(sqlCon As IDbConnection, t As ClassBusStationVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassBusStationVehicle).Update
        Return 0
    End Function
End Class
