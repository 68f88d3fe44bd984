Imports CommonDll
Imports System.IO

Namespace WuYe
    ''' <summary>
    ''' Reads and writes address rows in table wy_addr and moves them to and from Excel through
    ''' excelHelper. Every row is tied to a creator number (centersn) for filtering and ownership
    ''' checks.
    ''' </summary>
    Public Class ClassWy_AddrManager
        Implements InterfaceSqlCommonNew(Of ClassWy_addr)

        ''' <summary>
        ''' Prefix for log messages and reader tags, so logged errors name this class plus the
        ''' method, e.g. "ClassWy_AddrManager Insert".
        ''' </summary>
        Private tag As String = "ClassWy_AddrManager"


        ''' <summary>
        ''' Declared WithEvents so that excelHelper_ImportExelNeedColValue receives the helper's
        ''' ImportExelNeedColValue event while rows are being read from a workbook.
        ''' </summary>
        Private WithEvents excelHelper As New ClassExcelHelper

        ''' <summary>
        ''' Sheet column names, in order, shared by export and both imports, so one list defines the
        ''' layout for both directions. LOCATION_RESOURCE, SJLY, JZWFWSX and SYZTDM are in this list
        ''' but are not among the columns that Insert and Update write.
        ''' </summary>
        Private excelCols() As String = {"NODE_TYPE", "NODE_CODE", "NODE_NAME", "UP_NODE_CODE", "SSJZW_DZBM", "LOCATION_RESOURCE", "ORDER_CODE", "JWQ", "ZBX", "ZBY", "QRBZ", "SSSJ", "SSFJ", "SSPCS", "JCWDM", "DZYSLXDM", "DJSJ", "SSZRQ", "SSXQDM", "DZMC", "GXSJ", "SSSQJCWH_DZBM", "SJLY", "JZWFWSX", "SYZTDM", "SSJLXXQ_DZBM", "SSJLXXQMC", "TREE_ORDER", "QHNXXDZ", "IN_TIME", "BMJC", "YWMLPH", "LXZQYDM", "SSSQJWWG_DZBM", "DJR_ZH", "MLPHQZ", "MLPH", "MLPHHZ", "MLPH_FHHZ", "GLFWSL", "GLDWSL", "GLRYSL"}

        ''' <summary>
        ''' 导出Excel
        ''' </summary>
        Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String

            Try
                ' Opens a connection for this one export and disposes of it when the Using block
                ' ends, whether the export returns or throws.
                Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                    sqlCon.Open()

                    ' Passes an empty condition list, so the only filter is creator = centersn,
                    ' and passes 100 as the row count to GetListBy.
                    Dim sqList = Me.GetListBy(sqlCon, New List(Of ClassQuery), centersn, 100)

                    ' Returns the helper's result directly. On failure the helper is expected to
                    ' fill err through the ByRef parameter.
                    Return excelHelper.ExportToExcel(Of ClassWy_addr)(pageHeader, dirSaveTo, fileName, excelCols, sqList, err)
                End Using

            Catch ex As Exception
                ' On an exception, err gets the stack trace and the method falls through to return
                ' an empty string. Callers must therefore check err, not only the return value.
                err = ex.StackTrace
            End Try

            Return ""

        End Function

        ''' <summary>
        ''' 从excel导入方法
        ''' </summary>
        Public Function ImportFromExcel(Of T)(dbStr As String, sr As MemoryStream, centersn As Integer) As String


            Try

                Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                    sqlCon.Open()

                    ' Collects the helper's read messages. Row write failures are appended to this
                    ' text later, and it is what the method returns.
                    Dim err = ""
                    Dim dataList = excelHelper.ImportFromExcel(Of ClassWy_addr)(sr, excelCols, err)
                    ' Nothing from the helper means the workbook could not be read, so the
                    ' helper's message is returned before any row is written.
                    If dataList Is Nothing Then Return err

                    ' Stamps every row as new and owned by centersn first. Rows that match an
                    ' existing record get their createDate replaced with the stored one below.
                    For Each addr In dataList
                        addr.createDate = Now
                        addr.creator = centersn
                    Next

                    Dim errAppend As New Text.StringBuilder()
                    For Each addr In dataList

                        ' NODE_CODE is the match key. A matching row decides whether this workbook
                        ' row is inserted or updated.
                        Dim t2 = Me.GetClassByFlag(sqlCon, addr.NODE_CODE)
                        ' Stays -1 when the code exists but belongs to another creator, so such
                        ' rows are never touched and are reported as failed.
                        Dim updateRelt As Integer = -1
                        If t2 Is Nothing Then
                            updateRelt = Me.Insert(sqlCon, addr)
                        Else
                            If t2.creator = centersn Then
                                ' Copies the stored id and createDate so that Update rewrites the
                                ' existing row and keeps its original creation time.
                                addr.id = t2.id
                                addr.createDate = t2.createDate
                                updateRelt = Me.Update(sqlCon, addr)
                            End If
                        End If
                        ' Success means at least one affected row. Zero, or the -1 that Insert and
                        ' Update return after an exception, counts as failure.
                        If updateRelt > 0 Then

                        Else
                            ' Messages are joined with no separator. For example, failures for
                            ' codes A1 and B2 give "A1导入失败B2导入失败".
                            errAppend.Append(String.Format("{0}导入失败", addr.NODE_CODE))
                        End If
                    Next


                    If errAppend.ToString.Length > 0 Then
                        ' Joins the helper's read message and the write failures with a space. An
                        ' import with no failures returns err unchanged.
                        err = String.Format("{0} {1}", err, errAppend.ToString)
                    End If

                    Return err

                End Using

            Catch ex As Exception
                ' Any exception, including one from opening the connection, is returned as its
                ' stack trace instead of a message.
                Return ex.StackTrace
            End Try

        End Function

        ''' <summary>
        ''' Rejects a workbook row whose NODE_NAME cell is empty. The column name is compared in
        ''' lower case, so the header's casing does not matter. Other columns keep whatever isValide
        ''' the helper passed in.
        ''' </summary>
        Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue

            If colName.ToLower = "node_name" Then
                If colValue.Length = 0 Then
                    isValide = False
                End If
            End If
        End Sub


        ''' <summary>
        ''' 导入excel
        ''' </summary>
        ''' <param name="dbStr">连接字符串</param>
        ''' <param name="fileName">文件路径</param>
        Public Function ImportFromExcel(Of T)(dbStr As String, fileName As String, centersn As Integer) As String


            Try

                Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                    sqlCon.Open()


                    Dim err = ""
                    Dim dataList = excelHelper.ImportFromExcel(Of ClassWy_addr)(fileName, excelCols, err)
                    If dataList Is Nothing Then Return err

                    For Each addr In dataList
                        addr.createDate = Now
                        addr.creator = centersn
                    Next

                    Dim errAppend As New Text.StringBuilder()
                    ' Zero-based position among the rows the helper returned, used only in failure
                    ' messages.
                    Dim index = 0
                    For Each addr In dataList

                        Dim t2 = Me.GetClassByFlag(sqlCon, addr.NODE_CODE)
                        Dim updateRelt As Integer = -1
                        ' Records which write was tried. It stays empty when the row was skipped
                        ' because another creator owns the code.
                        Dim errMsg = ""
                        If t2 Is Nothing Then
                            updateRelt = Me.Insert(sqlCon, addr)
                            errMsg = "插入"
                        Else
                            If t2.creator = centersn Then
                                addr.id = t2.id
                                addr.createDate = t2.createDate
                                updateRelt = Me.Update(sqlCon, addr)
                                errMsg = "更新"
                            End If

                        End If
                        If updateRelt > 0 Then

                        Else
                            ' Example: if the third row's code belongs to another creator, index
                            ' is 2 and errMsg is empty, so " 第2行导入时失败; " is appended.
                            errAppend.Append(String.Format(" 第{0}行导入时{1}失败; ", index, errMsg))
                        End If
                        ' Advances for every row, successful or not, so each message points to its
                        ' row's position in the list.
                        index += 1

                    Next


                    If errAppend.ToString.Length > 0 Then
                        err = String.Format("{0} {1}", err, errAppend.ToString)
                    End If

                    Return err


                End Using


            Catch ex As Exception

                Return ex.StackTrace


            End Try

        End Function


