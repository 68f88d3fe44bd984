Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassRunningRoadOrderManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassFromReader
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetLast
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListFromReader
        Return Nothing
    End Function
End Class
