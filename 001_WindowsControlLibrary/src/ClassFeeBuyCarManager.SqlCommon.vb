Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassFeeBuyCarManager
    ''' <summary>
    ''' Left empty (Nothing): the feeBuyCar table has no text key the class looks a row up by (it goes
    ''' by sn, vehicle sn, or centersn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommon_GetClassByFlag(dbStr As String, flag As String) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the feeBuyCar table has no text key the class looks a row up by (it goes
    ''' by sn, vehicle sn, or centersn), so a String flag names nothing.
    ''' </summary>
    Public Function ISqlCommon_GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists feeBuyCar rows only by centersn or several search fields
    ''' at once (GetListBy); it holds no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommon_GetListByFlag(dbStr As String, flag As String) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists feeBuyCar rows only by centersn or several search fields
    ''' at once (GetListBy); it holds no list by a String flag and no text column is evident for one.
    ''' </summary>
    Public Function ISqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Return Nothing
    End Function
End Class
