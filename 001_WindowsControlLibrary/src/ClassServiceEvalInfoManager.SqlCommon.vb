Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassServiceEvalInfoManager
    ''' <summary>
    ''' Left empty (Nothing): the serviceEvalInfo table has no text key the class looks a single row up
    ''' by (it finds one row only by sn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassServiceEvalInfo Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class holds no list of serviceEvalInfo rows by a number (it lists by
    ''' evalMan text or several search fields at once), and no integer column is evident for one.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassServiceEvalInfo) Implements InterfaceSqlCommonNew(Of ClassServiceEvalInfo).GetListByFlag
        Return Nothing
    End Function
End Class
