Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassVehicleBaoXianManager
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListByFlag
        Return Nothing
    End Function
End Class