#Region "通用方法"

        Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassWy_addr) Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetListFromReader

            ' Delegates mapping of result rows to ClassWy_addr to ModuleSql. The tag parameter is
            ' handed on for ModuleSql's use.
            Return ModuleSql.GetListFromDataReader(Of ClassWy_addr)(sqlConn, cmdTxt, tag)

        End Function

        Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassWy_addr Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetClassFromReader
            Return ModuleSql.GetClassFromDataReader(Of ClassWy_addr)(sqlConn, cmdTxt, tag)
        End Function

        Public Function GetClassFromReader(r As IDataReader) As ClassWy_addr Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetClassFromReader
            ' Maps a row from a reader the caller already owns, labelled with this class's tag.
            Return ModuleSql.GetClassFromDataReader(Of ClassWy_addr)(r, String.Format("{0} GetClassFromReader", Me.tag))
        End Function

        ''' <summary>
        ''' Trims spaces and doubles single quotes so the value stays inside a quoted SQL literal.
        ''' For example, " O'Neil " becomes "O''Neil".
        ''' </summary>
        Private Function EscapeSql(value As String) As String
            Return Trim(value).Replace("'", "''")
        End Function

#End Region

#Region "插入基本信息"

        Public Function Insert(sqlCon As IDbConnection, t As ClassWy_addr) As Integer Implements InterfaceSqlCommonNew(Of ClassWy_addr).Insert
            Try

                With t


                    ' Forty columns matched by position to placeholders {0} to {39}. Adding a
                    ' column means adding its name, its placeholder and its argument in the same
                    ' position. Every value, creator included, is written as a quoted literal.
                    Dim cmdTxt = String.Format("INSERT INTO wy_addr
                ( NODE_TYPE, NODE_CODE, NODE_NAME, UP_NODE_CODE, SSJZW_DZBM, ORDER_CODE, JWQ, ZBX, ZBY, 
                QRBZ, SSSJ, SSFJ, SSPCS, JCWDM, DZYSLXDM, DJSJ, SSZRQ, SSXQDM, DZMC, GXSJ, SSSQJCWH_DZBM, 
                SSJLXXQ_DZBM, SSJLXXQMC, TREE_ORDER, QHNXXDZ, IN_TIME, BMJC, YWMLPH, LXZQYDM, SSSQJWWG_DZBM, 
                DJR_ZH, MLPHQZ, MLPH, MLPHHZ, MLPH_FHHZ, GLFWSL, GLDWSL, GLRYSL, createDate,creator) VALUES (
'{0}','{1}','{2}','{3}',
'{4}','{5}','{6}','{7}','{8}',
'{9}','{10}','{11}','{12}','{13}',
'{14}','{15}','{16}','{17}','{18}',
'{19}','{20}','{21}','{22}','{23}',
'{24}','{25}','{26}','{27}','{28}',
'{29}','{30}','{31}','{32}','{33}',
'{34}','{35}','{36}','{37}','{38}','{39}')",
                             EscapeSql(.NODE_TYPE), EscapeSql(.NODE_CODE), EscapeSql(.NODE_NAME), EscapeSql(.UP_NODE_CODE),
                                        EscapeSql(.SSJZW_DZBM), EscapeSql(.ORDER_CODE), EscapeSql(.JWQ), EscapeSql(.ZBX), EscapeSql(.ZBY),
                                        EscapeSql(.QRBZ), EscapeSql(.SSSJ), EscapeSql(.SSFJ), EscapeSql(.SSPCS), EscapeSql(.JCWDM),
                                        EscapeSql(.DZYSLXDM), EscapeSql(.DJSJ), EscapeSql(.SSZRQ), EscapeSql(.SSXQDM), EscapeSql(.DZMC),
                                        EscapeSql(.GXSJ), EscapeSql(.SSSQJCWH_DZBM), EscapeSql(.SSJLXXQ_DZBM), EscapeSql(.SSJLXXQMC), EscapeSql(.TREE_ORDER),
                                        EscapeSql(.QHNXXDZ), EscapeSql(.IN_TIME), EscapeSql(.BMJC), EscapeSql(.YWMLPH), EscapeSql(.LXZQYDM),
                                        EscapeSql(.SSSQJWWG_DZBM), EscapeSql(.DJR_ZH), EscapeSql(.MLPHQZ), EscapeSql(.MLPH), EscapeSql(.MLPHHZ),
                                        EscapeSql(.MLPH_FHHZ), EscapeSql(.GLFWSL), EscapeSql(.GLDWSL), EscapeSql(.GLRYSL), EscapeSql(.createDate), .creator)


                    ' Returns the count from SqlExecuteNonQuery. The imports treat a value above
                    ' zero as success.
                    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

                End With

            Catch ex As Exception
                ' Exceptions are logged, not rethrown, and the method returns -1 below.
                ClassMyLog.WriteException(ex, String.Format("{0} Insert", Me.tag))
            End Try

            Return -1

        End Function
