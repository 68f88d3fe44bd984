Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassUserRoleManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassUserRole Implements InterfaceSqlCommonNew(Of ClassUserRole).GetLast
        Return Nothing
    End Function
End Class
