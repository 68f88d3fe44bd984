Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassVehicleBaoXianManager
    ''' <summary>
    ''' Left empty (Nothing): the class holds no newest-row query for vehicleBaoXian, and what centersn
    ''' would narrow (creator, center or a parent sn) is not evident from its members; writing one would
    ''' be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetLast
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists vehicleBaoXian rows only by centersn; it holds no list by
    ''' a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListByFlag
        Return Nothing
    End Function
End Class