#End Region

#Region "查询基本信息"

        Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer, count As Integer) As List(Of ClassWy_addr)

            ' The table name, the callers' conditions, a creator filter for centersn and the count
            ' are passed to ModuleSql, which builds the SELECT text.
            Dim query As String = ModuleSql.GenerateQueryString(Of ClassWy_addr)("Wy_Addr", qList, String.Format("{0}-GetListBy", Me.tag), String.Format(" creator={0} ", centersn), count)

            Return Me.GetListFromReader(sqlcon, query, Me.tag)

        End Function

        Public Function Update(sqlCon As IDbConnection, t As ClassWy_addr) As Integer Implements InterfaceSqlCommonNew(Of ClassWy_addr).Update

            Try

                With t

                    ' Overwrites every listed column, including createDate and creator, on the row
                    ' whose id matches. t.id must therefore hold an existing key, as the imports
                    ' ensure by copying it from the stored row. Unlike Insert, creator and id are
                    ' written unquoted.
                    Dim cmdTxt = String.Format("UPDATE  wy_addr
SET NODE_TYPE = '{0}' ,NODE_CODE = '{1}' ,NODE_NAME = '{2}' ,UP_NODE_CODE = '{3}' ,SSJZW_DZBM = '{4}' ,
ORDER_CODE = '{5}' ,JWQ = '{6}' ,ZBX = '{7}' ,ZBY = '{8}' ,QRBZ = '{9}' ,
SSSJ = '{10}' ,SSFJ = '{11}' ,SSPCS = '{12}' ,JCWDM = '{13}' ,DZYSLXDM = '{14}' ,
DJSJ = '{15}' ,SSZRQ = '{16}' ,SSXQDM = '{17}' ,DZMC = '{18}' ,GXSJ = '{19}' ,
SSSQJCWH_DZBM = '{20}' ,SSJLXXQ_DZBM = '{21}' ,SSJLXXQMC = '{22}' ,TREE_ORDER = '{23}' ,QHNXXDZ = '{24}' ,
IN_TIME = '{25}' ,BMJC = '{26}' ,YWMLPH = '{27}' ,LXZQYDM = '{28}' ,SSSQJWWG_DZBM = '{29}' ,
DJR_ZH = '{30}' ,MLPHQZ = '{31}' ,MLPH = '{32}' ,MLPHHZ = '{33}' ,MLPH_FHHZ = '{34}' ,
GLFWSL = '{35}' ,GLDWSL = '{36}' ,GLRYSL = '{37}' ,createDate = 
'{38}',creator={39} where id= {40}",
                             EscapeSql(.NODE_TYPE), EscapeSql(.NODE_CODE), EscapeSql(.NODE_NAME), EscapeSql(.UP_NODE_CODE), EscapeSql(.SSJZW_DZBM),
                             EscapeSql(.ORDER_CODE), EscapeSql(.JWQ), EscapeSql(.ZBX), EscapeSql(.ZBY), EscapeSql(.QRBZ),
                                        EscapeSql(.SSSJ), EscapeSql(.SSFJ), EscapeSql(.SSPCS), EscapeSql(.JCWDM), EscapeSql(.DZYSLXDM),
                                        EscapeSql(.DJSJ), EscapeSql(.SSZRQ), EscapeSql(.SSXQDM), EscapeSql(.DZMC), EscapeSql(.GXSJ),
                                        EscapeSql(.SSSQJCWH_DZBM), EscapeSql(.SSJLXXQ_DZBM), EscapeSql(.SSJLXXQMC), EscapeSql(.TREE_ORDER), EscapeSql(.QHNXXDZ),
                                    EscapeSql(.IN_TIME), EscapeSql(.BMJC), EscapeSql(.YWMLPH), EscapeSql(.LXZQYDM), EscapeSql(.SSSQJWWG_DZBM),
                                    EscapeSql(.DJR_ZH), EscapeSql(.MLPHQZ), EscapeSql(.MLPH), EscapeSql(.MLPHHZ), EscapeSql(.MLPH_FHHZ),
                                        EscapeSql(.GLFWSL), EscapeSql(.GLDWSL), EscapeSql(.GLRYSL), EscapeSql(.createDate), .creator, .id)

                    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

                End With


            Catch ex As Exception
                ' Logged like Insert. The -1 that follows is read by the imports as a failed row.
                ClassMyLog.WriteException(ex, String.Format("{0} Update", Me.tag))
            End Try

            Return -1

        End Function

        Public Function Delete(sqlCon As IDbConnection, t As ClassWy_addr) As Integer Implements InterfaceSqlCommonNew(Of ClassWy_addr).Delete
            Try

                With t

                    ' Only t.id is used. The other fields of t have no effect on which row is
                    ' removed.
                    Dim cmdTxt = String.Format("delete from Wy_Addr where id={0}", t.id)

                    Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)

                End With


            Catch ex As Exception
                ClassMyLog.WriteException(ex, String.Format("{0} Delete", Me.tag))
            End Try

            Return -1

        End Function

        Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWy_addr).DeleteByFlag
            Try


                ' Same statement as Delete but keyed by a bare id. The log label reads DeleteByID.
                Dim cmdTxt = String.Format("delete from Wy_Addr where id={0}", id)

                Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)


            Catch ex As Exception
                ClassMyLog.WriteException(ex, String.Format("{0} DeleteByID", Me.tag))
            End Try

            Return -1

        End Function

        Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWy_addr) Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetListByFlag

            ' Despite the interface name, the integer here is the creator, so this returns every
            ' row owned by that creator, with no count limit.
            Dim cmdTxt = String.Format("select * from Wy_Addr where creator={0}", creator)

            Return Me.GetListFromReader(sqlCon, cmdTxt, String.Format("{0} GetListByCreator", Me.tag))

        End Function


        Public Function GetListBySQName(sqlCon As IDbConnection, sqName As String) As List(Of ClassWy_addr)

            ' Substring match on Sq_name. Only quotes are escaped, so % or _ in sqName still act
            ' as LIKE wildcards.
            Dim cmdTxt = String.Format("select * from Wy_Addr where Sq_name like '%{0}%'", EscapeSql(sqName))

            Return Me.GetListFromReader(sqlCon, cmdTxt, String.Format("{0} GetListBySQName", Me.tag))

        End Function

        ''' <summary>
        ''' Private implementation of the interface's string overload, routed to the name search.
        ''' </summary>
        Private Function GetListByFlag(sqlCon As IDbConnection, sqName As String) As List(Of ClassWy_addr) Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetListByFlag
            Return Me.GetListBySQName(sqlCon, sqName)
        End Function

        Public Function GetClassByFlag(sqlCon As IDbConnection, node_code As String) As ClassWy_addr Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetClassByFlag

            ' Looks up by node_code, the key the imports use to choose between insert and update.
            ' If several rows share a code, which one comes back depends on
            ' GetClassFromDataReader.
            Dim cmdTxt = String.Format("select * from wy_addr where node_code='{0}'", EscapeSql(node_code))

            ' Unlike the other lookups, this tag has no class prefix.
            Return GetClassFromReader(sqlCon, cmdTxt, "GetClassByNodeCode")

        End Function


        Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWy_addr

            Dim cmdTxt As String = String.Format("select  * from Wy_Addr where id={0}", id)

            Return GetClassFromReader(sqlCon, cmdTxt, String.Format("{0} GetClassByID", tag))

        End Function

        ''' <summary>
        ''' Private implementation of the interface's integer overload. It looks up by id, not by
        ''' creator as the list overload does.
        ''' </summary>
        Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassWy_addr Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetClassByFlag
            Return GetClassByID(sqlCon, id)
        End Function

#Region "获取Last信息"

        Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWy_addr Implements InterfaceSqlCommonNew(Of ClassWy_addr).GetLast

            ' Returns the creator's row with the highest id, taken as the most recent. TOP 1 is
            ' SQL Server syntax.
            Dim cmdTxt As String = String.Format("select top 1 * from Wy_Addr where creator={0} order by id desc", centersn)

            Return GetClassFromReader(sqlCon, cmdTxt, String.Format("{0} GetLast", Me.tag))

        End Function

#End Region
#End Region
    End Class

End Namespace
