' Stores, edits, deletes and queries gate-log records (ClassGateLog) in the wy_gateLog table
' through the InterfaceSqlCommonNew contract. Write methods build SQL text with String.Format,
' passing each string field through SqlText so it can sit inside a quoted literal. They then hand
' the text to SqlExecuteNonQuery, and after an exception they log it and return -1. Read methods
' build their SELECT text and pass it to the ModuleSql generic reader helpers, which turn the rows
' into ClassGateLog objects. The tag field prefixes each log message.
Imports CommonDll

Namespace WuYe
Public Class ClassWyGateLogManager
    Implements InterfaceSqlCommonNew(Of ClassGateLog)


    ''' <summary>
    ''' This prefix is used in ClassMyLog messages and reader tags. In methods that take a parameter
    ''' named tag, the parameter shadows this field.
    ''' </summary>
    Private tag As String = "ClassGateLogManager"

    ''' <summary>
    ''' Trims the value and doubles each single quote so the result can be placed between quotes in
    ''' SQL, e.g. " O'Neil " becomes "O''Neil". VB's Trim turns Nothing into an empty string, so a
    ''' null field is written as ''.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' The tag parameter shadows the field, so the caller's text, not the class tag, is what
    ''' reaches the helper.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, cmdTxt As String,
                                       ByVal tag As String) As List(Of ClassGateLog) Implements InterfaceSqlCommonNew(Of ClassGateLog).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassGateLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, cmdTxt As String,
                                       ByVal tag As String) As ClassGateLog Implements InterfaceSqlCommonNew(Of ClassGateLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassGateLog)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' This overload reads from a reader the caller already holds and labels any log entry with the
    ''' class tag plus the method name.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassGateLog Implements InterfaceSqlCommonNew(Of ClassGateLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassGateLog)(r, tag & " GetClassFromReader")
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassGateLog) As Integer Implements InterfaceSqlCommonNew(Of ClassGateLog).Insert
        Try
            With t
                ' There are 23 columns and 23 placeholders, {0} to {22}, in matching order. sqId
                ' and createDate go through Trim only, which converts them to text (the date in
                ' the current culture's format) without quote escaping. The guid column always
                ' gets a fresh Guid.NewGuid, never t.guid, and id is not written.
                Dim cmd = String.Format("INSERT INTO wy_gateLog
                (JCKLX, JCKBM, JCKMC, SKSJ, KH, XW, SQLX, JCRYSFZ, ZPXP_URL, SBBH, XM, LXDH, SJLY, sqId, createDate, 
                SQ_GUID,SQ_DZBM, SQ_DZMC, SSSJ, SSFXJ,SSPCS, SSZRQ,guid) 
VALUES ('{0}','{1}','{2}','{3}',
'{4}','{5}','{6}','{7}','{8}',
'{9}','{10}','{11}','{12}','{13}',
'{14}','{15}' 
,'{16}','{17}','{18}','{19}',
'{20}','{21}','{22}')",
                                          SqlText(.JCKLX),
                                          SqlText(.JCKBM),
                                          SqlText(.JCKMC),
                                          SqlText(.SKSJ),
                                          SqlText(.KH),
                                          SqlText(.XW),
                                          SqlText(.SQLX),
                                          SqlText(.JCRYSFZ),
                                          SqlText(.ZPXP_URL),
                                          SqlText(.SBBH),
                                          SqlText(.XM),
                                          SqlText(.LXDH),
                                          SqlText(.SJLY),
                                          Trim(.sqId),
                                          Trim(.createDate),
                                          SqlText(.SQ_GUID),
                                          SqlText(.SQ_DZBM), SqlText(.SQ_DZMC), SqlText(.SSSJ),
                                          SqlText(.SSFXJ), SqlText(.SSPCS), SqlText(.SSZRQ),
                                          Guid.NewGuid.ToString()
                                          )
                Return SqlExecuteNonQuery(sqlCon, cmd)

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Insert", tag))
        End Try

        ' This is reached only after an exception has been caught and logged; a successful run
        ' returns from inside the With block.
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassGateLog) As Integer Implements InterfaceSqlCommonNew(Of ClassGateLog).Update
        Try
            With t
                ' The SET list uses the same field order and conversions as Insert for {0} to
                ' {21}. The guid column is left as it is, and the row is chosen by .ID, which is
                ' placed unquoted as a number in {22}.
                Dim cmd = String.Format("UPDATE  wy_gateLog
SET JCKLX = '{0}' ,JCKBM = '{1}' ,JCKMC = '{2}' ,SKSJ = '{3}' ,KH = '{4}' ,
XW = '{5}' ,SQLX = '{6}' ,JCRYSFZ = '{7}' ,ZPXP_URL = '{8}' ,SBBH = '{9}' ,
XM = '{10}' ,LXDH = '{11}' ,SJLY = '{12}' ,sqId = '{13}' ,createDate = '{14}' ,
SQ_GUID = '{15}', SQ_DZBM ='{16}', SQ_DZMC ='{17}',SSSJ ='{18}', SSFXJ ='{19}', SSPCS ='{20}', SSZRQ ='{21}'
where id= {22}",
                                          SqlText(.JCKLX),
                                          SqlText(.JCKBM),
                                          SqlText(.JCKMC),
                                          SqlText(.SKSJ),
                                          SqlText(.KH),
                                          SqlText(.XW),
                                          SqlText(.SQLX),
                                          SqlText(.JCRYSFZ),
                                          SqlText(.ZPXP_URL),
                                          SqlText(.SBBH),
                                          SqlText(.XM),
                                          SqlText(.LXDH),
                                          SqlText(.SJLY),
                                          Trim(.sqId),
                                          Trim(.createDate),
                                          SqlText(.SQ_GUID),
                                          SqlText(.SQ_DZBM), SqlText(.SQ_DZMC), SqlText(.SSSJ),
                                          SqlText(.SSFXJ), SqlText(.SSPCS), SqlText(.SSZRQ),
                                          .ID
                                          )
                Return SqlExecuteNonQuery(sqlCon, cmd)

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Update", tag))
        End Try

        Return -1
    End Function

    Public Function GetListBy(ByVal sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassGateLog)
        ' The cutoff is Now shifted by lastMinutes and compared as text against SKSJ. For example,
        ' passing -30 at 10:00 selects rows whose SKSJ is at or after 09:30. DISTINCT * removes
        ' rows that are identical in every column.
        Dim cmdTxt = String.Format("SELECT distinct  * FROM      wy_gateLog 
where SKSJ>='{0}'",
                                   DateAdd(DateInterval.Minute, lastMinutes, Now))

        Return GetListFromReader(sqlConn, cmdTxt, "GetListBy")
    End Function

    Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassGateLog)
        ' The WHERE text is built from qList by ModuleSql.GenerateQueryString for the wy_gateLog
        ' table. The tag is passed twice: "<tag>-GetListBy" to the generator and the plain class
        ' tag to the reader.
        Dim cmdTxt = ModuleSql.GenerateQueryString(Of ClassGateLog)("wy_gateLog",
                                                               qList,
                                                               String.Format("{0}-GetListBy", tag),
                                                               "", 0)
        Return GetListFromReader(sqlcon, cmdTxt, tag)

    End Function

    ''' <summary>
    ''' Only t.ID is used; the other fields of t do not affect which row is removed.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassGateLog) As Integer Implements InterfaceSqlCommonNew(Of ClassGateLog).Delete
        Try
            With t
                Dim cmdTxt = String.Format("delete from wy_gateLog where id={0}",
                                           t.ID)
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)

            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Delete", tag))
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' This issues the same DELETE as Delete but takes the id directly, so the row is removed
    ''' rather than marked.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassGateLog).DeleteByFlag
        Try
            Dim cmdTxt = String.Format("delete from wy_gateLog where id={0}",
                                       id)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} DeleteByID", tag))
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The numeric overload filters on the sqid column with an exact match.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, sqId As Integer) As List(Of ClassGateLog) Implements InterfaceSqlCommonNew(Of ClassGateLog).GetListByFlag
        Dim cmd = String.Format("select * from wy_gateLog where sqid={0}",
                                sqId)
        Return GetListFromReader(sqlCon, cmd, String.Format("{0} GetListBySqId", tag))
    End Function

    Public Function GetListBySBBH(sqlCon As IDbConnection, SBBH As String) As List(Of ClassGateLog)
        ' This matches SBBH as a substring on both sides, so "12" matches "A123", and an empty
        ' string matches every row with a non-null sbbh. SqlText escapes quotes, but any % or _ in
        ' the input still acts as a LIKE wildcard.
        Dim cmd = String.Format("select * from wy_gateLog where sbbh like '%{0}%'",
                                SqlText(SBBH))
        Return GetListFromReader(sqlCon, cmd, String.Format("{0} GetListBySBBH", tag))

    End Function
    ''' <summary>
    ''' The string form of GetListByFlag from the interface is routed here to the SBBH substring
    ''' search.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, SBBH As String) As List(Of ClassGateLog) Implements InterfaceSqlCommonNew(Of ClassGateLog).GetListByFlag
        Return GetListBySBBH(sqlCon, SBBH)
    End Function


    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassGateLog Implements InterfaceSqlCommonNew(Of ClassGateLog).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassGateLog
        Dim cmd = String.Format("select  * from wy_gateLog where id={0}", id)
        Return GetClassFromReader(sqlCon, cmd, String.Format("{0} GetClassByID", tag))
    End Function
    ''' <summary>
    ''' The integer form of GetClassByFlag from the interface looks the record up by id through
    ''' GetClassByID.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassGateLog Implements InterfaceSqlCommonNew(Of ClassGateLog).GetClassByFlag
        Return GetClassByID(sqlCon, id)
    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassGateLog Implements InterfaceSqlCommonNew(Of ClassGateLog).GetLast
        ' TOP 1 with a descending createDate returns the most recently created row; when several
        ' rows share that createDate, the database decides which one comes back.
        Dim cmd = "select  top 1 * from wy_gateLog order by createDate desc"
        Return GetClassFromReader(sqlCon, cmd, String.Format("{0} GetClassByID", tag))
    End Function

End Class
End Namespace
