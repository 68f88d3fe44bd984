' Stores, reads and exchanges property-fee records (ClassWyFee) held in the wy_fee table, where
' each row carries a creator number. The Excel methods open their own connection from a connection
' string, while the other methods expect an open IDbConnection. SQL is built as text with
' String.Format: string fields go through EscapeSql, and numbers and dates are formatted directly.
' Import reads rows through excelHelper using the same column order as export, then looks up each
' row's ID to choose between insert and update. Failing writes are logged and return -1.
Imports System.Data.SqlClient
Imports CommonDll

Namespace WuYe
''' <summary>
''' 物业收费
''' </summary>
Partial Public Class ClasswyFeeManager
    Implements InterfaceSqlCommonNew(Of ClassWyFee)


    ''' <summary>
    ''' Prefix for the labels passed to ClassMyLog and to the reader helpers, so log entries show
    ''' which manager and method failed.
    ''' </summary>
    Private tag As String = "ClasswyFeeManager"

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below receives ImportExelNeedColValue while the
    ''' helper reads each imported cell.
    ''' </summary>
    Private WithEvents excelHelper As New ClassExcelHelper
    ''' <summary>
    ''' The same array drives both export and import, so a file written by ExportToExcel can be read
    ''' back. The ID column is what ImportFromExcel uses to match a sheet row to a stored row.
    ''' </summary>
    Private excelCols() As String = {"ID", "SQ_DZBM", "SQ_DZMC", "XQMC", "DZBM", "DZMC", "LH", "DYH", "FH", "YZXM", "JFXM", "SYL", "JFJE", "JFKSRQ", "JFJSRQ", "JFRQ", "RJYL", "SSSJ", "SSFXJ", "SSPCS", "SSZRQ"}

    ''' <summary>
    ''' Doubling each single quote keeps the value inside the quoted SQL literal, so O'Brien becomes
    ''' O''Brien. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' 按查询条件导出到excel表
    ''' </summary>
    Public Function ExportToExcel(Of T)(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer, ByRef err As String) As String
        Try
            Using sqlConn = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                ' Passes an empty condition list with a creator filter, so the export holds the
                ' rows created under centersn.
                Dim allList = GetListBy(sqlConn, New List(Of ClassQuery), centersn)

                Return excelHelper.ExportToExcel(Of ClassWyFee)(pageHeader, dirSaveTo, fileName, excelCols, allList, err)
            End Using
        Catch ex As Exception
            ' On failure the caller gets the stack trace in err and an empty path from the Return
            ' below.
            err = ex.StackTrace
        End Try
        Return ""
    End Function

    ''' <summary>
    '''从excel表导入
    ''' </summary>
    Public Function ImportFromExcel(Of T)(ByVal dbStr As String, ByVal sr As System.IO.MemoryStream, ByVal centersn As Integer) As String
        Try
            Using sqlConn = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Dim err As String = ""
                ' A Nothing result means the sheet could not be turned into records, and the
                ' helper's own message is returned unchanged.
                Dim allList = excelHelper.ImportFromExcel(Of ClassWyFee)(sr, excelCols, err)
                If allList Is Nothing Then Return err

                ' Every imported row is stamped with the importing creator before any write, and
                ' this stamp is what Insert and Update store.
                For Each kp In allList
                    kp.creator = centersn
                    kp.createDate = Now
                Next

                Dim errInfo As New Text.StringBuilder
                Dim jumpedList = allList
                Dim kk = 0
                For Each onepp In jumpedList
                    ' The stored row with the same ID decides the branch: no match means insert, a
                    ' match means update.
                    Dim oldCls = Me.GetClassByID(sqlConn, onepp.ID)
                    Dim x = -1
                    ' This local shadows the class field tag and only holds the operation label
                    ' for the error text.
                    Dim tag = ""
                    If oldCls Is Nothing Then
                        'insert
                        If onepp.guid.Length = 0 Then onepp.guid = System.Guid.NewGuid.ToString
                        x = Insert(sqlConn, onepp)
                        tag = "插入"
                    Else
                        If onepp.guid.Length = 0 Then onepp.guid = System.Guid.NewGuid.ToString
                        ' Only rows first created under the same centersn are overwritten. For any
                        ' other row x stays -1, and that row is reported as failed with an empty
                        ' label.
                        If oldCls.creator = centersn Then
                            x = Update(sqlConn, onepp)
                            tag = "更新"
                        End If
                        'update
                    End If
                    If x > 0 Then

                    Else
                        ' kk is the zero-based position in the imported list, so a failure on the
                        ' third row is reported as 第2行.
                        errInfo.Append(String.Format(" 第{0}行导入时{1}失败; ", kk, tag))
                    End If
                    kk += 1
                Next

                If errInfo.ToString.Length > 0 Then
                    ' The helper's message comes first, followed by the per-row failures separated
                    ' by semicolons.
                    err = String.Format("{0} {1}", err, errInfo.ToString)
                End If

                Return err
            End Using
        Catch ex As Exception
            Return ex.StackTrace
        End Try

    End Function

