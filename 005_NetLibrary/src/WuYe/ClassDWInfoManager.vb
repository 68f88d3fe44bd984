' Reads and writes wy_dwInfo rows as ClassDwInfo objects through ModuleSql, building each SQL
' statement as text with String.Format and quoting string values with SqlEscape. Excel export
' loads the creator's rows that are not marked deleted and passes them to ClassExcelHelper. Import
' reads rows back using the same column array, then inserts rows whose id is not found and updates
' existing rows only when they have the same creator. Rows are removed either physically (Delete,
' DeleteByFlag) or by marking SCBS as 'Y' (UpdateDelete), and the filtered GetListBy skips marked
' rows. Failures are logged and returned as -1, or returned as error text.
Namespace WuYe
Public Class ClassDWInfoManager
    Implements InterfaceSqlCommonNew(Of ClassDwInfo)

    ''' <summary>
    ''' Prefix for log labels and reader tags, so log entries show which manager failed.
    ''' </summary>
    Dim tag As String = "ClassDWInfoManager"

    ''' <summary>
    ''' WithEvents lets excelHelper_ImportExelNeedColValue below receive the helper's validation
    ''' event during import.
    ''' </summary>
    Private WithEvents excelHelper As New ClassExcelHelper
    ''' <summary>
    ''' Export and import both use this array, so a file exported here lines up column for column
    ''' when imported again.
    ''' </summary>
    Dim excelCols As String() = {"id", "guid", "tag", "zagldwbm", "gagl_dwfl", "dwmc", "sjmc", "dwlxdm", "kyrq", "tyrq01", "jyfwzy", "jyfwjy", "sfyyyzz", "yyzzh", "lxdh", "dwdz_dzbm", "dwdz_ssxqdm", "dwdz_qhnxxdz", "fddbr_gmsfhm", "fddbr_xm", "fddbr_lxdh", "zddwbs", "dwgljb", "gxsj", "zxsj", "zxsjbz", "zxyy", "sjly", "sq_dzbm", "sq_dzmc", "sssj", "ssfxj", "sspcs", "sszrq", "scbs"}


    ''' <summary>
    ''' Trims the value and doubles single quotes so it fits inside '...' literals, e.g. " O'Neil "
    ''' becomes "O''Neil"; VB Trim turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function SqlEscape(value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the helper's result, or "" with err set to the stack trace when the connection or
    ''' query throws.
    ''' </summary>
    Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String

        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                ' An empty query list means only the base filter applies: this creator's rows with
                ' SCBS='N'.
                Dim list As List(Of ClassDwInfo) = GetListBy(conn, New List(Of ClassQuery), centersn)

                Return excelHelper.ExportToExcel(Of ClassDwInfo)(pageHeader, dirSaveTo, fileName, excelCols, list, err)
            End Using
        Catch ex As Exception
            err = ex.StackTrace
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns "" when every row succeeds, otherwise the helper's error text plus one note per
    ''' failed row, or a stack trace if anything throws.
    ''' </summary>
    Public Function ImportFromExcel(Of T)(dbStr As String, sr As System.IO.MemoryStream, centersn As Integer) As String
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Dim err As String = ""
                ' A Nothing list means the helper rejected the file; its err text is returned and
                ' nothing is written.
                Dim list As List(Of ClassDwInfo) = excelHelper.ImportFromExcel(Of ClassDwInfo)(sr, excelCols, err)
                If list Is Nothing Then Return err
                For Each item As ClassDwInfo In list
                    ' Every row is stamped with the importing creator and the current time before
                    ' any database write.
                    item.creator = centersn
                    item.createDate = Now
                Next
                Dim sb As New Text.StringBuilder
                Dim rowIndex As Integer = 0
                For Each item As ClassDwInfo In list
                    ' The id from the file decides the action: an id not found in the table leads
                    ' to an insert.
                    Dim c As ClassDwInfo = GetClassByID(conn, item.id)
                    Dim r As Integer = -1
                    Dim str = ""
                    If c Is Nothing Then
                        '为空则插入
                        If item.guid.Length = 0 Then item.guid = Guid.NewGuid.ToString
                        r = Insert(conn, item)
                        str = "插入"
                    Else
                        ' belongTo always comes from the stored row, so an import cannot move a
                        ' row to another owner.
                        item.belongTo = c.belongTo
                        ' Update's SQL has no guid column, so a guid generated here never reaches
                        ' the database.
                        If c.guid.Length = 0 Then item.guid = Guid.NewGuid.ToString
                        ' A row created by another creator is left alone; r stays -1 and the row
                        ' is reported with an empty action word, e.g. " 第3行导入时失败; ".
                        If c.creator = centersn Then
                            '相等则更新
                            r = Update(conn, item)
                            str = "更新"
                        End If
                    End If
                    ' Only a positive affected-row count counts as success; 0 and -1 are both
                    ' reported.
                    If r > 0 Then
                    Else
                        ' rowIndex starts at 0, so the first data row of the file is reported as
                        ' row 0.
                        sb.Append(String.Format(" 第{0}行导入时{1}失败; ", rowIndex, str))
                    End If
                    rowIndex += 1
                Next
                If sb.ToString.Length > 0 Then
                    ' Joins the helper's own error text with the per-row failures.
                    err = String.Format(" {0} {1} ", err, sb.ToString)
                End If
                Return err
            End Using
        Catch ex As Exception
            Return ex.StackTrace
        End Try
    End Function

    Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue
        ' A blank unit name makes the row invalid; the column name is compared case-insensitively.
        If colName.ToLower = "dwmc" Then
            If colValue.Length = 0 Then
                '单位名称不能为空
                isValide = False
            End If
        End If
    End Sub

    Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDwInfo) Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetListFromReader
        Dim result As List(Of ClassDwInfo) = ModuleSql.GetListFromDataReader(Of ClassDwInfo)(sqlConn, cmdTxt, tag)
        Return result
    End Function

    Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDwInfo Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassDwInfo)(sqlConn, cmdTxt, tag)
    End Function

    Function GetClassFromReader(r As IDataReader) As ClassDwInfo Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetClassFromReader
        ' Appends the method name to tag so reader errors can be told apart in the log.
        Return ModuleSql.GetClassFromDataReader(Of ClassDwInfo)(r, String.Format("{0} GetClassFromReader", tag))
    End Function


    Function Insert(sqlCon As Data.IDbConnection, ByVal t As ClassDwInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassDwInfo).Insert
        Try
            With t
                ' If DWDZ_SSXQDM holds text that is not a number, this conversion throws and
                ' Insert logs it and returns -1.
                Dim zxdsbm As Integer = .DWDZ_SSXQDM
                ' Forty placeholders {0}..{39} match the forty arguments in column order, so
                ' adding a column means changing both lists; every value is quoted, id is not
                ' inserted, and an empty guid gets a new GUID.
                Dim cmdText As String = String.Format("INSERT INTO wy_dwInfo
                                (ZAGLDWBM, GAGL_DWFL, DWMC, SJMC, DWLXDM, KYRQ, TYRQ01, JYFWZY, JYFWJY, SFYYYZZ, YYZZH, 
                LXDH, DWDZ_DZBM, DWDZ_SSXQDM, DWDZ_QHNXXDZ, FDDBR_GMSFHM, FDDBR_XM, FDDBR_LXDH, ZDDWBS, 
                DWGLJB, GXSJ, sqId, ZXSJ, ZXSJBZ, ZXYY, SJLY, creator, belongTo, tag,guid
,XQ_DZBM,  SSSJ, SSFXJ,SSPCS, SSZRQ,dwjc, SCSJ, SCBS,SQ_DZBM,SQ_DZMC)
                VALUES ('{0}','{1}','{2}',
                '{3}','{4}','{5}','{6}','{7}',
                '{8}','{9}','{10}','{11}',
                '{12}','{13}','{14}',
                '{15}','{16}','{17}','{18}',
                '{19}','{20}','{21}','{22}','{23}',
                '{24}','{25}','{26}','{27}','{28}','{29}'
                ,'{30}','{31}','{32}','{33}','{34}',
                '{35}','{36}','{37}','{38}','{39}')",
                               SqlEscape(.ZAGLDWBM), SqlEscape(.GAGL_DWFL), SqlEscape(.DWMC), SqlEscape(.SJMC), SqlEscape(.DWLXDM), SqlEscape(.KYRQ), SqlEscape(.TYRQ01), SqlEscape(.JYFWZY), SqlEscape(.JYFWJY), SqlEscape(.SFYYYZZ), SqlEscape(.YYZZH),
                               SqlEscape(.LXDH), SqlEscape(.DWDZ_DZBM), Trim(zxdsbm), SqlEscape(.DWDZ_QHNXXDZ),
                                SqlEscape(.FDDBR_GMSFHM), SqlEscape(.FDDBR_XM), SqlEscape(.FDDBR_LXDH), SqlEscape(.ZDDWBS),
                                SqlEscape(.DWGLJB), SqlEscape(.GXSJ), SqlEscape(.sqId), SqlEscape(.ZXSJ), SqlEscape(.ZXSJBZ), SqlEscape(.ZXYY), SqlEscape(.SJLY), SqlEscape(.creator), SqlEscape(.belongTo), SqlEscape(.tag), If(String.IsNullOrEmpty(.guid), Guid.NewGuid.ToString, SqlEscape(.guid)),
                    SqlEscape(.XQ_DZBM), SqlEscape(.SSSJ), SqlEscape(.SSFXJ), SqlEscape(.SSPCS), SqlEscape(.SSZRQ), SqlEscape(.dwjc), SqlEscape(.SCSJ), SqlEscape(.SCBS), SqlEscape(.SQ_DZBM), SqlEscape(.SQ_DZMC))
                ' Returns ModuleSql's affected-row count; the import checks it for > 0.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            Call CommonDll.ClassMyLog.WriteException(ex, String.Format("{0} Insert", tag))
        End Try
        Return -1
    End Function

    Function Update(sqlCon As IDbConnection, ByVal t As ClassDwInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassDwInfo).Update
        Try
            With t
                Dim zxdsbm As Integer = .DWDZ_SSXQDM
                ' SET takes thirty-nine quoted values and {39} is the unquoted id; guid is never
                ' changed by an update.
                Dim cmdText As String = String.Format("UPDATE  wy_dwInfo
SET ZAGLDWBM = '{0}' ,
GAGL_DWFL = '{1}' ,DWMC = '{2}' ,SJMC = '{3}' ,DWLXDM = '{4}' ,KYRQ = '{5}' ,
TYRQ01 = '{6}' ,JYFWZY = '{7}' ,JYFWJY = '{8}' ,SFYYYZZ = '{9}' ,YYZZH = '{10}' ,
LXDH = '{11}' ,DWDZ_DZBM = '{12}' ,DWDZ_SSXQDM = '{13}' ,DWDZ_QHNXXDZ = '{14}' ,FDDBR_GMSFHM = '{15}' ,
FDDBR_XM = '{16}' ,FDDBR_LXDH = '{17}' ,ZDDWBS = '{18}' ,DWGLJB = '{19}' ,GXSJ = '{20}' ,
sqId = '{21}' ,ZXSJ = '{22}' ,ZXSJBZ = '{23}' ,ZXYY = '{24}' ,SJLY = '{25}' ,
creator = '{26}' ,belongTo = '{27}' ,tag = '{28}'
, XQ_DZBM ='{29}',SSSJ ='{30}', SSFXJ ='{31}', SSPCS ='{32}', 
SSZRQ ='{33}',dwjc='{34}',SCSJ = '{35}' ,SCBS = '{36}',
SQ_DZBM = '{37}' ,SQ_DZMC = '{38}'
where id= {39}",
                               SqlEscape(.ZAGLDWBM), SqlEscape(.GAGL_DWFL), SqlEscape(.DWMC), SqlEscape(.SJMC), SqlEscape(.DWLXDM), SqlEscape(.KYRQ), SqlEscape(.TYRQ01), SqlEscape(.JYFWZY), SqlEscape(.JYFWJY), SqlEscape(.SFYYYZZ), SqlEscape(.YYZZH),
                               SqlEscape(.LXDH), SqlEscape(.DWDZ_DZBM), Trim(zxdsbm), SqlEscape(.DWDZ_QHNXXDZ),
                                SqlEscape(.FDDBR_GMSFHM), SqlEscape(.FDDBR_XM), SqlEscape(.FDDBR_LXDH), SqlEscape(.ZDDWBS),
                                SqlEscape(.DWGLJB), SqlEscape(.GXSJ), SqlEscape(.sqId), SqlEscape(.ZXSJ), SqlEscape(.ZXSJBZ), SqlEscape(.ZXYY), SqlEscape(.SJLY), SqlEscape(.creator), SqlEscape(.belongTo), SqlEscape(.tag),
                    SqlEscape(.XQ_DZBM), SqlEscape(.SSSJ), SqlEscape(.SSFXJ), SqlEscape(.SSPCS), SqlEscape(.SSZRQ), SqlEscape(.dwjc), SqlEscape(.SCSJ), SqlEscape(.SCBS), SqlEscape(.SQ_DZBM), SqlEscape(.SQ_DZMC), .id)

                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            Call CommonDll.ClassMyLog.WriteException(ex, String.Format("{0} Update", tag))
        End Try
        Return -1
    End Function

    Function GetListBy(sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassDwInfo)
        ' lastMinutes is added to the current time, so -30 selects rows whose gxsj is within the
        ' last 30 minutes; the date text uses the current culture's format.
        Dim cmdText As String = String.Format("SELECT distinct  * FROM      wy_dwInfo 
where gxsj>='{0}'", DateAdd(DateInterval.Minute, lastMinutes, Now))
        Return GetListFromReader(sqlConn, cmdText, "GetListBy")
    End Function

    Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassDwInfo)
        ' The base filter keeps only this creator's rows with SCBS='N', so rows marked by
        ' UpdateDelete are hidden.
        Dim cmdText As String = ModuleSql.GenerateQueryString(Of ClassDwInfo)("wy_dwInfo", qList, String.Format("{0}-GetListBy", tag), String.Format(" creator={0} and SCBS='N' ", centersn), 0)

        Return GetListFromReader(sqlcon, cmdText, tag)
    End Function

    Function GetWuYeList(sqlcon As IDbConnection) As List(Of ClassDwInfo)
        ' Excludes rows whose belongTo is -1.
        Dim cmdText As String = String.Format("select * from wy_dwInfo where belongTo<>-1")
        Return GetListFromReader(sqlcon, cmdText, tag)
    End Function

    Function Delete(sqlCon As IDbConnection, ByVal t As ClassDwInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassDwInfo).Delete
        Try
            With t
                ' Physical delete by id; the row cannot be restored, unlike UpdateDelete.
                Dim cmdText As String = String.Format("delete from wy_dwInfo where id={0}", t.id)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
            End With
        Catch ex As Exception
            Call CommonDll.ClassMyLog.WriteException(ex, String.Format("{0} Delete", tag))
        End Try
        Return -1
    End Function

    Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDwInfo).DeleteByFlag
        Try
            ' Also a physical delete, although the log label says DeleteByID.
            Dim cmdText As String = String.Format("delete from wy_dwInfo where id={0}", id)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            Call CommonDll.ClassMyLog.WriteException(ex, String.Format("{0} DeleteByID", tag))
        End Try
        Return -1
    End Function

    Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassDwInfo) Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetListByFlag
        ' Unlike GetListBy, this does not filter on SCBS, so rows marked deleted are included.
        Dim cmdText As String = String.Format("select * from wy_dwInfo where creator={0}", creator)
        Return GetListFromReader(sqlCon, cmdText, String.Format("{0} GetListByCreator", tag))
    End Function

    Function GetListByBelongTo(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassDwInfo)
        Dim cmdText As String = String.Format("select * from wy_dwInfo where belongTo={0}", belongTo)
        Return GetListFromReader(sqlCon, cmdText, String.Format("{0} GetListByBelongTo", tag))
    End Function

    Function GetListByBelongTo(sqlCon As IDbConnection, belongToList As List(Of Integer)) As List(Of ClassDwInfo)
        ' Returns early because an empty list would produce "in ()", which is not valid SQL.
        If belongToList.Count = 0 Then Return New List(Of ClassDwInfo)
        ' Integers are joined with commas, e.g. {3, 7} gives "belongTo in (3,7)".
        Dim cmdText As String = String.Format("select * from wy_dwInfo where belongTo in ({0})", String.Join(",", belongToList))
        Return GetListFromReader(sqlCon, cmdText, String.Format("{0} GetListByBelongTo", tag))
    End Function

    Function GetListByDWMC(sqlCon As IDbConnection, DWMC As String) As List(Of ClassDwInfo) Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetListByFlag
        ' Substring match; SqlEscape handles quotes, but % and _ in DWMC still act as LIKE
        ' wildcards.
        Dim cmdText As String = String.Format("select * from wy_dwInfo where DWMC like '%{0}%'", SqlEscape(DWMC))
        Return GetListFromReader(sqlCon, cmdText, String.Format("{0} GetListBySQName", tag))
    End Function

    Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassDwInfo Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetClassByFlag
        ' Always returns Nothing regardless of flag.
        Return Nothing
    End Function

    Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassDwInfo Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetClassByFlag
        Dim cmdText As String = String.Format("select  * from wy_dwInfo where id={0}", id)
        ' ImportFromExcel treats a Nothing result as no such row and inserts.
        Return GetClassFromReader(sqlCon, cmdText, String.Format("{0} GetClassByID", tag))
    End Function

    Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDwInfo Implements InterfaceSqlCommonNew(Of ClassDwInfo).GetLast
        ' TOP 1 with descending id picks the creator's row with the highest id.
        Dim cmdText As String = String.Format("select top 1 * from wy_dwInfo where creator={0} order by id desc", centersn)
        Return GetClassFromReader(sqlCon, cmdText, String.Format("{0} GetLast", tag))
    End Function

    Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
        ' Marks the row deleted and sets both scsj and gxsj to now, so the time-window GetListBy
        ' also returns the marked row.
        Dim sql As String = String.Format("update wy_dwInfo set scbs='Y',scsj='{0}',gxsj='{1}' where id={2}", Now, Now, id)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
    End Function
End Class
End Namespace
