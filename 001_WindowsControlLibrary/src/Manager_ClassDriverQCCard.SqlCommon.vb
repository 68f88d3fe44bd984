Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassDriverQCCardManager
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).DeleteByFlag
        Dim t = GetClassBySn(sqlCon, flag)
        If t Is Nothing Then Return 0
        Return Delete(sqlCon, t)
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list of driverQCCard rows by a number (it lists by
    ''' search fields or by end of service per center), and no integer column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists driverQCCard rows only by several search fields at once
    ''' (GetListBy); it holds no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassDriverQCCard) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassDriverQCCard).GetListByFlag
        Return Nothing
    End Function
End Class
