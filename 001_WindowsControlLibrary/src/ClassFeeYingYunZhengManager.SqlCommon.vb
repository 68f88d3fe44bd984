Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassFeeYingYunZhengManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeYingYunZheng Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As String) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Return Nothing
    End Function
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassFeeYingYunZheng) Implements InterfaceSqlCommon(Of ClassFeeYingYunZheng).GetListByFlag
        Return Nothing
    End Function
End Class
