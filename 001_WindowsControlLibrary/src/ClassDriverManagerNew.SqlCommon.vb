Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassDriverManagerNew
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDriver).DeleteByFlag
        Dim t = GetClassById(sqlCon, flag)
        If t Is Nothing Then Return 0
        Return Delete(sqlCon, t)
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the driver table has no text key the class looks a single row up by (it
    ''' finds one row only by driverId), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists driver rows only by centersn or several search fields at
    ''' once; it holds no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriver) Implements InterfaceSqlCommonNew(Of ClassDriver).GetListByFlag
        Return Nothing
    End Function
End Class
