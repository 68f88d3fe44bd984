Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassRunningRoadManager
    ''' <summary>
    ''' Left empty (Nothing): the class lists runningRoad rows only by centersn, user or all rows; it
    ''' holds no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRunningRoad) Implements InterfaceSqlCommonNew(Of ClassRunningRoad).GetListByFlag
        Return Nothing
    End Function
End Class
