Imports CommonDll
Imports System.Text


Namespace WuYe
    ''' <summary>
    ''' Data access for the wy_person table. It builds SQL text with String.Format or interpolation
    ''' and runs it through ModuleSql. It also fulfils the generic InterfaceSqlCommonNew contract
    ''' and moves rows to and from Excel through one shared ClassExcelHelper.
    ''' </summary>
    Public Class ClassWyPersonManager
        Implements InterfaceSqlCommonNew(Of ClassWyPerson)
        ''' <summary>
        ''' Used as the prefix of every log label, so exceptions can be traced to this class.
        ''' </summary>
        Private tag As String = "ClassWyPersonManager"
        Private WithEvents excelHelper As New ClassExcelHelper
        ''' <summary>
        ''' Export and import both use this column list, so it fixes the spreadsheet layout in both
        ''' directions. Changing it changes the exported columns and what an imported sheet must
        ''' contain.
        ''' </summary>
        Private excelCols() As String = {"id", "ywlsh", "rkbm", "dzbm", "dzmc", "syrkgllbdm", "gmsfhm", "xm",
"xbdm", "mzdm", "csrq", "rhflbz", "lxdh", "djr_xm", "djsj", "gxsj",
"sfysljzz", "zxsj", "zxsjbz", "zxyy", "xq_dzbm", "sjly", "sq_dzbm", "sq_dzmc", "sssj", "ssfxj", "sspcs", "sszrq", "scbs"}

        ''' <summary>
        ''' Trims the value and doubles each single quote so it can sit inside a '...' SQL literal.
        ''' For example, " O'Neil " becomes "O''Neil".
        ''' </summary>
        Private Shared Function SqlText(value As String) As String
            Return Trim(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Opens its own connection and exports the centre's rows through the helper, returning
        ''' whatever the helper returns. If an exception occurs, err receives the stack trace and
        ''' the method returns an empty string.
        ''' </summary>
        Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String,
             dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String

            Try
                Using sqlConn = ModuleSql.GetIDbConntion(dbStr)
                    sqlConn.Open()

                    ' An empty query list leaves only the base filter in GetListBy: rows created
                    ' by centersn and not soft-deleted (SCBS='N').
                    Dim List = GetListBy(sqlConn, New List(Of ClassQuery), centersn)
                    Return excelHelper.ExportToExcel(Of ClassWyPerson)(pageHeader, dirSaveTo, fileName, excelCols, List, err)

                End Using

            Catch ex As Exception
                err = ex.StackTrace

            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Returns error text for the whole import. This is the helper's own message plus one note
        ''' per row that failed.
        ''' </summary>
        Public Function ImportFromExcel(Of T)(dbStr As String, sr As System.IO.MemoryStream, centersn As Integer) As String

            Try
                Using sqlConn = ModuleSql.GetIDbConntion(dbStr)
                    sqlConn.Open()

                    Dim err As String = ""

                    Dim List = excelHelper.ImportFromExcel(Of ClassWyPerson)(sr, excelCols, err)
                    ' A Nothing list means the sheet could not be read, so the helper's message is
                    ' returned and nothing is written.
                    If List Is Nothing Then
                        Return err
                    End If
                    ' Every row is stamped as created by the importing centre before any write.
                    For Each item In List
                        item.creator = centersn
                        item.createDate = Now
                    Next
                    Dim rowIndex = 0
                    Dim sb As New StringBuilder
                    For Each item In List
                        ' Rows are matched by the id read from the sheet. An unknown id is
                        ' inserted. A known id is updated only when the same centre created it. A
                        ' known id owned by another centre keeps result at -1 and an empty
                        ' errType, so it is reported as a failure with no operation named.
                        Dim oldItem = GetClassByID(sqlConn, item.id)
                        Dim result = -1
                        Dim errType As String = ""
                        If oldItem Is Nothing Then
                            result = Insert(sqlConn, item)
                            errType = "插入"
                        Else
                            If oldItem.creator = centersn Then
                                item.createDate = oldItem.createDate
                                result = Update(sqlConn, item)
                                errType = "更新"
                            End If
                        End If

                        ' Only a positive affected-row count counts as success. A count of 0, or
                        ' -1 from a caught exception, is reported. The row number is zero-based,
                        ' so the first data row appears as 第0行.
                        If result > 0 Then
                        Else
                            sb.Append($" 第{rowIndex}行导入时{errType}失败; ")
                        End If
                        rowIndex += 1
                    Next
                    If sb.ToString.Length > 0 Then
                        err = $"{err} {sb.ToString}"
                    End If


                    Return err


                End Using

            Catch ex As Exception
                ' Any exception, including one while opening the connection, is returned as its
                ' stack trace rather than its message.
                Return ex.StackTrace
            End Try

        End Function
        Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassWyPerson) Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetListFromReader
            Return ModuleSql.GetListFromDataReader(Of ClassWyPerson)(sqlConn, cmdTxt, tag)
        End Function

        Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassWyPerson Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetClassFromReader
            Return ModuleSql.GetClassFromDataReader(Of ClassWyPerson)(sqlConn, cmdTxt, tag)
        End Function

        Public Function GetClassFromReader(r As IDataReader) As ClassWyPerson Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetClassFromReader
            Return ModuleSql.GetClassFromDataReader(Of ClassWyPerson)(r, $"{tag} GetClassFromReader")
        End Function
        Public Function Insert(sqlCon As IDbConnection, t As ClassWyPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassWyPerson).Insert
            Try
                ' The 36 placeholders must stay in the same order as the 36 format arguments
                ' below. Every value, numbers included, is quoted. YWLSH and RKBM each get a fresh
                ' GUID, ignoring the item's values, and createDate is always the current time.
                Dim sql = "INSERT INTO wy_person
                (YWLSH, RKBM, DZBM, DZMC, SYRKGLLBDM, GMSFHM, XM, XBDM, MZDM, CSRQ, RHFLBZ, LXDH, DJR_XM, 
                DJSJ, GXSJ, sqId, SFYSLJZZ, ZXSJ, ZXSJBZ, ZXYY, XQ_DZBM, SJLY,creator,createDate
, SSSJ, SSFXJ,SSPCS, SSZRQ,tag, SCSJ, SCBS,SQ_DZBM,SQ_DZMC,pic,HJD_DZBM,HJD) 
VALUES ('{0}','{1}','{2}','{3}',
'{4}','{5}','{6}','{7}','{8}',
'{9}','{10}','{11}','{12}','{13}',
'{14}','{15}','{16}','{17}','{18}',
'{19}','{20}','{21}','{22}','{23}' ,
'{24}','{25}','{26}','{27}','{28}','{29}',
'{30}','{31}','{32}','{33}','{34}','{35}')"
                Dim item = t
                ' Dates and sqId go through Trim, which turns them into strings using default
                ' conversion; they are not escaped with SqlText.
                Dim sqlStr = String.Format(sql,
                                           Guid.NewGuid.ToString,
                                           Guid.NewGuid.ToString, SqlText(item.DZBM),
                                     SqlText(item.DZMC), SqlText(item.SYRKGLLBDM),
                                     SqlText(item.GMSFHM), SqlText(item.XM), SqlText(item.XBDM),
                                     SqlText(item.MZDM), SqlText(item.CSRQ), SqlText(item.RHFLBZ),
                                     SqlText(item.LXDH), SqlText(item.DJR_XM), Trim(item.DJSJ),
                                     Trim(item.GXSJ), Trim(item.sqId), SqlText(item.SFYSLJZZ),
                                     Trim(item.ZXSJ), SqlText(item.ZXSJBZ), SqlText(item.ZXYY),
                                     SqlText(item.XQ_DZBM), SqlText(item.SJLY), item.creator,
                                     Now, SqlText(item.SSSJ), SqlText(item.SSFXJ), SqlText(item.SSPCS), SqlText(item.SSZRQ), SqlText(item.tag), Trim(item.SCSJ), SqlText(item.SCBS), SqlText(item.SQ_DZBM), SqlText(item.SQ_DZMC), SqlText(item.pic), SqlText(item.HJD_DZBM), SqlText(item.HJD))
                ' Returns the affected-row count. Any exception is logged under the class tag and
                ' turned into -1.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Insert")
                Return -1
            End Try

        End Function


        Public Function Update(sqlCon As IDbConnection, t As ClassWyPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassWyPerson).Update
            Try
                ' Rewrites every listed column of the row whose id matches; id is the only
                ' unquoted value. RKBM is not in the SET list, so it keeps its inserted GUID, and
                ' createDate is overwritten with the current time.
                Dim sql = "UPDATE  wy_person