#Region "导入导出时处理每一个列的输入值"
    Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue
        ' The column name is compared case-insensitively. An empty dzmc value is flagged as not
        ' valid, and all other columns pass through untouched.
        If colName.ToLower = "dzmc" Then
            If colValue.Length = 0 Then
                isValide = False
            End If
        End If
    End Sub

#End Region


    Public Function GetListFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassWyFee) Implements InterfaceSqlCommonNew(Of ClassWyFee).GetListFromReader
        ' Column-to-property mapping is left entirely to ModuleSql, and tag only labels log
        ' output.
        Return ModuleSql.GetListFromDataReader(Of ClassWyFee)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(ByVal sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassWyFee Implements InterfaceSqlCommonNew(Of ClassWyFee).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassWyFee)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassWyFee Implements InterfaceSqlCommonNew(Of ClassWyFee).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassWyFee)(r, String.Format("{0} GetClassFromReader", Me.tag))
    End Function

    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassWyFee) As Integer Implements InterfaceSqlCommonNew(Of ClassWyFee).Insert
        Try
            With t

                ' The ID column is not listed, so the database supplies it. A freshly generated
                ' GUID is written rather than t.guid, and gxsj is set to the current time.
                Dim cmdInsertStr = String.Format("INSERT INTO wy_fee
                ( guid, SQ_DZBM, SQ_DZMC, XQMC, DZBM, DZMC, LH, DYH, FH, YZXM, JFXM, SYL, JFJE, JFKSRQ, JFJSRQ, JFRQ, 
                RJYL, SSSJ, SSFXJ, SSPCS, SSZRQ, creator,tag,gxsj) VALUES (
'{0}','{1}','{2}','{3}','{4}',
'{5}','{6}','{7}','{8}','{9}',
'{10}','{11}','{12}','{13}','{14}',
'{15}','{16}','{17}','{18}','{19}',
'{20}','{21}' ,'{22}','{23}' )", Trim(System.Guid.NewGuid.ToString), EscapeSql(Trim(.SQ_DZBM)), EscapeSql(Trim(.SQ_DZMC)), EscapeSql(Trim(.XQMC)), EscapeSql(Trim(.DZBM)), EscapeSql(Trim(.DZMC)),
EscapeSql(Trim(.LH)), EscapeSql(Trim(.DYH)), EscapeSql(Trim(.FH)), EscapeSql(Trim(.YZXM)), EscapeSql(Trim(.JFXM)), Trim(.SYL), Trim(.JFJE), Trim(.JFKSRQ), Trim(.JFJSRQ), Trim(.JFRQ),
Trim(.RJYL), EscapeSql(Trim(.SSSJ)), EscapeSql(Trim(.SSFXJ)), EscapeSql(Trim(.SSPCS)), EscapeSql(Trim(.SSZRQ)), Trim(.creator), EscapeSql(Trim(.tag)), Now)

                ' Returns whatever SqlExecuteNonQuery reports. ImportFromExcel treats any value
                ' above zero as success.
                Return SqlExecuteNonQuery(sqlCon, cmdInsertStr)
            End With
        Catch ex As Exception
            ' Every exception is logged as "ClasswyFeeManager Insert" and turned into -1, so
            ' callers never see an exception from this method.
            ClassMyLog.WriteException(ex, String.Format("{0} Insert", tag))
            GoTo EndHere
        End Try
