Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassTaxiMsgManager
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Delete
        Return 0
    End Function
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).DeleteByFlag
        Return 0
    End Function
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassTaxiMsg Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_Insert(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Insert
        Return 0
    End Function
    Public Function ISqlCommonNew_Update(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Update
        Return 0
    End Function
End Class
