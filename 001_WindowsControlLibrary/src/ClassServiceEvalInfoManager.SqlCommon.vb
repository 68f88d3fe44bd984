Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassServiceEvalInfoManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassServiceEvalInfo) Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetListByFlag
        Return Nothing
    End Function
End Class