EndHere:
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, ByVal t As ClassWyFee) As Integer Implements InterfaceSqlCommonNew(Of ClassWyFee).Update
        Try
            With t


                ' Overwrites every listed column of the row whose id equals t.ID, including
                ' creator and guid. It also refreshes gxsj, so the time-window GetListBy picks up
                ' the row.
                Dim cmdInsertStr = String.Format("UPDATE  wy_fee
SET guid = '{0}' ,SQ_DZBM = '{1}' ,SQ_DZMC = '{2}' ,XQMC = '{3}' ,DZBM = '{4}' ,
DZMC = '{5}' ,LH = '{6}' ,DYH = '{7}' ,FH = '{8}' ,YZXM = '{9}' ,
JFXM = '{10}' ,SYL = '{11}' ,JFJE = '{12}' ,JFKSRQ = '{13}' ,JFJSRQ = '{14}' ,
JFRQ = '{15}' ,RJYL = '{16}' ,SSSJ = '{17}' ,SSFXJ = '{18}' ,SSPCS = '{19}' ,
SSZRQ = '{20}' ,creator = '{21}',tag = '{22}',gxsj='{23}'  where id= {24}", EscapeSql(Trim(.guid)), EscapeSql(Trim(.SQ_DZBM)), EscapeSql(Trim(.SQ_DZMC)), EscapeSql(Trim(.XQMC)), EscapeSql(Trim(.DZBM)), EscapeSql(Trim(.DZMC)),
EscapeSql(Trim(.LH)), EscapeSql(Trim(.DYH)), EscapeSql(Trim(.FH)), EscapeSql(Trim(.YZXM)), EscapeSql(Trim(.JFXM)), Trim(.SYL), Trim(.JFJE), Trim(.JFKSRQ), Trim(.JFJSRQ), Trim(.JFRQ),
Trim(.RJYL), EscapeSql(Trim(.SSSJ)), EscapeSql(Trim(.SSFXJ)), EscapeSql(Trim(.SSPCS)), EscapeSql(Trim(.SSZRQ)), Trim(.creator), EscapeSql(Trim(.tag)), Now, .ID)

                Return SqlExecuteNonQuery(sqlCon, cmdInsertStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Update", tag))
            GoTo EndHere
        End Try
EndHere:
        Return -1
    End Function

    Public Function GetListBy(ByVal sqlcon As IDbConnection, ByVal qList As List(Of ClassQuery), ByVal centersn As Integer) As List(Of ClassWyFee)
        ' The creator clause limits results to centersn's rows. The other conditions come from
        ' qList through GenerateQueryString.
        Dim cmdtxtFetch As String = GenerateQueryString(Of ClassWyFee)("wy_fee", qList, String.Format("{0}-GetListBy", tag), String.Format(" creator={0} ", centersn), 0)

        Return GetListFromReader(sqlcon, cmdtxtFetch, tag)
    End Function
    Public Function GetListBy(ByVal sqlConn As IDbConnection, ByVal lastMinutes As Integer) As List(Of ClassWyFee)
        ' DateAdd adds lastMinutes to the current time, so callers pass a negative count. For
        ' example, -30 selects rows whose gxsj is no older than thirty minutes.
        Dim cmdtxtFetch As String = String.Format("SELECT distinct  * FROM wy_fee where gxsj>='{0}'", DateAdd(DateInterval.Minute, lastMinutes, Now))
        Return GetListFromReader(sqlConn, cmdtxtFetch, "GetListBy")
    End Function
    Public Function Delete(sqlCon As IDbConnection, ByVal t As ClassWyFee) As Integer Implements InterfaceSqlCommonNew(Of ClassWyFee).Delete
        Try
            With t
                ' Removes the row outright by its id, and the other fields of t play no part.
                Dim cmdInsertStr = String.Format("delete from wy_fee where id={0}", t.ID)
                Return SqlExecuteNonQuery(sqlCon, cmdInsertStr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} Delete", tag))
            GoTo EndHere
        End Try
EndHere:
        Return -1
    End Function


    ''' <summary>
    ''' Despite the name, this deletes the row by id in the same way as Delete.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyFee).DeleteByFlag
        Try
            Dim cmdInsertStr = String.Format("delete from wy_fee where id={0}", id)
            Return SqlExecuteNonQuery(sqlCon, cmdInsertStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, String.Format("{0} DeleteByID", tag))
            GoTo EndHere
        End Try
