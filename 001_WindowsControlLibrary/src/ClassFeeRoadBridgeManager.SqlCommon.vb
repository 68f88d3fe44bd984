Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassFeeRoadBridgeManager
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeRoadBridge Implements InterfaceSqlCommon(Of ClassFeeRoadBridge).GetClassByFlag
        Return Nothing
    End Function
End Class
