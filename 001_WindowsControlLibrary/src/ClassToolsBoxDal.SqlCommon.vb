Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassToolsBoxManager
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassToolsBox) Implements InterfaceSqlCommon(Of ClassToolsBox).GetListByFlag
        Return Nothing
    End Function
End Class
