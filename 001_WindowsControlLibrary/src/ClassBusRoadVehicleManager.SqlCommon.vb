Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassBusRoadVehicleManager
    ''' <summary>
    ''' Left empty (Nothing): the busRoadVehicle table has no text key the class looks a single row up
    ''' by (it finds one row only by vehicle sn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no newest-row query for busRoadVehicle, and what centersn
    ''' would narrow (creator, center or a parent sn) is not evident from its members; writing one would
    ''' be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadVehicle Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetLast
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists busRoadVehicle rows only by a number (GetListBy); it holds
    ''' no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadVehicle) Implements InterfaceSqlCommonNew(Of ClassBusRoadVehicle).GetListByFlag
        Return Nothing
    End Function
End Class
