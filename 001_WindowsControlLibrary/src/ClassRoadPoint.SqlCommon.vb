Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' do not hold. Nothing calls them through the interface; each gives the plain empty result
''' (Nothing, or 0 rows).
''' </summary>
Partial Public Class ClassRoadPointManager
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetClassByFlag
        Return Nothing
    End Function
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadPoint) Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetListByFlag
        Return Nothing
    End Function
End Class
