' Reads and writes community records (ClassSQInfo) in the wy_sqInfo table and moves them to and
' from Excel through ClassExcelHelper. Each SQL statement is built as literal text: strings pass
' through SqlQuote, other values are converted to text, and the statement runs on a connection the
' caller supplies. The Excel methods open their own connection from a connection string, and
' import uses GetClassByID to choose between Insert and Update. Rows are removed outright by
' Delete or DeleteByFlag, or are marked by UpdateDelete so that GetListBy, which keeps only
' SCBS='N' rows, stops returning them.
Imports CommonDll
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text
Namespace WuYe
    Public Class ClassSQInfoManager
        Implements InterfaceSqlCommonNew(Of ClassSQInfo)

        ''' <summary>
        ''' Declared WithEvents so that excelHelper_ImportExelNeedColValue receives the helper's
        ''' per-column validation event during import.
        ''' </summary>
        Private WithEvents excelHelper As New ClassExcelHelper()
        Dim tag As String = "ClassSQInfoManager"

        Dim excelCols As String() = {"guid", "id", "sq_name", "djsj", "isdeleted", "deletor", "zxsj", "gxsj", "zxsjbz", "zxyy",
                                      "sq_dzbm", "sq_dzmc", "sssj", "ssfxj", "sspcs", "sszrq", "scbs"
                                     }
        Dim excelColLabels As String() = {"社区GUID", "标识", "社区名称", "登记日期", "是否删除", "删除人", "注销日期", "更新时间", "注销标识", "注销原因",
                                          "社区地址编码", "社区地址名称", "所属市局", "所属分县局", "所属派出所", "所属责任区"
                                          }

        ''' <summary>
        ''' Trims the value and doubles each single quote so it can sit inside a quoted SQL literal;
        ''' for example, " O'Hara " becomes O''Hara.
        ''' </summary>
        Private Shared Function SqlQuote(value As String) As String
            Return Trim(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Opens its own connection, loads the rows GetListBy returns (SCBS='N' only) and passes
        ''' them with excelCols to the helper, returning the helper's result. On an exception, err
        ''' receives the stack trace and the function returns an empty string, so callers must check
        ''' err as well as the return value.
        ''' </summary>
        Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, ByVal dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String
            Try
                Using sqlConn = GetIDbConntion(dbStr)
                    sqlConn.Open()
                    Dim list As List(Of ClassSQInfo) = Me.GetListBy(sqlConn, New List(Of ClassQuery), centersn)
                    Return excelHelper.ExportToExcel(Of ClassSQInfo)(pageHeader, dirSaveTo, fileName, excelCols, list, err)

                End Using

            Catch ex As Exception
                err = ex.StackTrace
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Parses the stream into ClassSQInfo objects and looks each one up by id. When no row
        ''' exists the object is inserted, otherwise it is updated, and a blank guid is first filled
        ''' with a new GUID. A result at or below zero adds that row's Sq_name to a failure text
        ''' appended after any parser message. The returned string is empty when nothing failed, and
        ''' holds the stack trace if an exception escapes.
        ''' </summary>
        Public Function ImportFromExcel(Of T)(dbStr As String, ByVal sr As IO.MemoryStream, cols As String(), centersn As Integer) As String

            Try
                Using sqlConn = GetIDbConntion(dbStr)
                    sqlConn.Open()
                    Dim list As List(Of ClassSQInfo) = Me.GetListBy(sqlConn, New List(Of ClassQuery), centersn)

                    Dim err As String = ""
                    Dim datas As List(Of ClassSQInfo) = excelHelper.ImportFromExcel(Of ClassSQInfo)(sr, excelCols, err)
                    ' Nothing from the parser means the stream could not be read, so its message
                    ' is returned before any database write.
                    If datas Is Nothing Then Return err
                    Dim sbErr As New StringBuilder()
                    For Each excelItem As ClassSQInfo In datas
                        Dim dbItem = Me.GetClassByID(sqlConn, excelItem.id)
                        Dim rtn = -1
                        If dbItem Is Nothing Then
                            If excelItem.guid.Length = 0 Then excelItem.guid = System.Guid.NewGuid.ToString()
                            rtn = Me.Insert(sqlConn, excelItem)
                        Else
                            If excelItem.guid.Length = 0 Then excelItem.guid = System.Guid.NewGuid.ToString()
                            rtn = Me.Update(sqlConn, excelItem)
                        End If
                        ' Insert and Update return -1 after logging an exception, and any result
                        ' at or below zero is reported as a failed row.
                        If rtn <= 0 Then
                            sbErr.Append($"{excelItem.Sq_name}导入失败")
                        End If
                    Next
                    If sbErr.ToString().Length > 0 Then err = $"{err} {sbErr.ToString()}"
                    Return err
                End Using

            Catch ex As Exception
                Return ex.StackTrace
            End Try

        End Function
        ''' <summary>
        ''' Marks the imported value invalid when the column is sq_name, matched case-insensitively,
        ''' and the value is empty; for any other column isValide is left unchanged.
        ''' </summary>
        Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue

            If colName.ToLower() = "sq_name" Then
                If colValue.Length = 0 Then
                    isValide = False
                End If
            End If
        End Sub

        Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassSQInfo) Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetListFromReader
            Return GetListFromDataReader(Of ClassSQInfo)(sqlConn, cmdTxt, tag)
        End Function
        Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassSQInfo Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetClassFromReader
            Return GetClassFromDataReader(Of ClassSQInfo)(sqlConn, cmdTxt, tag)
        End Function

        Public Function GetClassFromReader(r As IDataReader) As ClassSQInfo Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetClassFromReader
            Return GetClassFromDataReader(Of ClassSQInfo)(r, $"{tag} GetClassFromReader")
        End Function

        ''' <summary>
        ''' Writes every column except id. Dates, numbers and the boolean pass through Trim, so they
        ''' enter the SQL as their text forms, such as True or False. Returns the SqlExecuteNonQuery
        ''' result, or -1 after logging an exception.
        ''' </summary>
        Public Function Insert(sqlCon As IDbConnection, t As ClassSQInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassSQInfo).Insert

            Try

                With t

                    Dim cmdTxt = $"INSERT INTO wy_sqInfo
                (Sq_name, SQ_DZBM, SQ_DZMC, SSSJ, SSFXJ,SSPCS, SSZRQ, DJSJ, creator, 
isDeleted, deletor, ZXSJ, GXSJ, ZXSJBZ, ZXYY,guid, SCSJ, SCBS)
VALUES   ('{SqlQuote(.Sq_name)}','{SqlQuote(.SQ_DZBM)}','{SqlQuote(.SQ_DZMC)}','{SqlQuote(.SSSJ)}','{SqlQuote(.SSFXJ)}',
'{SqlQuote(.SSPCS)}','{SqlQuote(.SSZRQ)}','{Trim(.DJSJ)}','{Trim(.creator)}',
'{Trim(.isDeleted)}','{Trim(.deletor)}','{Trim(.ZXSJ)}','{Trim(.GXSJ)}','{SqlQuote(.ZXSJBZ)}',
'{SqlQuote(.ZXYY)}','{SqlQuote(.guid)}','{Trim(.SCSJ)}','{SqlQuote(.SCBS)}')"
                    Return SqlExecuteNonQuery(sqlCon, cmdTxt)
                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Builds the select with GenerateQueryString for wy_sqInfo from the query list plus the
        ''' fixed condition SCBS='N', so rows marked by UpdateDelete are left out.
        ''' </summary>
        Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassSQInfo)
            Dim cmdTxt = GenerateQueryString(Of ClassSQInfo)("wy_sqInfo", qList, $"{tag}-GetListBy", " SCBS='N' ", 0)

            Return GetListFromReader(sqlcon, cmdTxt, tag)
        End Function

        ''' <summary>
        ''' Rewrites every column except id and guid on the row whose id equals t.id, with the same
        ''' return rule as Insert.
        ''' </summary>
        Public Function Update(sqlCon As IDbConnection, t As ClassSQInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassSQInfo).Update
            Try
                With t
                    Dim cmdTxt = $"UPDATE  wy_sqInfo
