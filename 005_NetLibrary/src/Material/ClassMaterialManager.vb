' Manages the material table. It builds SQL text for lookups, inserts, updates and deletes, moves
' rows to and from Excel through a shared ClassExcelHelper, and, when enabled in the constructor,
' checks every hour for materials due for inspection. Queries end in GetListFromReader or
' GetClassFromReader, which pass the SQL to the generic reader helpers. ExportToExcel and
' ImportFromExcel overwrite the instance fields excelCols and excelColLabels before use, so the
' column set depends on the last qType passed, and an unknown qType keeps whatever the previous
' call left. Import matches each spreadsheet row to a stored row by sn to choose between Insert
' and Update.
Imports System.Text
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleSql

Namespace Material
Public Class ClassMaterialManager
    Implements InterfaceSqlCommonNew(Of ClassMaterial)
    ''' <summary>
    ''' Source label passed to the reader helpers and log calls so their messages can be traced to
    ''' this class.
    ''' </summary>
    Dim tag As String = "ClassMaterialManager"

    Public Function GetListBy(sqlcon As IDbConnection, ByVal qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassMaterial)
        ' The SQL text comes entirely from GenerateQueryString over the material table and the
        ' given conditions.
        Dim sqlstr As String = GenerateQueryString(Of ClassMaterial)("material", qList, $"{tag}-GetListBy", "", 0)


        Return GetListFromReader(sqlcon, sqlstr, tag)
    End Function

    ''' <summary>
    ''' Opens its own connection, loads the rows matching qList, picks the column set for qType and
    ''' writes the file through excelHelper. It returns the helper's result. If anything throws, it
    ''' returns an empty string and err holds the stack trace. qType 0 includes counts and
    ''' dimensions; qType 1 leaves out incount, remaincount, length, width, height and weight.
    ''' </summary>
    Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, ByVal qList As List(Of ClassQuery), ByRef err As String, qType As Byte) As String
        Try
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Dim mList As List(Of ClassMaterial) = GetListBy(sqlcon, qList, centersn)
                ' A qType other than 0 or 1 matches no case, so the columns from the previous
                ' call, or from the field initialisers, are exported.
                Select Case qType
                    Case 0
                        excelCols = New String() {"createdate", "creator", "sn", "materialname", "materialtype", "indate", "producedate", "unit", "mttype",
                                  "place", "incount", "remaincount", "cardid", "materialid", "details", "serviceinday",
                                  "checkinterval", "isalert", "checkcontent", "lastcheckdate", "lastcheckresult",
                                  "checkperson", "isinvalidate", "memo", "length", "width", "height", "weight", "belongsite", "belongsitename"}
                        excelColLabels = New String() {"创建时间", "创建人", "序号", "名称", "类型", "入库日期", "生产日期", "单位", "类型",
                                  "放置位置", "入库数量", "剩余数量", "RFID卡ID", "编码ID", "详细信息", "服务天数",
                                  "检验周期(天)", "报警", "检验内容", "检验日期", "最近检查结果", "检查人", "是否到期", "备注", "长", "宽", "高", "重量", "归属库位", "归属库位名称"}
                    Case 1
                        excelCols = New String() {"createdate", "creator", "sn", "materialname", "materialtype", "indate", "producedate", "unit", "mttype",
                                  "place",  "cardid", "materialid", "details", "serviceinday",
                                  "checkinterval", "isalert", "checkcontent", "lastcheckdate", "lastcheckresult",
                                  "checkperson", "isinvalidate", "memo", "belongsite", "belongsitename"}
                        excelColLabels = New String() {"创建时间", "创建人", "序号", "名称", "自定类型", "登记日期", "生产日期", "单位", "类型",
                                  "放置位置",  "RFID卡ID", "编码ID", "详细信息", "服务天数",
                                  "检验周期(天)", "报警", "检验内容", "检验日期", "最近检查结果", "检查人", "是否到期", "备注", "归属卡口", "归属库位名称"}
                End Select
                ' Only the column-name array is handed to the helper here, together with the
                ' loaded rows.
                Dim retstr As String = excelHelper.ExportToExcel(Of ClassMaterial)(pageHeader, dirSaveTo, fileName, excelCols, mList, err)
                ' Logs the export parameters, the column list, the row count and any error text
                ' the helper reported.
                WriteEntry($"{pageHeader},{dirSaveTo},{fileName},{String.Join(",", excelCols)},{mList.Count},{err}")
                Return retstr

            End Using
        Catch ex As Exception
            ' The caller receives the stack trace, not the exception message.
            err = ex.StackTrace
        End Try

        Return ""
    End Function


    ''' <summary>
    ''' Reads rows from the stream with excelHelper, then inserts each one when no stored row has
    ''' its sn and updates it otherwise. It returns an empty string on full success, otherwise the
    ''' helper's error text plus a note for each failed material. On an exception it returns the
    ''' stack trace.
    ''' </summary>
    Public Function ImportFromExcel(Of T)(dbStr As String, sr As System.IO.MemoryStream, cols() As String, centersn As Integer, qType As Integer) As String
        Try


            ' Neither import column set contains belongsitename, and set 1 also drops the counts
            ' and dimensions; these choices drive the preserve checks in the update branch below.
            Select Case qType
                Case 0
                    excelCols = New String() {"createdate", "creator", "sn", "materialname", "materialtype", "indate", "producedate", "unit", "mttype",
                                          "place", "incount", "remaincount", "cardid", "materialid", "details", "serviceinday",
                                          "checkinterval", "isalert", "checkcontent", "lastcheckdate", "lastcheckresult",
                                          "checkperson", "isinvalidate", "memo", "length", "width", "height", "weight", "belongsite"}
                    excelColLabels = New String() {"创建时间", "创建人", "序号", "名称", "类型", "入库日期", "生产日期", "单位", "类型",
                                          "放置位置", "入库数量", "剩余数量", "RFID卡ID", "编码ID", "详细信息", "服务天数",
                                          "检验周期(天)", "报警", "检验内容", "检验日期", "最近检查结果", "检查人", "是否到期", "备注", "长", "宽", "高", "重量", "归属库位"}
                Case 1
                    excelCols = New String() {"createdate", "creator", "sn", "materialname", "materialtype", "indate", "producedate", "unit", "mttype",
                                          "place",  "cardid", "materialid", "details", "serviceinday",
                                          "checkinterval", "isalert", "checkcontent", "lastcheckdate", "lastcheckresult",
                                          "checkperson", "isinvalidate", "memo", "belongsite"}
                    excelColLabels = New String() {"创建时间", "创建人", "序号", "名称", "自定类型", "登记日期", "生产日期", "单位", "类型",
                                          "放置位置",  "RFID卡ID", "编码ID", "详细信息", "服务天数",
                                          "检验周期(天)", "报警", "检验内容", "检验日期", "最近检查结果", "检查人", "是否到期", "备注", "归属卡口"}
            End Select
            Using sqlcon As IDbConnection = GetIDbConntion(dbStr)
                sqlcon.Open()
                Dim allType As List(Of ClassMaterial) = GetListBy(sqlcon, New List(Of ClassQuery), centersn)
                Dim err As String = ""
                ' Nothing means the sheet could not be read. err then carries the helper's reason,
                ' and no database change is made.
                Dim imList As List(Of ClassMaterial) = excelHelper.ImportFromExcel(Of ClassMaterial)(sr, excelCols, err)
                If imList Is Nothing Then
                    Return err
                End If
                Dim notify As New StringBuilder
                For Each t0 In imList
                    ' The lookup by sn decides the path: an sn with no stored row leads to Insert,
                    ' which does not write sn at all.
                    Dim tClass As ClassMaterial = GetClassBySn(sqlcon, t0.sn)
                    Dim ret As Integer = -1
                    If tClass Is Nothing Then
                        ret = Insert(sqlcon, t0)
                    Else
                        ' Fields not read from the sheet take their stored values, because Update
                        ' writes every column. With qType 1, for example, incount, remaincount,
                        ' length, width, height, weight and belongsitename all keep their database
                        ' values.
                        If Array.IndexOf(excelCols, "incount") < 0 Then t0.inCount = tClass.inCount
                        If Array.IndexOf(excelCols, "remaincount") < 0 Then t0.remainCount = tClass.remainCount
                        If Array.IndexOf(excelCols, "length") < 0 Then t0.length = tClass.length
                        If Array.IndexOf(excelCols, "width") < 0 Then t0.width = tClass.width
                        If Array.IndexOf(excelCols, "height") < 0 Then t0.height = tClass.height
                        If Array.IndexOf(excelCols, "weight") < 0 Then t0.weight = tClass.weight
                        If Array.IndexOf(excelCols, "belongsitename") < 0 Then t0.belongSiteName = tClass.belongSiteName
                        ret = Update(sqlcon, t0)
                    End If

                    ' A result of zero or less from SqlExecuteNonQuery counts as a failure, for
                    ' example an update whose sn matched nothing.
                    If ret > 0 Then
                    Else
                        ' Failure notes are appended one after another with no separator.
                        notify.Append($"{t0.materialName}导入失败")
                    End If
                Next
                If notify.ToString.Length > 0 Then
                    err = $"{err} {notify.ToString}"
                End If
                Return err
            End Using
        Catch ex As Exception
            Return ex.StackTrace
        End Try
    End Function
    ''' <summary>
    ''' Default column names, used only until a call with qType 0 or 1 replaces them; excelColLabels
    ''' holds the header text for the name at the same index.
    ''' </summary>
    Dim excelCols() As String = {"createdate", "creator", "sn", "materialname", "materialtype", "incount", "indate", "producedate", "unit",
                    "place", "remaincount", "cardid", "materialid", "details", "serviceinday",
                      "checkinterval", "isalert", "checkcontent", "lastcheckdate", "lastcheckresult",
                      "checkperson", "isinvalidate", "memo", "length", "width", "height", "weight", "belongsite", "mttype"}
    Dim excelColLabels() As String = {"创建时间", "创建人", "序号", "名称", "类型", "入库数量", "入库日期", "生产日期", "单位",
                   "放置位置", "剩余数量", "RFID卡ID", "编码ID", "详细信息", "服务天数",
                             "检验周期(天)", "报警", "检验内容", "检验日期", "最近检查结果", "检查人", "是否到期", "备注", "长", "宽", "高", "重量", "归属库位", "类型"}
    ''' <summary>
    ''' Declared WithEvents so that its ImportExelNeedColValue event reaches the handler below.
    ''' </summary>
    Private WithEvents excelHelper As New ClassExcelHelper
    ''' <summary>
    ''' The body is empty, so the ByRef value and flag go back to the helper exactly as it passed
    ''' them.
    ''' </summary>
    Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so needCheck subscribers run off
    ''' the thread that created this object.
    ''' </summary>
    Private WithEvents checkTimer As New Timers.Timer
    Dim _dbStr As String = ""
    ''' <summary>
    ''' With isEnableCheck, the timer fires every hour (3,600,000 ms = 60 × 60 × 1000), the first
    ''' time one hour after construction. Otherwise it never starts and _dbStr stays empty.
    ''' </summary>
    Public Sub New(isEnableCheck As Boolean, dbStr As String)
        If isEnableCheck = True Then
            With checkTimer
                .Interval = 3600000
                .Start()
            End With
            _dbStr = dbStr
        End If

    End Sub
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            ' Only rows with mtType '1' are checked for inspection due dates.
            Dim cmdTxt As String = "select *  from   material where mtType='1'"
            Using sqlcon As IDbConnection = GetIDbConntion(_dbStr)
                sqlcon.Open()
                Dim tList As List(Of ClassMaterial) = GetListFromReader(sqlcon, cmdTxt, $"{tag}_ GetListBy")
                ' When no list comes back, this pass ends quietly until the next tick.
                If tList Is Nothing Then
                    Exit Sub
                End If
                For Each tClass In tList
                    ' The due date is the last check date plus checkInterval days. With
                    ' checkInterval 30 and a last check 31 days ago, the due date is one day in
                    ' the past and the event fires. An item stays due, and is raised again on
                    ' every hourly pass, until its lastCheckDate or checkInterval changes.
                    Dim nextCheckTime As DateTime = DateAdd(DateInterval.Day, tClass.checkInterval, tClass.lastCheckDate)
                    ' A result of zero or less covers both an exact match with the current time
                    ' and any overdue date.
                    If Date.Compare(nextCheckTime, Now) <= 0 Then
                        RaiseEvent needCheck(tClass)
                    End If
                Next
            End Using
        Catch ex As Exception
            ' Any exception, such as a failed date conversion, ends the pass for the remaining
            ' rows and is only logged.
            WriteException(ex, "ClassMaterialManager_ checkTimer_Elapsed")
        End Try
    End Sub

    ''' <summary>
    ''' Raised on the timer thread once per overdue material on each hourly pass.
    ''' </summary>
    Public Event needCheck(material As ClassMaterial)
    ''' <summary>
    ''' Both reader entry points hand the SQL text to the generic ModuleSql helpers for
    ''' ClassMaterial.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassMaterial) Implements InterfaceSqlCommonNew(Of ClassMaterial).GetListFromReader
        Return GetListFromDataReader(Of ClassMaterial)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassMaterial Implements InterfaceSqlCommonNew(Of ClassMaterial).GetClassFromReader
        Return GetClassFromDataReader(Of ClassMaterial)(sqlConn, cmdTxt, tag)
    End Function
    Public Function GetClassFromReader(r As IDataReader) As ClassMaterial Implements InterfaceSqlCommonNew(Of ClassMaterial).GetClassFromReader
        Return GetClassFromDataReader(Of ClassMaterial)(r, tag)
    End Function

    ''' <summary>
    ''' Doubles every single quote so that text can sit inside a '...' SQL literal; for example it's
    ''' becomes it''s. Numbers and dates in the statements below are embedded without it.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassMaterial) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterial).Insert
        Dim tClass As ClassMaterial = t
        Dim mtType As Integer = tClass.mtType
        ' Every text field is trimmed and quote-escaped, and numeric fields go in as their string
        ' form. sn is not written, and createDate is always the current time in the current
        ' culture's text form, whatever the object holds.
        Dim cmdTxt As String = $"INSERT INTO material
                ( materialName, materialType, inCount, inDate, produceDate, unit, place, remainCount, cardID, materialID, details, 
                serviceInDay, checkInterval, checkContent, lastCheckDate, lastCheckResult, checkPerson, isInvalidate, memo, length, 
                width, height, weight, belongSite, mtType,creator,createDate,belongSiteName)
