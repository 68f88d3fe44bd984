Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassBusRoadStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
End Class