SET         Sq_name ='{SqlQuote(.Sq_name)}', SQ_DZBM ='{SqlQuote(.SQ_DZBM)}', SQ_DZMC ='{SqlQuote(.SQ_DZMC)}',SSSJ ='{SqlQuote(.SSSJ)}', SSFXJ ='{SqlQuote(.SSFXJ)}', SSPCS ='{SqlQuote(.SSPCS)}', SSZRQ ='{SqlQuote(.SSZRQ)}', 
DJSJ ='{Trim(.DJSJ)}', creator ='{Trim(.creator)}', isDeleted ='{Trim(.isDeleted)}', deletor ='{Trim(.deletor)}', 
                ZXSJ ='{Trim(.ZXSJ)}', GXSJ ='{Trim(.GXSJ)}', ZXSJBZ ='{SqlQuote(.ZXSJBZ)}',
                ZXYY ='{SqlQuote(.ZXYY)}',SCSJ = '{Trim(.SCSJ)}' ,SCBS = '{SqlQuote(.SCBS)}' where id= {.id}"


                    Return SqlExecuteNonQuery(sqlCon, cmdTxt)
                End With
            Catch e As Exception
                ClassMyLog.WriteException(e, $"{tag} Update")
            End Try

            Return -1
        End Function

        ''' <summary>
        ''' Removes the row physically by t.id, whereas UpdateDelete only marks it.
        ''' </summary>
        Public Function Delete(sqlCon As IDbConnection, t As ClassSQInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassSQInfo).Delete
            Try

                With t
                    Dim cmdTxt = $"delete from wy_sqInfo where id={ t.id }"
                    Return SqlExecuteNonQuery(sqlCon, cmdTxt)

                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} Delete")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Also deletes the row physically by id, with the same return rule as Delete.
        ''' </summary>
        Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassSQInfo).DeleteByFlag
            Try

                Dim cmdTxt = $"delete from wy_sqInfo where id={ id }"
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)


            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"{tag} DeleteByID")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Filters on creator only; rows with SCBS set to Y are included.
        ''' </summary>
        Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassSQInfo) Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetListByFlag
            Dim cmdTxt = $"select * from wy_sqInfo where creator={creator}"
            Return Me.GetListFromReader(sqlCon, cmdTxt, $"{tag} GetListByCreator")
        End Function
        ''' <summary>
        ''' Matches each community whose Sq_name contains sqName as a substring.
        ''' </summary>
        Public Function GetListBySQName(sqlCon As IDbConnection, sqName As String) As List(Of ClassSQInfo) Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetListByFlag
            Dim cmdTxt = $"select * from wy_sqInfo where Sq_name like '%{SqlQuote(sqName)}%'"
            Return Me.GetListFromReader(sqlCon, cmdTxt, $"{tag} GetListBySQName")
        End Function
        Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassSQInfo Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetClassByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' ImportFromExcel treats a Nothing result from this lookup as "no such row" and inserts
        ''' instead of updating.
        ''' </summary>
        Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassSQInfo Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetClassByFlag
            Dim cmdTxt = $"select  * from wy_sqInfo where id={id}"
            Return GetClassFromReader(sqlCon, cmdTxt, $"{tag} GetClassByID")
        End Function

        ''' <summary>
        ''' Takes the row with the highest id among those whose creator equals centersn, using TOP 1
        ''' with descending order.
        ''' </summary>
        Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassSQInfo Implements InterfaceSqlCommonNew(Of ClassSQInfo).GetLast
            Dim cmdTxt = $"select top 1 * from wy_sqInfo where creator={centersn} order by id desc"
            Return GetClassFromReader(sqlCon, cmdTxt, $"{tag} GetLast")
        End Function
        ''' <summary>
        ''' Soft delete: sets SCBS to Y and stamps SCSJ and GXSJ with the current time as text.
        ''' GetListBy and the export then stop returning the row, but it stays in the table.
        ''' </summary>
        Public Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
            Dim cmdTxt = $"update wy_sqInfo set scbs='Y',scsj='{Now}',gxsj='{Now}' where id={id}"
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        End Function
    End Class
End Namespace
