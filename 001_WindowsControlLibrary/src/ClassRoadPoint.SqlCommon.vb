Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassRoadPointManager
    ''' <summary>
    ''' Left empty (Nothing): the roadPoint table has no text key the class looks a single row up by (it
    ''' finds one row only by sn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassRoadPoint Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists roadPoint rows only by road sn; it holds no list by a
    ''' String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassRoadPoint) Implements NetLibrary.InterfaceSqlCommonNew(Of WindowsControlLibrary.ClassRoadPoint).GetListByFlag
        Return Nothing
    End Function
End Class
