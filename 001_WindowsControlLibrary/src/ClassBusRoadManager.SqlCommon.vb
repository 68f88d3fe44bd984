Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassBusRoadManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoad).DeleteByFlag
        Dim t = GetClassById(sqlCon, flag)
        If t Is Nothing Then Return 0
        Return Delete(sqlCon, t)
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the busRoad table has no text key the class looks a single row up by (it
    ''' finds one row only by sn or vehicle sn; creator is matched with like for lists), so a String
    ''' flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoad Implements InterfaceSqlCommonNew(Of ClassBusRoad).GetClassByFlag
        Return Nothing
    End Function
End Class