VALUES   ( '{SqlText(Trim(tClass.materialName))}','{SqlText(Trim(tClass.materialType))}',{tClass.inCount},'{SqlText(Trim(tClass.inDate))}','{SqlText(Trim(tClass.produceDate))}','{SqlText(Trim(tClass.unit))}','{SqlText(Trim(tClass.place))}',
{tClass.remainCount},'{SqlText(Trim(tClass.cardID))}','{SqlText(Trim(tClass.materialID))}','{SqlText(Trim(tClass.details))}',{tClass.serviceInDay},{tClass.checkInterval},
'{SqlText(Trim(tClass.checkContent))}','{SqlText(Trim(tClass.lastCheckDate))}','{SqlText(Trim(tClass.lastCheckResult))}','{SqlText(Trim(tClass.checkPerson))}','{SqlText(Trim(tClass.isInvalidate))}',
'{SqlText(Trim(tClass.memo))}',{tClass.length},{tClass.width},{tClass.height},{tClass.weight},'{SqlText(Trim(tClass.belongSite))}',{mtType},'{SqlText(Trim(tClass.creator))}','{Now}','{SqlText(Trim(tClass.belongSiteName))}')"
        ' Returns the value from SqlExecuteNonQuery; ImportFromExcel treats a value above zero as
        ' success.
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    Public Function Update(sqlCon As IDbConnection, t As ClassMaterial) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterial).Update
        Dim tClass As ClassMaterial = t

        Dim mtType As Integer = tClass.mtType

        ' Overwrites every column of the row with the given sn, including createDate from the
        ' object. A partly filled object therefore replaces stored values, which is why
        ' ImportFromExcel copies in the fields the sheet lacks.
        Dim cmdTxt As String = $"UPDATE  material
