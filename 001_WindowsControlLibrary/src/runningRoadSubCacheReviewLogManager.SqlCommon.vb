Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class runningRoadSubCacheReviewLogManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassByFlag
        Return Nothing
    End Function
End Class
