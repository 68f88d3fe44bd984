' Defines the device record kept in the wy_deviceInfo table and a manager that reads, writes and
' deletes those records and moves them between the database and Excel. ClassWyDeviceInfo holds one
' row as properties whose DescAttribute labels describe each column. The manager builds SQL text
' from those properties and runs it through ModuleSql helpers typed to ClassWyDeviceInfo. Rows are
' owned by a creator number (centersn). Setting SCBS to 'Y' hides a row from the filtered list
' query, while Delete and DeleteByFlag remove it outright. Excel transfer goes through one
' ClassExcelHelper, using the column list and validation handler defined here.
Imports CommonDll

Namespace WuYe
''' <summary>
''' 设备信息类
''' </summary>
Public Class ClassWyDeviceInfo
    ''' <summary>
    ''' 方向
    ''' </summary>
    ''' <returns></returns>
    Public Property direction As EnumWyDirection
    ''' <summary>
    ''' 社区地址编码 
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区地址编码", "")>
    Public Property SQ_DZBM As String = ""
    ''' <summary>
    ''' 社区地址名称 
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区地址名称", "")>
    Public Property SQ_DZMC As String = ""
    ''' <summary>
    ''' 所属市局
    ''' </summary>
    '''<returns></returns>
    <CommonDll.DescAttribute("所属市局", "")>
    Public Property SSSJ As String = ""
    ''' <summary>
    ''' 所属分县局
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属分县局", "")>
    Public Property SSFXJ As String = ""
    ''' <summary>
    ''' 所属派出所
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属派出所", "")>
    Public Property SSPCS As String = ""
    ''' <summary>
    ''' 所属责任区
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属责任区", "")>
    Public Property SSZRQ As String = ""

    ''' <summary>
    ''' Display labels for device types, paired by index with sbLxValues: index 3 is 摄像头 and sxt,
    ''' and index 15 is 其他 and 00. Both arrays hold 18 entries in the order of the SBLX description,
    ''' so an entry added to one must go to the other at the same position.
    ''' </summary>
    Private sbLxLabels() As String = {"门禁", "人脸卡口", "车辆卡口", "摄像头", "wifi探针", "烟感器", "巡查点", "电压传感器",
                        "电流互感器", "温度传感器", "剩余电流互感器", "水压传感器", "水位传感器", "电子围栏", "视频监控", "其他",
                                     "闸机", "身份识别仪"}
    ''' <summary>
    ''' Codes stored in SBLX, one per label in sbLxLabels at the same index.
    ''' </summary>
    Private sbLxValues() As String = {"mj", "rlkk", "clkk", "sxt", "wifi", "ygq", "xcd", "dy", "dl",
                                      "wd", "sydlhgq", "sy", "sw", "dzwl", "spjk", "00", "01", "02"}

    ''' <summary>
    ''' 安装位置
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("安装位置", "未知 = 0
        社区大门 = 1
        楼或单元门 = 2
        停车场 = 3")>
    Public Property installPos As EnumInstallPos

    ''' <summary>
    ''' 数据来源 
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("数据来源", "29")>
    Public Property SJLY As String = "29"

    ''' <summary>
    ''' 自增长
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("标识", "")>
    Public Property ID As Integer

    ''' <summary>
    ''' 地址编码
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("地址编码", "")>
    Public Property DZBM As String = ""

    ''' <summary>
    ''' 地址名称如果是户、单元、精确到户单元
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("地址名称", "如果是户、单元、精确到户单元")>
    Public Property DZMC As String = ""

    ''' <summary>
    ''' 设备编号
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("设备编号*", "")>
    Public Property SBBH As String = ""

    ''' <summary>
    ''' 设备名称
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("设备名称*", "")>
    Public Property SBMC As String = ""

    ''' <summary>
    ''' 最后在线时间
    ''' </summary>
    '''<returns></returns> 
    <CommonDll.DescAttribute("最后在线时间", "")>
    Public Property ZXSJ As Date = Now

    ''' <summary>
    ''' 设备类型
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("设备类型", "门禁=mj
人脸卡口=rlkk
车辆卡口=clkk
摄像头=sxt
wifi探针=wifi
烟感器=ygq
巡查点=xcd
电压传感器=dy
电流互感器=dl
温度传感器=wd
剩余电流互感器=sydlhgq
水压传感器=sy
水位传感器=sw
电子围栏=dzwl
视频监控=spjk
其他=00
闸机=01
身份识别仪=02
")>
    Public Property SBLX As String = ""

    ''' <summary>
    ''' x坐标
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("x坐标", "")>
    Public Property XZB As Double

    ''' <summary>
    ''' y坐标
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("y坐标", "")>
    Public Property YZB As Double

    ''' <summary>
    ''' 更新时间
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("更新时间*", "")>
    Public Property GXSJ As Date = Now

    ''' <summary>
    ''' 删除标识 Y/N
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除标识*", "Y/N")>
    Public Property SCBS As String = ""
    ''' <summary>
    ''' 删除时间
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除时间", "")>
    Public Property SCSJ As Date = Now


    ''' <summary>
    ''' 备注
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("备注", "")>
    Public Property BZ As String = ""

    ''' <summary>
    ''' 社区guid
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区guid", "")>
    Public Property SQ_GUID As String = ""

    ''' <summary>
    ''' 设备地址对应的guid
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("设备地址对应的guid", "")>
    Public Property GUID As String = ""


    ''' <summary>
    ''' 地址附加说明
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("地址附加说明", "")>
    Public Property DZFJSM As String = ""

    ''' <summary>
    ''' 设备状态 1正常，2异常
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("设备状态", "1正常，2异常")>
    Public Property SBZT As Integer

    ''' <summary>
    ''' 社区ID
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区ID", "")>
    Public Property sqId As Integer = -1

    ''' <summary>
    ''' 创建日期,做为同步标识
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("创建日期", "")>
    Public Property createDate As Date = Now

    ''' <summary>
    ''' 创建人，作为同步标识
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("创建人", "")>
    Public Property creator As Integer = -1
End Class

''' <summary>
''' Data access for ClassWyDeviceInfo through InterfaceSqlCommonNew. Every method takes a connection
''' from the caller. Only the Excel methods open their own connection from a connection string.
''' </summary>
Public Class ClassWyDeviceInfoManager
    Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo)
    ''' <summary>
    ''' Prefix for log entries and reader tags, so failures can be traced to this manager.
    ''' </summary>
    Dim tag As String = "ClassWyDeviceInfoManager"


    ''' <summary>
    ''' Declared WithEvents so the ImportExelNeedColValue handler below can check cell values during
    ''' import.
    ''' </summary>
    Private WithEvents excelHelper As New ClassExcelHelper
    ''' <summary>
    ''' Column names shared by export and import, in the order handed to the Excel helper.
    ''' direction, sqId, createDate, creator and scsj are not in the list.
    ''' </summary>
    Private excelCols() As String = {"id", "installpos", "sjly", "dzbm", "dzmc", "sbbh", "sbmc", "zxsj", "sblx",
        "xzb", "yzb", "gxsj", "scbs", "bz", "sq_guid", "guid", "dzfjsm", "sbzt", "sq_dzbm", "sq_dzmc", "sssj", "ssfxj",
        "sspcs", "sszrq"}

    ''' <summary>
    ''' Trims the value and doubles each single quote so it can sit inside a quoted SQL literal: "
    ''' O'Neil " becomes "O''Neil". Every free-text property goes through this before it is put into
    ''' SQL.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Trim(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Loads the rows the filtered GetListBy returns for centersn, using an empty query list, and
    ''' writes them to a workbook through the helper. The helper's return value is passed back. On
    ''' an exception, err receives the stack trace and "" is returned.
    ''' </summary>
    Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String

        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' With no query items, the filter is only SCBS='N', plus creator=centersn unless
                ' centersn is -1.
                Dim datas = GetListBy(sqlCon, New List(Of ClassQuery), centersn)
                Return excelHelper.ExportToExcel(Of ClassWyDeviceInfo)(pageHeader, dirSaveTo, fileName, excelCols, datas, err)
            End Using
        Catch ex As Exception
            err = ex.StackTrace
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reads rows from the stream and stamps each one with creator=centersn and the current time.
    ''' It then inserts or updates each row by ID and returns the helper's message with any per-row
    ''' failures appended. If the helper returns Nothing, only its message is returned.
    ''' </summary>
    Public Function ImportFromExcel(Of T)(dbStr As String, sr As IO.MemoryStream, centersn As Integer) As String
        Try
            Using sqlConn = GetIDbConntion(dbStr)
                sqlConn.Open()
                Dim msg = ""
                Dim datas = excelHelper.ImportFromExcel(Of ClassWyDeviceInfo)(sr, excelCols, msg)
                If datas Is Nothing Then
                    Return msg

                End If
                ' Stamping happens before the lookups, so inserted rows are owned by the importing
                ' creator.
                For Each q In datas
                    q.creator = centersn
                    q.createDate = Now
                Next

                Dim sb As New Text.StringBuilder()
                Dim idx = 0
                For Each v In datas
                    ' Rows are matched by the ID column of the sheet, not by device number.
                    Dim t1 = GetClassByID(sqlConn, v.ID)
                    Dim ret = -1
                    Dim str = ""
                    ' An ID that is not in the table inserts a new row. Insert does not write ID,
                    ' so the stored row does not get the sheet's ID.
                    If t1 Is Nothing Then
                        ret = Insert(sqlConn, v)
                        str = "插入"
                    Else
                        ' An existing row is updated only if it belongs to the same creator, and
                        ' its original createDate is kept. A row owned by another creator leaves
                        ' ret at -1 and str empty, so it is reported as a failure with no action
                        ' word.
                        If t1.creator = centersn Then
                            v.createDate = t1.createDate
                            ret = Update(sqlConn, v)
                            str = "更新"
                        End If
                    End If

                    ' A row counts as done only when the statement reports more than zero. Zero or
                    ' -1 both add a failure note.
                    If ret > 0 Then
                    Else
                        ' idx counts from zero, so a failed insert on the third row reads
                        ' "第2行导入时插入失败".
                        sb.Append($" 第{idx}行导入时{str}失败; ")
                    End If

                    idx += 1
                Next
                If sb.ToString.Length > 0 Then
                    msg = $"{msg} {sb.ToString()}"
                End If
                Return msg
            End Using
        Catch ex As Exception
            ' On an exception, the stack trace is returned in place of the message.
            Return ex.StackTrace
        End Try

    End Function

    ''' <summary>
    ''' Raised by the Excel helper for each cell. An empty sbbh sets isValide to False. All other
    ''' columns, and non-empty sbbh values, leave the flag as the helper passed it.
    ''' </summary>
    Private Sub excelHelper_ImportExelNeedColValue(colName As String, ByRef colValue As String, ByRef isValide As Boolean) Handles excelHelper.ImportExelNeedColValue
        If colName.ToLower() = "sbbh" Then
            If colValue.Length = 0 Then
                isValide = False
                Return
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs cmdTxt and maps every result row to a ClassWyDeviceInfo. The list queries below all
    ''' funnel through here.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As List(Of ClassWyDeviceInfo) Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassWyDeviceInfo)(sqlConn, cmdTxt, tag)

    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassWyDeviceInfo Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassWyDeviceInfo)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps the reader's current row, for callers that already hold an open reader.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassWyDeviceInfo Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassWyDeviceInfo)(r, $"{tag} GetClassFromReader")
    End Function

    ''' <summary>
    ''' Returns rows whose GXSJ is at or after Now plus lastMinutes. A value of -30 covers the last
    ''' half hour, and a positive value sets the cutoff in the future. Soft-deleted rows are not
    ''' excluded.
    ''' </summary>
    Public Function GetListBy(sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassWyDeviceInfo)
        ' The date is put into the SQL in its default string form, so the database must parse that
        ' format.
        Dim cmdTxt = $"SELECT distinct  * FROM      wy_deviceInfo where gxsj>='{DateAdd(DateInterval.Minute, lastMinutes, Now)}'"
        Return GetListFromReader(sqlConn, cmdTxt, "GetListBy")

    End Function

    ''' <summary>
    ''' Writes every property except ID as one row. It returns the result of SqlExecuteNonQuery, or
    ''' -1 after logging an exception.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassWyDeviceInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).Insert
        Try
            With t
                ' The enums are stored as their integer values.
                Dim t1 = CInt(.installPos)
                Dim t2 = CInt(.direction)
                ' Text goes through SqlText, while dates and numbers go through Trim, which puts
                ' them in as their default string form. direction is the only value written
                ' without quotes.
                Dim cmdTxt = $"INSERT INTO wy_deviceInfo
                ( DZBM, DZMC, SBBH, SBMC, ZXSJ, SBLX, XZB, YZB, GXSJ, SCBS, BZ, SQ_GUID, GUID, DZFJSM, SBZT, sqId, 
                createDate, creator, SJLY,installPos,SQ_DZBM, SQ_DZMC, SSSJ, SSFXJ,SSPCS, SSZRQ, SCSJ,direction) VALUES (
'{SqlText(t.DZBM)}','{SqlText(t.DZMC)}','{SqlText(t.SBBH)}','{SqlText(t.SBMC)}','{Trim(t.ZXSJ)}',
'{SqlText(t.SBLX)}','{Trim(t.XZB)}','{Trim(t.YZB)}','{Trim(t.GXSJ)}','{SqlText(t.SCBS)}',
'{SqlText(t.BZ)}','{SqlText(t.SQ_GUID)}','{SqlText(t.GUID)}','{SqlText(t.DZFJSM)}','{Trim(t.SBZT)}',
'{Trim(t.sqId)}','{Trim(t.createDate)}','{Trim(t.creator)}','{SqlText(t.SJLY)}','{t1}'
,'{SqlText(t.SQ_DZBM)}','{SqlText(t.SQ_DZMC)}','{SqlText(t.SSSJ)}','{SqlText(t.SSFXJ)}','{SqlText(t.SSPCS)}',
'{SqlText(t.SSZRQ)}','{Trim(t.SCSJ)}',{t2})"
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{tag} Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column, createDate and creator included, on the row whose id equals t.ID.
    ''' It returns the statement's result, or -1 after logging. Callers keeping the original
    ''' createDate must copy it in first, as ImportFromExcel does.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassWyDeviceInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).Update
        Try
            With t
                Dim t1 = CInt(.installPos)
                Dim t2 = CInt(.direction)
                Dim cmdTxt = $"UPDATE  wy_deviceInfo
SET DZBM = '{SqlText(t.DZBM)}' ,DZMC = '{SqlText(t.DZMC)}' ,SBBH = '{SqlText(t.SBBH)}' ,SBMC = '{SqlText(t.SBMC)}' ,ZXSJ = '{Trim(t.ZXSJ)}' ,
SBLX = '{SqlText(t.SBLX)}' ,XZB = '{Trim(t.XZB)}' ,YZB = '{Trim(t.YZB)}' ,GXSJ = '{Trim(t.GXSJ)}' ,SCBS = '{SqlText(t.SCBS)}' ,
BZ = '{SqlText(t.BZ)}' ,SQ_GUID = '{SqlText(t.SQ_GUID)}' ,GUID = '{SqlText(t.GUID)}' ,DZFJSM = '{SqlText(t.DZFJSM)}' ,SBZT = '{Trim(t.SBZT)}' ,
sqId = '{Trim(t.sqId)}' ,createDate = '{Trim(t.createDate)}' ,creator = '{Trim(t.creator)}' ,
SJLY = '{SqlText(t.SJLY)}' ,installPos={t1} , 
SQ_DZBM ='{SqlText(t.SQ_DZBM)}', SQ_DZMC ='{SqlText(t.SQ_DZMC)}',SSSJ ='{SqlText(t.SSSJ)}', SSFXJ ='{SqlText(t.SSFXJ)}',
SSPCS ='{SqlText(t.SSPCS)}', SSZRQ ='{SqlText(t.SSZRQ)}',SCSJ = '{Trim(t.SCSJ)}',direction={t2} where id= {t.ID}"
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{tag} Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Builds the query through GenerateQueryString from qList. Rows marked SCBS='Y' are always
    ''' left out. A centersn of -1 returns every creator's rows, and any other value returns only
    ''' that creator's.
    ''' </summary>
    Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassWyDeviceInfo)

        Dim sqlTxt = ""
        If centersn = -1 Then
            sqlTxt = GenerateQueryString(Of ClassWyDeviceInfo)("wy_DeviceInfo", qList, $"{tag}-GetListBy", "  SCBS='N' ", 0)
        Else
            sqlTxt = GenerateQueryString(Of ClassWyDeviceInfo)("wy_DeviceInfo", qList, $"{tag}-GetListBy", $" creator={centersn} And SCBS='N' ", 0)
        End If
        Return GetListFromReader(sqlcon, sqlTxt, tag)
    End Function

    ''' <summary>
    ''' 物理删除
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    Public Function Delete(sqlCon As IDbConnection, t As ClassWyDeviceInfo) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).Delete
        ' Removes the row outright. Only t.ID is read from the object.
        Try
            With t
                Dim sqlTxt = $"delete from wy_DeviceInfo where id={t.ID}"
                Return SqlExecuteNonQuery(sqlCon, sqlTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{tag} Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 物理删除
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="id"></param>
    ''' <returns></returns>
    Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).DeleteByFlag
        Try
            ' Same hard delete as Delete, keyed by a bare id. It does not set SCBS.
            Dim sqlTxt = $"delete from wy_DeviceInfo where id={id}"
            Return SqlExecuteNonQuery(sqlCon, sqlTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{tag} DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' All rows of one creator, soft-deleted ones included.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWyDeviceInfo) Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetListByFlag
        Dim sqlStr = $"select * from wy_DeviceInfo where creator={creator}"
        Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetListByCreator")
    End Function


    Public Function GetListBySBBH(sqlCon As IDbConnection, SBBHList As List(Of String)) As List(Of ClassWyDeviceInfo)
        ' Each number is escaped by SqlText and joined with commas before the helper turns the
        ' string into the where clause.
        Dim sqlStr = $"select * from wy_DeviceInfo where ({ModuleSql.GetSQLStatementsSplitWithCommaLike(String.Join(",", SBBHList.ConvertAll(AddressOf SqlText)), "sbbh")})"
        Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetListBySBBH")
    End Function

    Public Function GetListBySBBH(sqlCon As IDbConnection, SBBH As String) As List(Of ClassWyDeviceInfo) Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetListByFlag
        ' Substring match, so "12" finds "A123". A % or _ inside SBBH acts as a LIKE wildcard.
        Dim sqlStr = $"select * from wy_DeviceInfo where sbbh like '%{SqlText(SBBH)}%'"
        Return GetListFromReader(sqlCon, sqlStr, $"{tag} GetListBySBBH")
    End Function

    ''' <summary>
    ''' Exact match on device number, returned as a single object.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, sbbh As String) As ClassWyDeviceInfo Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetClassByFlag
        Dim sqlStr = $"select  * from wy_DeviceInfo where sbbh='{SqlText(sbbh)}'"
        Return GetClassFromReader(sqlCon, sqlStr, $"{tag} GetClassBySbbh")
    End Function


    ''' <summary>
    ''' Lookup by primary id. ImportFromExcel uses it to choose between insert and update.
    ''' </summary>
    Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyDeviceInfo Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetClassByFlag
        Dim sqlStr = $"select  * from wy_DeviceInfo where id={id}"
        Return GetClassFromReader(sqlCon, sqlStr, $"{tag} GetClassByID")
    End Function

    ''' <summary>
    ''' The creator's row with the highest id, using SQL Server's TOP syntax. Soft-deleted rows
    ''' count too.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyDeviceInfo Implements InterfaceSqlCommonNew(Of ClassWyDeviceInfo).GetLast
        Dim cmdTxt = $"select top 1 * from wy_DeviceInfo where creator={centersn} order by id desc"
        Return Me.GetClassFromReader(sqlCon, cmdTxt, $"{tag} GetLast")
    End Function

    Public Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
        ' Soft delete. SCBS becomes 'Y' and SCSJ and GXSJ get the current time. The row then drops
        ' out of the filtered GetListBy, but GetListByFlag and GetClassByID still return it.
        Dim cmdTxt = $"update wy_DeviceInfo set scbs='Y',scsj='{Now}',gxsj='{Now}' where id={id}"
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
End Class
End Namespace
