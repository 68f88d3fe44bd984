Imports System.Data.SqlClient
Imports CommonDll
Imports System.IO
Imports Newtonsoft.Json

Namespace WuYe
    Public Class ClasswyHouseManager
        Implements InterfaceSqlCommonNew(Of ClassWyHouse)

        ''' <summary>
        ''' Prefix for the log labels passed to ClassMyLog and the reader helpers. The
        ''' GetListFromReader parameter of the same name hides it inside that method.
        ''' </summary>
        Private tag As String = "ClasswyHouseManager" '日志说明

        ''' <summary>
        ''' Declared WithEvents so that excelHelper_ImportExelNeedColValue receives the helper's
        ''' ImportExelNeedColValue event while rows are being imported.
        ''' </summary>
        Private WithEvents excelHelper As New ClassExcelHelper
        '导入到数据库时需要处理的行的列名字,主要是for循环中判断调用哪个函数插入/更新语句
        Private excelCols() As String = {"id", "ywlsh", "dzbm", "dzmc", "syxs",
                                         "fwytdm", "fwlbdm", "fwcqxzzldm", "fwmj_mjpfm", "fz_gmsfhm",
                                         "fz_xm", "fz_lxdh", "fwssdw_dwmc", "djr_xm", "djsj",
                                         "gxsj", "zxsj", "zxsjbz", "zxyy", "sjly",
                                         "sq_dzbm", "sq_dzmc", "sssj", "ssfxj", "sspcs", "sszrq", "scbs"}

        ''' <summary>
        ''' Reads the houses with creator equal to centersn and SCBS = 'N', with no extra query
        ''' filters, and hands them to the helper using the same excelCols as the import. It returns
        ''' the helper's result; on an exception it returns "" and err holds the stack trace.
        ''' </summary>
        Public Function ExportToExcel(Of T)(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String,
                                fileName As String, centersn As Integer, ByRef err As String) As String
            Try
                '创建excel
                Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                    sqlConn.Open()
                    ' An empty ClassQuery list means only the fixed creator and SCBS condition
                    ' built in GetListBy applies.
                    Dim l As List(Of ClassWyHouse) = GetListBy(sqlConn, New List(Of ClassQuery), centersn)
                    Return excelHelper.ExportToExcel(Of ClassWyHouse)(pageHeader, dirSaveTo, fileName, excelCols, l, err)
                End Using
            Catch ex As Exception
                ' The stack trace, not the message, is what the caller sees in err.
                err = ex.StackTrace
            End Try
            Return ""
        End Function


        ''' <summary>
        ''' 导入excel文件中的数据到数据库,不存在的记录插入，本人创建的记录更新
        ''' </summary>
        ''' <param name="dbStr"></param>
        ''' <param name="sr">流</param>
        ''' <returns></returns>
        Public Function ImportFromExcel(Of T)(ByVal dbStr As String, ByVal sr As MemoryStream, centersn As Integer) As String
            Try
                Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                    sqlConn.Open()
                    Dim err As String = ""
                    ' Nothing from the helper means the import could not proceed, so the helper's
                    ' err is returned as is. A non-empty list may still carry warnings in err,
                    ' which are kept and prefixed to the row report below.
                    Dim l As List(Of ClassWyHouse) = excelHelper.ImportFromExcel(Of ClassWyHouse)(sr, excelCols, err)
                    If l Is Nothing Then
                        Return err
                    End If

                    '设置属性
                    For Each a As ClassWyHouse In l
                        ' Every imported row is stamped with the importing centersn and the
                        ' current time before any lookup. On the update path, createDate is
                        ' swapped back to the stored value.
                        a.creator = centersn
                        a.createDate = Now
                    Next

                    Dim sb As New Text.StringBuilder
                    Dim iRow As Integer = 0

                    For Each house As ClassWyHouse In l
                        ' Matching is by id alone. A row whose id is not in Wy_House is inserted,
                        ' and Insert does not write id.
                        Dim cc As ClassWyHouse = GetClassByID(sqlConn, house.id)
                        ' Starts at -1 so a row that is neither inserted nor updated is reported
                        ' as a failure.
                        Dim i As Integer = -1
                        Dim reason As String = ""
                        If cc Is Nothing Then
                            i = Insert(sqlConn, house)
                            reason = "插入"
                        Else
                            ' Only records created by the same centersn are overwritten. For a
                            ' record owned by someone else, i stays -1 and reason stays "". For
                            ' example, row 3 then yields " 第3行导入时失败; ".
                            If cc.creator = centersn Then
                                ' Keeps the original creation time so an update does not reset it
                                ' to the import time.
                                house.createDate = cc.createDate
                                i = Update(sqlConn, house)
                                reason = "更新"
                            End If
                        End If
                        ' Zero or a negative result from Insert or Update, including the -1 they
                        ' return after a logged exception, counts as a failed row.
                        If i <= 0 Then
                            sb.Append(String.Format(" 第{0}行导入时{1}失败; ", iRow, reason))
                        End If
                        ' iRow counts entries in the imported list from 0, so it is the list
                        ' position, not the spreadsheet row number.
                        iRow += 1
                    Next
                    If sb.ToString.Length > 0 Then
                        err = String.Format("{0} {1}", err, sb.ToString)
                    End If
                    Return err
                End Using
            Catch ex As Exception
                ' Unlike ExportToExcel, the stack trace is the return value itself.
                Return ex.StackTrace
            End Try
        End Function
        ''' <summary>
        ''' 导入表格时对于需要的列的数据，是否有效和更改。
        ''' 插入空格，去逗号等，在导入时调用，如果不改返回的colValue=""或不设置，表示按原值返回
        ''' </summary>
        ''' <param name="colName">列名</param>
        ''' <param name="colValue">原值，如果函数改变返回新的值</param>
        ''' <param name="isValide">True为导入这一列否则，不导入</param>
        Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue
            ' Only the dzmc column is checked. An empty dzmc sets isValide to False, and every
            ' other column leaves isValide and colValue as the helper passed them.
            If colName.ToLower = "dzmc" Then
                '需要写入数据库的列的数据不能为空
                If colValue.Length = 0 Then
                    isValide = False
                    Exit Sub
                End If
            End If
        End Sub

        Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassWyHouse) Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetListFromReader
            Dim l As List(Of ClassWyHouse) = GetListFromDataReader(Of ClassWyHouse)(sqlConn, cmdTxt, tag)
            Return l
        End Function
        Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassWyHouse Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetClassFromReader
            Return GetClassFromDataReader(Of ClassWyHouse)(sqlConn, cmdTxt, tag)
        End Function
        Public Function GetClassFromReader(r As IDataReader) As ClassWyHouse Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetClassFromReader
            Return GetClassFromDataReader(Of ClassWyHouse)(r, $"{tag} GetClassFromReader")
        End Function
        '文本值去空格并转义单引号
        Private Shared Function SqlText(value As String) As String
            ' Trims, then doubles each single quote so the value fits inside a quoted SQL literal.
            ' For example, " O'Neil " becomes "O''Neil". VB's Trim turns Nothing into "".
            Return Trim(value).Replace("'", "''")
        End Function
        '插入、更新、删除记录
        Public Function Insert(sqlCon As IDbConnection, t As ClassWyHouse) As Integer Implements InterfaceSqlCommonNew(Of ClassWyHouse).Insert
            Try
                With t
                    ' YWLSH gets a newly generated GUID string on every insert rather than the
                    ' object's own YWLSH value. Non-string fields such as creator and createDate
                    ' are converted to text by SqlText's String parameter, so dates are written in
                    ' the current culture's format.
                    Dim cmdText As String = String.Format("INSERT INTO Wy_House
                ( YWLSH, DZBM, DZMC, SYXS, FWYTDM, FWLBDM, FWCQXZZLDM, FWMJ_MJPFM, FZ_GMSFHM, FZ_XM, 
                FZ_LXDH, FWSSDW_DWMC, DJR_XM, DJSJ, GXSJ, sqId, ZXSJ, ZXSJBZ, ZXYY, SJLY, creator, createDate
,XQ_DZBM,  SSSJ, SSFXJ,SSPCS, SSZRQ,RKBM,members,tag, SCSJ, SCBS,SQ_DZBM,SQ_DZMC) 
VALUES ('{0}','{1}','{2}','{3}',
'{4}','{5}','{6}','{7}','{8}',
'{9}','{10}','{11}','{12}','{13}',
'{14}','{15}','{16}','{17}','{18}',
'{19}','{20}','{21}'
,'{22}','{23}','{24}','{25}','{26}',
'{27}','{28}','{29}','{30}','{31}','{32}','{33}')",
 System.Guid.NewGuid.ToString, SqlText(.DZBM), SqlText(.DZMC), SqlText(.SYXS), SqlText(.FWYTDM),
                            SqlText(.FWLBDM), SqlText(.FWCQXZZLDM), SqlText(.FWMJ_MJPFM), SqlText(.FZ_GMSFHM), SqlText(.FZ_XM),
                            SqlText(.FZ_LXDH), SqlText(.FWSSDW_DWMC), SqlText(.DJR_XM), SqlText(.DJSJ), SqlText(.GXSJ),
                            SqlText(.sqId), SqlText(.ZXSJ), SqlText(.ZXSJBZ), SqlText(.ZXYY), SqlText(.SJLY),
                            SqlText(.creator), SqlText(.createDate),
                            SqlText(.XQ_DZBM), SqlText(.SSSJ), SqlText(.SSFXJ), SqlText(.SSPCS), SqlText(.SSZRQ),
SqlText(.RKBM), SqlText(.members), SqlText(.tag), SqlText(.SCSJ), SqlText(.SCBS), SqlText(.SQ_DZBM), SqlText(.SQ_DZMC))
                    ' Returns whatever SqlExecuteNonQuery reports; ImportFromExcel treats a value
                    ' of 0 or less as failure.
                    Return SqlExecuteNonQuery(sqlCon, cmdText)
                End With
            Catch ex As Exception
                ' After logging, control falls through to return -1.
                ClassMyLog.WriteException(ex, $"{tag} Insert")
            End Try
            Return -1
        End Function
        Public Function Update(sqlCon As IDbConnection, t As ClassWyHouse) As Integer Implements InterfaceSqlCommonNew(Of ClassWyHouse).Update
            Try
                With t
                    ' Overwrites all 33 data columns of the row matching id, including creator,
                    ' createDate and SCBS. YWLSH is left as it was. The id is placed unquoted
                    ' because it is an Integer.
                    Dim cmdText As String = String.Format("UPDATE  Wy_House
SET DZBM = '{0}' ,DZMC = '{1}' ,SYXS = '{2}' ,FWYTDM = '{3}' ,
FWLBDM = '{4}' ,FWCQXZZLDM = '{5}' ,FWMJ_MJPFM = '{6}' ,FZ_GMSFHM = '{7}' ,FZ_XM = '{8}' ,
FZ_LXDH = '{9}' ,FWSSDW_DWMC = '{10}' ,DJR_XM = '{11}' ,DJSJ = '{12}' ,GXSJ = '{13}' ,
sqId = '{14}' ,ZXSJ = '{15}' ,ZXSJBZ = '{16}' ,ZXYY = '{17}' ,SJLY = '{18}' ,
creator = '{19}' ,createDate = '{20}'
, XQ_DZBM ='{21}',SSSJ ='{22}', SSFXJ ='{23}', SSPCS ='{24}',
SSZRQ ='{25}',RKBM='{26}',members='{27}',tag='{28}',SCSJ = '{29}' ,
SCBS = '{30}',SQ_DZBM = '{31}' ,SQ_DZMC = '{32}' where id= {33}",
                            SqlText(.DZBM), SqlText(.DZMC), SqlText(.SYXS), SqlText(.FWYTDM),
                            SqlText(.FWLBDM), SqlText(.FWCQXZZLDM), SqlText(.FWMJ_MJPFM), SqlText(.FZ_GMSFHM), SqlText(.FZ_XM),
                            SqlText(.FZ_LXDH), SqlText(.FWSSDW_DWMC), SqlText(.DJR_XM), SqlText(.DJSJ), SqlText(.GXSJ),
                            SqlText(.sqId), SqlText(.ZXSJ), SqlText(.ZXSJBZ), SqlText(.ZXYY), SqlText(.SJLY),
                            SqlText(.creator), SqlText(.createDate),
SqlText(.XQ_DZBM), SqlText(.SSSJ), SqlText(.SSFXJ), SqlText(.SSPCS), SqlText(.SSZRQ),
SqlText(.RKBM), SqlText(.members), SqlText(.tag),
 SqlText(.SCSJ), SqlText(.SCBS), SqlText(.SQ_DZBM), SqlText(.SQ_DZMC), .id)
                    Return SqlExecuteNonQuery(sqlCon, cmdText)
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Update")
            End Try
            Return -1
        End Function
        Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassWyHouse)
            ' The extra condition limits results to the given creator and to rows whose SCBS is
            ' 'N', which excludes rows UpdateDelete has flagged with 'Y'. The final 0 argument is
            ' passed through to GenerateQueryString.
            Dim cmdText As String = GenerateQueryString(Of ClassWyHouse)($"Wy_House", qList, $"{tag}-GetListBy", $" creator={centersn}  and SCBS='N' ", 0)
            Return GetListFromReader(sqlcon, cmdText, tag)
        End Function

        Public Function GetListBy(sqlConn As IDbConnection, lastMinute As Integer) As List(Of ClassWyHouse)
            ' DateAdd adds lastMinute minutes to Now, so the caller passes a negative value to
            ' look back. At 10:00 with -30, the query keeps rows whose gxsj is at or after 09:30.
            ' The cutoff is written in the culture's default date format, and soft-deleted rows
            ' are included.
            Dim cmdText As String = String.Format("SELECT distinct  * FROM      Wy_House 
where gxsj>='{0}'", DateAdd(DateInterval.Minute, lastMinute, Now))
            Return GetListFromReader(sqlConn, cmdText, "GetListBy")
        End Function
        '删除记录
        Public Function Delete(sqlCon As IDbConnection, t As ClassWyHouse) As Integer Implements InterfaceSqlCommonNew(Of ClassWyHouse).Delete
            Try
                With t
                    ' Physically removes the row. UpdateDelete is the variant that only flags it.
                    Dim cmdText As String = String.Format("delete from Wy_House where id={0}", t.id)
                    Return SqlExecuteNonQuery(sqlCon, cmdText)
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Delete")
            End Try
            Return -1
        End Function
        '删除记录
        Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyHouse).DeleteByFlag
            Try
                ' Despite the interface name, this also deletes the row by id outright, and it
                ' logs under "DeleteByID".
                Dim cmdText As String = String.Format("delete from Wy_House where id={0}", id)
                Return SqlExecuteNonQuery(sqlCon, cmdText)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} DeleteByID")
            End Try
            Return -1
        End Function
        Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWyHouse) Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetListByFlag
            ' Returns every row of the creator, including rows flagged deleted, unlike GetListBy.
            Dim cmdText As String = String.Format("select * from Wy_House where creator={0}", creator)
            Return GetListFromReader(sqlCon, cmdText, $"{tag} GetListByCreator")
        End Function
        Public Function GetListByFZ_GMSFHM(sqlCon As IDbConnection, FZ_GMSFHM As String) As List(Of ClassWyHouse)
            ' Substring match, so an empty FZ_GMSFHM matches every row whose FZ_GMSFHM is not
            ' NULL. A % or _ in the input also acts as a LIKE wildcard.
            Dim cmdText As String = String.Format("select * from Wy_House where FZ_GMSFHM like '%{0}%'", SqlText(FZ_GMSFHM))
            Return GetListFromReader(sqlCon, cmdText, $"{tag} GetListBySQName")
        End Function

        ''' <summary>
        ''' The string overload of GetListByFlag searches by FZ_GMSFHM, while the Integer overload
        ''' above searches by creator.
        ''' </summary>
        Private Function InterfaceSqlCommonNew_GetListByFlag(sqlCon As IDbConnection, FZ_GMSFHM As String) As List(Of ClassWyHouse) Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetListByFlag
            Return GetListByFZ_GMSFHM(sqlCon, FZ_GMSFHM)
        End Function

        ''' <summary>
        ''' The string overload returns Nothing for any flag. Id lookups reach GetClassByID through
        ''' the Integer overload below.
        ''' </summary>
        Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassWyHouse Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetClassByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' ImportFromExcel calls this once per imported row to choose between Insert and Update.
        ''' </summary>
        Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyHouse
            Dim cmdText As String = String.Format("select  * from Wy_House where id={0}", id)
            Return GetClassFromReader(sqlCon, cmdText, $"{tag} GetClassByID")
        End Function

        Private Function InterfaceSqlCommonNew_GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassWyHouse Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetClassByFlag
            Return GetClassByID(sqlCon, id)
        End Function
        Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyHouse Implements InterfaceSqlCommonNew(Of ClassWyHouse).GetLast
            ' Picks the row with the highest id for that creator, with no filter on SCBS.
            Dim cmdText As String = String.Format("select top 1 * from Wy_House where creator={0} order by id desc", centersn)
            Return GetClassFromReader(sqlCon, cmdText, $"{tag} GetLast")
        End Function
        Public Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
            ' Soft delete: the row is marked 'Y' so GetListBy skips it. Because gxsj is also set,
            ' the change shows up in GetListBy(sqlConn, lastMinute) windows. scsj and gxsj each
            ' take their own Now evaluation.
            Dim cmdText As String = $"update Wy_House set scbs='Y',scsj='{Now}',gxsj='{Now}' where id={id}"
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        End Function
    End Class
End Namespace
