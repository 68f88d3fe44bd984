Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassDriverQCCardManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
End Class
