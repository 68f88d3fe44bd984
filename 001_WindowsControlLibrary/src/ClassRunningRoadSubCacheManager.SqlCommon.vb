Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassRunningRoadSubCacheManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassRunningRoadSubCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetListByFlag
        Return Nothing
    End Function
End Class
