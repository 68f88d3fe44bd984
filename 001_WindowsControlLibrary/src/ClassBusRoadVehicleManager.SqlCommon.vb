Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassBusRoadVehicleManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadVehicle) Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetListByFlag
        Return Nothing
    End Function
End Class