EndHere:
        Return -1
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWyFee) Implements InterfaceSqlCommonNew(Of ClassWyFee).GetListByFlag
        ' Matches creator exactly and returns all of that creator's rows unfiltered.
        Dim cmdtxtFetch As String = String.Format("select * from wy_fee where creator={0}", creator)
        Dim allList As List(Of ClassWyFee) = GetListFromReader(sqlCon, cmdtxtFetch, String.Format("{0} GetListByCreator", tag))
        Return allList

    End Function

    Public Function GetListByCreator(sqlCon As IDbConnection, creatorList As List(Of Integer)) As List(Of ClassWyFee)
        ' The numbers are joined with commas, so {3, 7} produces creator in (3,7).
        Dim cmdtxtFetch As String = String.Format("select * from wy_fee where creator in ({0})", String.Join(",", creatorList))
        Dim allList As List(Of ClassWyFee) = GetListFromReader(sqlCon, cmdtxtFetch, String.Format("{0} GetListByCreator", tag))
        Return allList

    End Function

    Public Function GetListByNotUse(sqlCon As IDbConnection, FZ_GMSFHM As String) As List(Of ClassWyFee) Implements InterfaceSqlCommonNew(Of ClassWyFee).GetListByFlag
        ' The trimmed input is wrapped in % wildcards, so any value containing it as a substring
        ' matches.
        Dim cmdtxtFetch As String = String.Format("select * from wy_fee where FZ_GMSFHM like '%{0}%'", EscapeSql(Trim(FZ_GMSFHM)))
        Dim allList As List(Of ClassWyFee) = GetListFromReader(sqlCon, cmdtxtFetch, String.Format("{0} GetListBySQName", tag))
        Return allList
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassWyFee Implements InterfaceSqlCommonNew(Of ClassWyFee).GetClassByFlag
        ' Always returns Nothing whatever flag is passed.
        Return Nothing
    End Function

    Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyFee Implements InterfaceSqlCommonNew(Of ClassWyFee).GetClassByFlag
        Dim cmdFetchOne = String.Format("select  * from wy_fee where id={0}", id)
        Return GetClassFromReader(sqlCon, cmdFetchOne, String.Format("{0} GetClassByID", tag))
    End Function
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyFee Implements InterfaceSqlCommonNew(Of ClassWyFee).GetLast
        ' Sorting by id descending and taking the top row yields the creator's highest id, which
        ' is the most recently inserted row.
        Dim cmdFetchOne = String.Format("select top 1 * from wy_fee where creator={0} order by id desc", centersn)
        Return GetClassFromReader(sqlCon, cmdFetchOne, String.Format("{0} GetLast", tag))
    End Function
End Class

''' <summary>
''' One wy_fee row. A new instance has ID -1, empty strings, zero amounts and dates set to the
''' moment it was created.
''' </summary>
Public Class ClassWyFee

    ''' <summary>
    ''' Insert and Update write their own current time into gxsj, not this property's value.
    ''' </summary>
    Public Property gxsj As Date = Now

    <Desc("主键", "")>
    Public Property ID As Integer = -1

    <Desc("guid", "")>
    Public Property guid As String = ""

    <Desc("社区地址编码", "")>
    Public Property SQ_DZBM As String = ""

    <Desc("社区地址名称", "")>
    Public Property SQ_DZMC As String = ""

    <Desc("小区名称", "")>
    Public Property XQMC As String = ""

    <Desc("地址编码（精确到户）", "")>
    Public Property DZBM As String = ""

    <Desc("地址名称（精确到户）", "")>
    Public Property DZMC As String = ""

    <Desc("楼号", "")>
    Public Property LH As String = ""

    <Desc("单元号", "")>
    Public Property DYH As String = ""

    <Desc("房号", "")>
    Public Property FH As String = ""

    <Desc("业主姓名", "")>
    Public Property YZXM As String = ""

    <Desc("缴费项目 sf水费  df电费 wyf物业费", "")>
    Public Property JFXM As String = ""

    <Desc("使用量", "")>
    Public Property SYL As Decimal = New Decimal


    <Desc("缴费金额", "")>
    Public Property JFJE As Decimal = New Decimal

    <Desc("计费开始日期", "")>
    Public Property JFKSRQ As Date = Now

    <Desc("计费结束日期", "")>
    Public Property JFJSRQ As Date = Now

    <Desc("缴费日期", "")>
    Public Property JFRQ As Date = Now

    Private RJYLValue As Decimal = New Decimal

    <Desc("日均用量", "")>
    Public Property RJYL As Decimal
        Get
            ' Divides SYL by the number of days in JFKSRQ's month and keeps two decimals through
            ' CLng rounding. For example, SYL 100 in a 30-day month gives 3.333…, then 333.33,
            ' then 333, then 3.33.
            Return CLng(SYL / Date.DaysInMonth(JFKSRQ.Year, JFKSRQ.Month) * 100) / 100
        End Get
        Set(value As Decimal)
            RJYLValue = value
        End Set
    End Property
    <Desc("所属市局", "")>
    Public Property SSSJ As String = ""

    <Desc("所属分局", "")>
    Public Property SSFXJ As String = ""

    <Desc("所属派出所", "")>
    Public Property SSPCS As String = ""

    <Desc("所属责任区", "")>
    Public Property SSZRQ As String = ""

    <Desc("备注", "")>
    Public Property tag As String = ""

    <Desc("创建人", "")>
    Public Property creator As Integer = -1

    <Desc("创建日期", "")>
    Public Property createDate As Date = Now

End Class
End Namespace
