Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassBusRoadStationManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).DeleteByFlag
        Dim t = GetClassById(sqlCon, flag)
        If t Is Nothing Then Return 0
        Return Delete(sqlCon, t)
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the busRoadStation table has no text key the class looks a single row up
    ''' by (it finds one row only by sn or roadSn and stationSn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no newest-row query for busRoadStation, and what centersn
    ''' would narrow (creator, center or a parent sn) is not evident from its members; writing one would
    ''' be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassBusRoadStation Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetLast
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list query of busRoadStation rows at all; whether the
    ''' number is a roadSn or a stationSn is not evident.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list query of busRoadStation rows, and the table has no
    ''' text column to list by.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassBusRoadStation) Implements InterfaceSqlCommonNew(Of ClassBusRoadStation).GetListByFlag
        Return Nothing
    End Function
End Class