SET YWLSH = '{0}' ,DZBM = '{1}' ,DZMC = '{2}' ,SYRKGLLBDM = '{3}' ,
GMSFHM = '{4}' ,XM = '{5}' ,XBDM = '{6}' ,MZDM = '{7}' ,CSRQ = '{8}' ,
RHFLBZ = '{9}' ,LXDH = '{10}' ,DJR_XM = '{11}' ,DJSJ = '{12}' ,GXSJ = '{13}' ,
sqId = '{14}' ,SFYSLJZZ = '{15}' ,ZXSJ = '{16}' ,ZXSJBZ = '{17}' ,ZXYY = '{18}' ,
XQ_DZBM = '{19}' ,SJLY = '{20}',creator='{21}',createDate='{22}' 
, SSSJ ='{23}', SSFXJ ='{24}', SSPCS ='{25}', SSZRQ ='{26}',
tag='{27}',SCSJ = '{28}' ,SCBS = '{29}' ,SQ_DZBM = '{30}' 
,SQ_DZMC = '{31}',pic='{32}',HJD_DZBM = '{33}',HJD='{34}'
where id= {35}"
                Dim item = t
                Dim sqlStr = String.Format(sql, SqlText(item.YWLSH), SqlText(item.DZBM), SqlText(item.DZMC),
                                     SqlText(item.SYRKGLLBDM), SqlText(item.GMSFHM),
                                     SqlText(item.XM), SqlText(item.XBDM), SqlText(item.MZDM),
                                     SqlText(item.CSRQ), SqlText(item.RHFLBZ), SqlText(item.LXDH),
                                     SqlText(item.DJR_XM), Trim(item.DJSJ), Trim(item.GXSJ),
                                     Trim(item.sqId), SqlText(item.SFYSLJZZ), Trim(item.ZXSJ),
                                     SqlText(item.ZXSJBZ), SqlText(item.ZXYY), SqlText(item.XQ_DZBM),
                                     SqlText(item.SJLY), item.creator, Now,
                                     SqlText(item.SSSJ), SqlText(item.SSFXJ), SqlText(item.SSPCS), SqlText(item.SSZRQ), SqlText(item.tag), Trim(item.SCSJ), SqlText(item.SCBS), SqlText(item.SQ_DZBM), SqlText(item.SQ_DZMC), SqlText(item.pic), SqlText(item.HJD_DZBM), SqlText(item.HJD), item.id)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Update")
                Return -1
            End Try

        End Function


        ''' <summary>
        ''' The cutoff is Now plus lastMinutes, so a negative value looks back. For example, -30 at
        ''' 10:00 returns rows with gxsj at or after 09:30. There is no creator or SCBS filter, so
        ''' soft-deleted rows changed recently are included.
        ''' </summary>
        Public Function GetListBy(sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassWyPerson)
            Dim sqlStr = $"SELECT distinct  wy_person.* FROM      wy_person 
where wy_person.gxsj>='{DateAdd(DateInterval.Minute, lastMinutes, Now)}'"
            Return GetListFromReader(sqlConn, sqlStr, "GetListBy")

        End Function

        ''' <summary>
        ''' The query list is combined with a fixed filter: the caller's centre and SCBS='N'.
        ''' </summary>
        Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassWyPerson)
            '限定条件
            Dim sqlStr = ModuleSql.GenerateQueryString(Of ClassWyPerson)("wy_Person", qList, $"{tag}-GetListBy",
                                               $" creator={centersn} and SCBS='N' ", 0)
            Return GetListFromReader(sqlcon, sqlStr, tag)
        End Function
        ''' <summary>
        ''' Physically removes the row. Only t.id is used; the rest of the object is ignored.
        ''' </summary>
        Public Function Delete(sqlCon As IDbConnection, t As ClassWyPerson) As Integer Implements InterfaceSqlCommonNew(Of ClassWyPerson).Delete
            Try
                Dim item = t
                Dim sqlstr = $"delete from wy_Person where id={t.id}"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Delete")
                Return -1
            End Try
        End Function
        ''' <summary>
        ''' Despite its name, this also removes the row outright instead of setting SCBS.
        ''' </summary>
        Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyPerson).DeleteByFlag
            Try
                Dim sqlstr = $"delete from wy_Person where id={id}"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} DeleteByID")
                Return -1
            End Try
        End Function
        ''' <summary>
        ''' Returns every row of the creator, including soft-deleted ones.
        ''' </summary>
        Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWyPerson) Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetListByFlag
            Dim sqlStr = $"select * from wy_Person where creator={creator}"
            Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetListByCreator")
        End Function
        ''' <summary>
        ''' Substring match: "1234" returns every person whose ID number contains 1234.
        ''' </summary>
        Public Function GetListByGMSFHM(sqlCon As IDbConnection, GMSFHM As String) As List(Of ClassWyPerson)
            Dim sqlStr = $"select * from wy_Person where GMSFHM like '%{SqlText(GMSFHM)}%'"
            Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetListByGMSFHM")
        End Function

        ''' <summary>
        ''' Serves the string overload of the interface's GetListByFlag by searching on ID number.
        ''' </summary>
        Private Function GetListByFlag1(sqlCon As IDbConnection, GMSFHM As String) As List(Of ClassWyPerson) Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetListByFlag
            Return GetListByGMSFHM(sqlCon, GMSFHM)
        End Function

        ''' <summary>
        ''' The parameter hides the field, so Me.tag is needed for the log label.
        ''' </summary>
        Public Function GetClassByFlag(sqlCon As IDbConnection, tag As String) As ClassWyPerson Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetClassByFlag

            Dim sqlStr = $"select  * from wy_Person where tag='{SqlText(tag)}'"
            Return GetClassFromReader(sqlCon, sqlStr, $"{Me.tag} GetClassByTag")
        End Function
        Public Function GetClassByCardId(sqlCon As IDbConnection, cardId As String) As ClassWyPerson
            Dim sqlStr = $"select  * from wy_Person where gmsfhm='{SqlText(cardId)}'"
            Return GetClassFromReader(sqlCon, sqlStr, $"{tag} GetClassByCardId")
        End Function
        Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyPerson
            Dim sqlStr = $"select  * from wy_Person where id={id}"
            Return GetClassFromReader(sqlCon, sqlStr, $"{tag} GetClassByID")
        End Function
        ''' <summary>
        ''' Serves the integer overload of the interface's GetClassByFlag as a lookup by id.
        ''' </summary>
        Private Function GetClassByFlag1(sqlCon As IDbConnection, id As Integer) As ClassWyPerson Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetClassByFlag
            Return GetClassByID(sqlCon, id)
        End Function
        ''' <summary>
        ''' The ids are joined with commas, so {3, 7} gives "id in (3,7)". The list needs at least
        ''' one id, because an empty list produces "in ()".
        ''' </summary>
        Public Function GetListByIDList(sqlCon As IDbConnection, idList As List(Of Integer)) As List(Of ClassWyPerson)
            Dim sqlStr = $"select  * from wy_Person where id in ({String.Join(",", idList)})"
            Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetClassByID")
        End Function
        ''' <summary>
        ''' Picks the row with the highest id among the centre's rows, soft-deleted ones included.
        ''' </summary>
        Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyPerson Implements InterfaceSqlCommonNew(Of ClassWyPerson).GetLast
            Dim sqlStr = $"select top 1 * from wy_Person where creator={centersn} order by id desc"
            Return GetClassFromReader(sqlCon, sqlStr, $"{tag} GetLast")
        End Function

        ''' <summary>
        ''' Soft delete: sets SCBS to 'Y' and stamps the deletion and update times with the current
        ''' time. The row then drops out of the filtered GetListBy, and the minutes-based GetListBy
        ''' still returns it as recently changed.
        ''' </summary>
        Public Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
            Dim sqlstr = $"update wy_Person set scbs='Y',scsj='{Now}',gxsj='{Now}' where id={id}"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)


        End Function
    End Class
End Namespace
