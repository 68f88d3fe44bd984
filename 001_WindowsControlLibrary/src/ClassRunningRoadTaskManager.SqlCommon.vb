Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassRunningRoadTaskManager
    ''' <summary>
    ''' Left empty (Nothing): the class holds no newest-row query for runningRoadTask, and what centersn
    ''' would narrow (creator, center or a parent sn) is not evident from its members; writing one would
    ''' be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadTask Implements InterfaceSqlCommonNew(Of ClassRunningRoadTask).GetLast
        Return Nothing
    End Function
End Class
