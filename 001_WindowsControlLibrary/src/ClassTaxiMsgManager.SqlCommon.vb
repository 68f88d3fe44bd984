Imports NetLibrary
''' <summary>
''' InterfaceSqlCommonNew / InterfaceSqlCommon members that these managers name in their Implements line and
''' hold here. Nothing calls them through the interface; each one left with the plain empty result
''' (Nothing, or 0 rows) says why.
''' </summary>
Partial Public Class ClassTaxiMsgManager
    ''' <summary>
    ''' Left empty (0): the class holds no delete of taxiMsg rows, which live in one table per day (the
    ''' table name comes from the send date); which day's table to delete from is not evident, and
    ''' writing it would be new SQL.
    ''' </summary>
    Public Function ISqlCommonNew_Delete(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Delete
        Return 0
    End Function
    ''' <summary>
    ''' Left empty (0): the class holds no delete of taxiMsg rows (one table per day) and no lookup by a
    ''' number to hand on to.
    ''' </summary>
    Public Function ISqlCommonNew_DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).DeleteByFlag
        Return 0
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class looks one taxiMsg row up only by acknowledging terminal, phone
    ''' or message number text across its per-day tables, not by an integer.
    ''' </summary>
    Public Function ISqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, flag As Integer) As ClassTaxiMsg Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists taxiMsg rows only by date range and search fields
    ''' (GetTaxiMsgList); no integer to list by is evident.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (Nothing): the class lists taxiMsg rows only by date range and several search fields
    ''' at once (GetTaxiMsgList); no single text column to list by is evident.
    ''' </summary>
    Public Function ISqlCommonNew_GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTaxiMsg) Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Left empty (0): the class holds no insert SQL for taxiMsg rows (one table per day, named by send
    ''' date), which the dbStr Insert hands on to; the columns and the day's table would be
    ''' new SQL, not evident from the class.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Insert
        Return 0
    End Function
    ''' <summary>
    ''' Left empty (0): the class updates taxiMsg rows only column by column (UpdateTaxiMsgAck,
    ''' UpdateRunState, ...); a whole-row update of the day's table would be new SQL, not evident from
    ''' the class.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTaxiMsg) As Integer Implements NetLibrary.InterfaceSqlCommonNew(Of ClassTaxiMsg).Update
        Return 0
    End Function
End Class
