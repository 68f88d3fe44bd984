Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassRunningRoadSubCacheManager
    ''' <summary>
    ''' Left empty (Nothing): the runningRoadSubCache table has no text key the class looks a single row
    ''' up by (it finds one row only by id), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRunningRoadSubCache Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassRunningRoadSubCache) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassRunningRoadSubCache).GetListByFlag
        Return GetListBy(sqlCon, flag)
    End Function
End Class
