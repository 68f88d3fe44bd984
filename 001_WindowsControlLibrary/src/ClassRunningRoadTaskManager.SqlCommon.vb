Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassRunningRoadTaskManager
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetLast
        Return Nothing
    End Function
End Class
