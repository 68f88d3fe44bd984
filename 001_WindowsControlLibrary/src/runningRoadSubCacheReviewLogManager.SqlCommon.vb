Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class runningRoadSubCacheReviewLogManager
    ''' <summary>
    ''' Left empty (Nothing): the runningRoadSubCacheReviewLog table has no text key the class looks a
    ''' single row up by (it finds one row only by id), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As runningRoadSubCacheReviewLog Implements NetLibrary.InterfaceSqlCommonNew(Of runningRoadSubCacheReviewLog).GetClassByFlag
        Return Nothing
    End Function
End Class