SET         materialName ='{SqlText(Trim(tClass.materialName))}', materialType ='{SqlText(Trim(tClass.materialType))}', inCount ={tClass.inCount}, inDate ='{SqlText(Trim(tClass.inDate))}',
produceDate ='{SqlText(Trim(tClass.produceDate))}', unit ='{SqlText(Trim(tClass.unit))}', place='{SqlText(Trim(tClass.place))}', remainCount={tClass.remainCount}, cardID='{SqlText(Trim(tClass.cardID))}', 
                materialID='{SqlText(Trim(tClass.materialID))}', details='{SqlText(Trim(tClass.details))}', serviceInDay={tClass.serviceInDay}, checkInterval={tClass.checkInterval}, 
                checkContent='{SqlText(Trim(tClass.checkContent))}', lastCheckDate='{SqlText(Trim(tClass.lastCheckDate))}', lastCheckResult='{SqlText(Trim(tClass.lastCheckResult))}', 
                checkPerson='{SqlText(Trim(tClass.checkPerson))}', isInvalidate='{SqlText(Trim(tClass.isInvalidate))}', memo='{SqlText(Trim(tClass.memo))}', 
                length={tClass.length}, width={tClass.width}, height={tClass.height}, weight={tClass.weight}, belongSite='{SqlText(Trim(tClass.belongSite))}',
                mtType ={mtType},creator='{SqlText(tClass.creator)}',createDate='{tClass.createDate}',belongSiteName='{SqlText(Trim(tClass.belongSiteName))}' where sn={tClass.sn}"
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    ''' <summary>
    ''' Deletes by the object's sn; DeleteByFlag below runs the same statement from a bare sn.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassMaterial) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterial).Delete
        Dim cmdTxt As String = $"delete from   material where sn={t.sn}"
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterial).DeleteByFlag
        Dim cmdTxt As String = $"delete from   material where sn={sn}"
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    ''' <summary>
    ''' A belongTo of -1 returns every material; any other value filters on belongSite.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassMaterial) Implements InterfaceSqlCommonNew(Of ClassMaterial).GetListByFlag
        Dim cmdTxt As String = $"select *  from   material where belongSite={belongTo}"
        If belongTo = -1 Then
            cmdTxt = $"select *  from   material"
        End If
        Return GetListFromReader(sqlCon, cmdTxt, $"{tag}_ GetListByCentersn")
    End Function
    ''' <summary>
    ''' Builds a where clause from optional filters: -1 for the indexes and centersn, empty strings,
    ''' the 所有 mtType and equal begin and end dates each mean no filter. Conditions are joined with
    ''' and, which relies on the spaces around each fragment.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, name As String, materialType As String, cardID As String, materialID As String, storeIndex As Integer, storeSiteIndex As Integer,
                mtType As EnumMaterialToolType, beginInDate As DateTime, endInDate As DateTime, centersn As Integer) As List(Of ClassMaterial)
        Dim cmdTxt As String = "select *  from   material "

        name = FormatQueryPara(name)
        materialType = FormatQueryPara(materialType)
        cardID = FormatQueryPara(cardID)
        materialID = FormatQueryPara(materialID)
        Dim whereStr As New List(Of String)
        ' The store filter covers every entry that GetAllSubListByBelongTo returns for storeIndex.
        ' If none come back, no store condition is added and rows are not limited by store.
        If storeIndex <> -1 Then
            Dim bll As New ClassStoreManager
            Dim stList = bll.GetAllSubListByBelongTo(sqlCon, storeIndex)
            If stList IsNot Nothing AndAlso stList.Count > 0 Then
                Dim idList As List(Of Integer) = stList.Select(Function(bs) bs.sn).Distinct.ToList
                whereStr.Add($" belongSite in ({String.Join(",", idList)}) ")
            End If
        End If
        If centersn <> -1 Then
            ' The creator column is compared with centersn as quoted text.
            whereStr.Add($" creator='{centersn}' ")
        End If
        If name.Length > 0 Then
            whereStr.Add($" materialName like '%{SqlText(name)}%' ")
        End If
        If materialType.Length > 0 Then
            whereStr.Add($" materialType like '%{SqlText(materialType)}%' ")
        End If
        If cardID.Length > 0 Then
            whereStr.Add($" cardID like '%{SqlText(cardID)}%' ")
        End If
        If materialID.Length > 0 Then
            whereStr.Add($" materialID like '%{SqlText(materialID)}%' ")
        End If
        ' Combined with any store condition by and, so both must hold.
        If storeSiteIndex <> -1 Then
            whereStr.Add($" belongSite={storeSiteIndex} ")
        End If
        If mtType <> EnumMaterialToolType.所有 Then
            Dim tInt As Integer = mtType
            whereStr.Add($" mtType='{tInt}' ")
        End If
        ' Equal begin and end dates mean no date range. Otherwise both bounds are inclusive and
        ' are written in the current culture's date text.
        If Date.Compare(beginInDate, endInDate) <> 0 Then
            whereStr.Add($" inDate>='{beginInDate}' and inDate<='{endInDate}' ")
        End If

        If whereStr.Count > 0 Then
            ' Example: name "bolt" and centersn 3 give select * from material where creator='3'
            ' and materialName like '%bolt%'.
            cmdTxt = $"{cmdTxt} where {String.Join("and", whereStr)}"
        End If
        Return GetListFromReader(sqlCon, cmdTxt, $"{tag}_ GetListBy")
    End Function


    ''' <summary>
    ''' An empty name returns the whole table; any other name does a contains-match on materialName.
    ''' </summary>
    Public Function GetListByName(sqlCon As IDbConnection, name As String) As List(Of ClassMaterial)
        Dim cmdTxt As String = $"select *  from   material where materialName like '%{SqlText(name)}%'"
        If name.Length = 0 Then
            cmdTxt = $"select *  from   material"
        End If
        Return GetListFromReader(sqlCon, cmdTxt, $"{tag}_ GetListByName")
    End Function
    ''' <summary>
    ''' Private interface overload that makes the string form of GetListByFlag search by name.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, name As String) As List(Of ClassMaterial) Implements InterfaceSqlCommonNew(Of ClassMaterial).GetListByFlag
        Return GetListByName(sqlCon, name)
    End Function
    ''' <summary>
    ''' The interface's string flag lookup is keyed on cardId, with the value quote-escaped.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, cardId As String) As ClassMaterial Implements InterfaceSqlCommonNew(Of ClassMaterial).GetClassByFlag
        Dim cmdTxt As String = $"select *  from   material where cardId='{SqlText(cardId)}'"
        Return GetClassFromReader(sqlCon, cmdTxt, $"{tag}_ GetClassByCardId")
    End Function

    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassMaterial
        Dim cmdTxt As String = $"select *  from   material where sn={sn}"
        Return GetClassFromReader(sqlCon, cmdTxt, $"{tag}_ GetClassBySn")
    End Function

    ''' <summary>
    ''' The interface's integer flag lookup maps to the lookup by sn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassMaterial Implements InterfaceSqlCommonNew(Of ClassMaterial).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassMaterial Implements InterfaceSqlCommonNew(Of ClassMaterial).GetLast
        ' Returns the newest row created by centersn, using top 1 with createDate in descending
        ' order.
        Dim cmdTxt As String = $"select top 1 *  from   material where creator='{centersn}' order by createDate desc"
        Return GetClassFromReader(sqlCon, cmdTxt, $"{tag}_ GetLast")
    End Function
End Class

End Namespace
