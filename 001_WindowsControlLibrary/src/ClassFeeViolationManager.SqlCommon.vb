Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassFeeViolationManager
    ''' <summary>
    ''' Left empty (Nothing): the connection form this would open a connection for,
    ''' GetClassByFlag(sqlCon, String), hands on to GetClassByFlagNotUse, the empty lookup: feeViolation
    ''' has no text key.
    ''' </summary>
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeViolation Implements InterfaceSqlCommon(Of ClassFeeViolation).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>The "not used" lookups the private interface members hand on to: the plain empty result.</summary>
    Private Function GetListByProviderNotUse(dbStr As String, provider As String) As List(Of ClassFeeViolation)
        Return Nothing
    End Function
    Private Function GetListByProviderNotUse(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeViolation)
        Return Nothing
    End Function
    Private Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassFeeViolation
        Return Nothing
    End Function
End Class
