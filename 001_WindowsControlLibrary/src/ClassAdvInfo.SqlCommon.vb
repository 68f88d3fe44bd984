Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassAdvInfoManager
    ''' <summary>
    ''' Left empty (Nothing): the advInfo table has no text key the class looks a single row up by (it
    ''' finds one row only by advNum; advName is matched with like for lists), so a String flag names
    ''' nothing.
    ''' </summary>
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the advInfo table has no text key the class looks a single row up by (it
    ''' finds one row only by advNum; advName is matched with like for lists), so a String flag names
    ''' nothing.
    ''' </summary>
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassAdvInfo Implements InterfaceSqlCommon(Of ClassAdvInfo).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list of advInfo rows by a number (it lists only by
    ''' advName text), and no integer column is evident for one.
    ''' </summary>
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list of advInfo rows by a number (it lists only by
    ''' advName text), and no integer column is evident for one.
    ''' </summary>
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassAdvInfo) Implements InterfaceSqlCommon(Of ClassAdvInfo).GetListByFlag
        Return Nothing
    End Function
End Class
