' Defines a person record whose properties each carry a DescAttribute label and optional code
' list, and a manager that reads and writes vehicle rows in the Wy_Vehicle table. The manager
' builds SQL text with String.Format or interpolation, and hands it to CommonDll helpers that
' execute it and map rows to objects. Insert and Update pass their values through SqlArgs first,
' which doubles single quotes. Excel export loads the caller's rows still flagged SCBS='N' and
' passes them to ClassExcelHelper with a fixed column list. Import parses a sheet with that same
' list, then inserts or updates row by row, matching on id.
Imports CommonDll

Namespace WuYe

   ''' <summary>
   ''' Plain data holder for one resident: every value is a public auto-property with a default, so
   ''' a freshly constructed instance has empty strings, -1 for the integer ids and the construction
   ''' moment for each date.
   ''' </summary>
   Public Class ClassWyPerson

       ''' <summary>
       ''' 户籍地地址编码
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("户籍地地址编码", "")>
       Public Property HJD_DZBM As String = ""

       ''' <summary>
       ''' 户籍地
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("户籍地", "")>
       Public Property HJD As String = ""

       ''' <summary>
       ''' 照片
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("照片", "")>
       Public Property pic As String = ""

       ''' <summary>
       ''' 社区地址编码
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("社区地址编码", "")>
       Public Property SQ_DZBM As String = ""

       ''' <summary>
       ''' 社区地址名称
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("社区地址名称", "")>
       Public Property SQ_DZMC As String = ""

       ''' <summary>
       ''' 删除时间
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("删除时间", "")>
       Public Property SCSJ As DateTime = Now

       ''' <summary>
       ''' 删除标识
       '''         '''  Y/N 
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("删除标识", "Y/N")>
       Public Property SCBS As String = ""
       ''' <summary>
       ''' Unlike the properties around it, tag carries no DescAttribute, so any code that collects
       ''' fields through that attribute will not see it.
       ''' </summary>
       Public Property tag As String = ""

       ''' <summary>
       ''' 所属市局
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("所属市局", "")>
       Public Property SSSJ As String = ""

       ''' <summary>
       ''' 所属分县局
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("所属分县局", "")>
       Public Property SSFXJ As String = ""

       ''' <summary>
       ''' 所属派出所
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("所属派出所", "")>
       Public Property SSPCS As String = ""

       ''' <summary>
       ''' 所属责任区
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("所属责任区", "")>
       Public Property SSZRQ As String = ""

       ''' <summary>
       ''' 标识
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("标识", "")>
       Public Property id As Integer = -1

       ''' <summary>
       ''' 创建人
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("创建人", "")>
       Public Property creator As Integer = -1

       ''' <summary>
       ''' 创建日期
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("创建日期", "")>
       Public Property createDate As Date = Now

       ''' <summary>
       ''' 主键
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("主键", "")>
       Public Property YWLSH As String = ""

       ''' <summary>
       ''' 人口编码
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("人口编码", "公司名+序列或36位guid码")>
       Public Property RKBM As String = ""

       ''' <summary>
       ''' 地址编码*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("地址编码*", "")>
       Public Property DZBM As String = ""

       ''' <summary>
       ''' 地址名称*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("地址名称*", "")>
       Public Property DZMC As String = ""

       ''' <summary>
       ''' 实有人口管理类别*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("实有人口管理类别*", "本地户籍人口 = 11
        非本地户籍人口 = 12
        境外来华停居留人员 = 20
        未落户人员 = 13
        其他 = 90
        境内人员 = 10
        外国停居留人员 = 21
        华侨停居留人员 = 22
        港澳地区停居留人员 = 23
        台湾地区停居留人员 = 24
        境外其他人员 = 25")>
       Public Property SYRKGLLBDM As EnumSYRKGLLBDM = EnumSYRKGLLBDM.本地户籍人口

       ''' <summary>
       ''' 公民身份号码*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("公民身份号码*", "")>
       Public Property GMSFHM As String = ""

       ''' <summary>
       ''' 姓名*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("姓名*", "")>
       Public Property XM As String = ""

       ''' <summary>
       ''' 性别*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("性别*", "男=1，女=2")>
       Public Property XBDM As EnumSex

       ''' <summary>
       ''' 民族*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("民族*", "汉族 = 01
        蒙古族 = 02
        回族 = 03
        藏族 = 04
        维吾尔族 = 05
        苗族 = 06
        彝族 = 07
        壮族 = 08
        布依族 = 09
        朝鲜族 = 10
        满族 = 11
        侗族 = 12
        瑶族 = 13
        白族 = 14
        土家族 = 15
        哈尼族 = 16
        哈萨克族 = 17
        傣族 = 18
        黎族 = 19
        傈僳族 = 20
        佤族 = 21
        畲族 = 22
        高山族 = 23
        拉祜族 = 24
        水族 = 25
        东乡族 = 26
        纳西族 = 27
        景颇族 = 28
        柯尔克族 = 29
        土族 = 30
        达斡尔族 = 31
        仫佬族 = 32
        羌族 = 33
        布朗族 = 34
        撒拉族 = 35
        毛南族 = 36
        仡佬族 = 37
        锡伯族 = 38
        阿昌族 = 39
        普米族 = 40
        塔吉克族 = 41
        怒族 = 42
        乌孜别克族 = 43
        俄罗斯族 = 44
        鄂温克族 = 45
        德昂族 = 46
        保安族 = 47
        裕固族 = 48
        京族 = 49
        塔塔尔族 = 50
        独龙族 = 51
        鄂伦春族 = 52
        赫哲族 = 53
        门巴族 = 54
        珞巴族 = 55
        基诺族 = 56
        其他 = 97
        外国血统中国籍人士 = 98")>
       Public Property MZDM As String = ""

       ''' <summary>
       ''' 出生日期*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("出生日期*", "")>
       Public Property CSRQ As DateTime = Now

       ''' <summary>
       ''' 人户分离标识*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("人户分离标识*", "人户一致 = 0
        户在人不在 = 1
        人在户不在 = 2")>
       Public Property RHFLBZ As EnumRHFLBZ

       ''' <summary>
       ''' 联系电话*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("联系电话*", "")>
       Public Property LXDH As String = ""

       ''' <summary>
       ''' 登记人姓名
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("登记人姓名", "")>
       Public Property DJR_XM As String = ""

       ''' <summary>
       ''' 登记时间
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("登记时间", "")>
       Public Property DJSJ As Date = Now

       ''' <summary>
       ''' 更新时间*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("更新时间*", "")>
       Public Property GXSJ As Date = Now

       ''' <summary>
       ''' sqId
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("sqId", "")>
       Public Property sqId As Integer = -1

       ''' <summary>
       ''' 是否已申领居住证  Y/N 
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("是否已申领居住证", "Y/N")>
       Public Property SFYSLJZZ As String = ""

       ''' <summary>
       ''' 注销时间
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("注销时间", "")>
       Public Property ZXSJ As Date = Now

       ''' <summary>
       ''' 注销时间   Y/N 
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("注销时间", "Y/N")>
       Public Property ZXSJBZ As String = ""

       ''' <summary>
       ''' 注销原因
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("注销原因", "")>
       Public Property ZXYY As String = ""

       ''' <summary>
       ''' 所属小区地址编码*
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("所属小区地址编码*", "")>
       Public Property XQ_DZBM As String = ""


       ''' <summary>
       ''' 数据来源
       ''' </summary>
       ''' <returns></returns>
       <DescAttribute("数据来源", "29")>
       Public Property SJLY As String = ""

   End Class

   ''' <summary>
   ''' Data access for Wy_Vehicle rows through the InterfaceSqlCommonNew contract, plus Excel import
   ''' and export; all methods take an already open connection except the two Excel methods, which
   ''' open their own.
   ''' </summary>
   Public Class ClassWyVehicleManager
       Implements InterfaceSqlCommonNew(Of ClassWyVehicle)

       ''' <summary>
       ''' Context label prefixed to log messages and passed as the reader tag; some methods take a
       ''' parameter of the same name that hides it inside their body.
       ''' </summary>
       Dim tag As String = "ClassWyVehicleManager"
       ''' <summary>
       ''' One helper instance shared by ExportToExcel and ImportFromExcel.
       ''' </summary>
       Private WithEvents excelHelper As New ClassExcelHelper

       ''' <summary>
       ''' Column order used both to write and to read sheets, so an exported file can be imported
       ''' back unchanged; it includes id, which ImportFromExcel uses to tell new rows from existing
       ''' ones.
       ''' </summary>
       Private excelCols() As String = {"id", "cz_xm", "cz_zjhm", "cz_lxdh", "cllx", "clys", "clpp", "clfdjxh", "cph", "clsbdm", "gmrq", "ccrq", "cjr", "cjbm", "cjsj", "gxr", "gxbm", "gxsj", "scr", "scbm", "scsj", "scbs", "sqid", "sjly", "zpxp_url", "sq_dzbm", "sq_dzmc", "sssj", "ssfxj", "sspcs", "sszrq"}

       ''' <summary>
       ''' Escapes values for embedding inside quoted SQL literals by doubling each single quote,
       ''' e.g. a'b becomes a''b. The ParamArray array is changed in place and returned, so its
       ''' order must match the {n} placeholders. Non-string values such as Update's integer id pass
       ''' through unchanged.
       ''' </summary>
       Private Shared Function SqlArgs(ParamArray values() As Object) As Object()
           For i As Integer = 0 To values.Length - 1
               ' Only String elements are touched; the Trim calls in Insert and Update already
               ' turn dates and integers into strings, so those get escaped too.
               If TypeOf values(i) Is String Then values(i) = CStr(values(i)).Replace("'", "''")
           Next
           Return values
       End Function

       ''' <summary>
       ''' Writes the rows of creator centersn whose SCBS is 'N' to an Excel file and returns what
       ''' ClassExcelHelper returns. On an exception err receives the stack trace and the result is
       ''' an empty string, so callers should check err rather than rely on the return alone.
       ''' </summary>
       Public Function ExportToExcel(Of T)(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, ByRef err As String) As String
           Try
               Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                   sqlConn.Open()
                   ' An empty query list means the only filter is the creator and not-deleted
                   ' clause that GetListBy adds.
                   Dim ul As List(Of ClassWyVehicle) = Me.GetListBy(sqlConn, New List(Of ClassQuery), centersn)
                   Return excelHelper.ExportToExcel(Of ClassWyVehicle)(pageHeader, dirSaveTo, fileName, Me.excelCols, ul, err)
               End Using
           Catch ex As Exception
               err = ex.StackTrace
           End Try
           Return ""
       End Function

       ''' <summary>
       ''' Imports vehicles from an Excel stream into Wy_Vehicle and returns an error text; an empty
       ''' result means every row succeeded. Rows whose id is not in the table are inserted. Rows
       ''' that already exist are updated only when the stored creator equals centersn. Exceptions
       ''' return the stack trace instead.
       ''' </summary>
       Public Function ImportFromExcel(Of T)(dbStr As String, sr As IO.MemoryStream, centersn As Integer) As String
           Try
               Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                   sqlConn.Open()
                   Dim err As String = ""

                   Dim wuList As List(Of ClassWyVehicle) = excelHelper.ImportFromExcel(Of ClassWyVehicle)(sr, Me.excelCols, err)
                   ' A Nothing list means the sheet could not be parsed; the helper's message is
                   ' returned before any row is written.
                   If wuList Is Nothing Then
                       Return err
                   End If


                   ' Stamps every imported row as created now by centersn before any database
                   ' work, so inserted rows are owned by the importing user.
                   For Each user In wuList
                       '设置本次导入的创建人，创建时间

                       user.creator = centersn
                       user.createDate = Now
                   Next

                   Dim sbErr As New System.Text.StringBuilder
                   Dim sn As Integer = 0
                   For Each vehicle In wuList
                       ' Looks the row up by the id read from the sheet, which decides between
                       ' insert and update.
                       Dim tExist As ClassWyVehicle = Me.GetClassByID(sqlConn, vehicle.id)
                       Dim affectedRows As Integer = -1
                       Dim flg As String = ""
                       If (tExist Is Nothing) Then
                           ' A new row gets a fresh guid only when the sheet left it empty.
                           If vehicle.guid.Length = 0 Then vehicle.guid = Guid.NewGuid.ToString
                           affectedRows = Me.Insert(sqlConn, vehicle)
                           flg = "插入"
                       Else
                           ' An existing row keeps its stored guid and SQ_GUID when the sheet
                           ' leaves them empty, and falls back to a new guid only if the stored
                           ' one is empty too.
                           If vehicle.guid.Length = 0 Then vehicle.guid = If(String.IsNullOrEmpty(tExist.guid), Guid.NewGuid.ToString, tExist.guid)
                           If String.IsNullOrEmpty(vehicle.SQ_GUID) Then vehicle.SQ_GUID = tExist.SQ_GUID


                           '必须创建人是当前用户的才可以更新
                           If tExist.creator = centersn Then
                               ' Keeps the original creation date instead of the import time
                               ' stamped above, since Update writes createDate back.
                               vehicle.createDate = tExist.createDate
                               affectedRows = Me.Update(sqlConn, vehicle)
                               flg = "更新"
                           End If

                       End If
                       ' Both failed writes and skipped updates land here, because affectedRows
                       ' stays -1 when the creator check fails; in that case flg is still empty.
                       ' sn counts from zero over the parsed list, so a failure on the third data
                       ' row is reported as 第2行.
                       If affectedRows <= 0 Then
                           sbErr.Append(String.Format(" 第{0}行导入时{1}失败; ", sn, flg))
                       End If
                       sn += 1
                   Next
                   If sbErr.ToString.Length > 0 Then
                       ' Appends the per-row failures after any message the Excel helper already
                       ' produced.
                       err = String.Format("{0} {1}", err, sbErr.ToString)
                   End If
                   Return err
               End Using
           Catch ex As Exception
               Return ex.StackTrace
           End Try
       End Function
       ''' <summary>
       ''' Delegates row mapping to the shared GetListFromDataReader helper; the tag parameter, not
       ''' the field, is what gets passed on.
       ''' </summary>
       Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassWyVehicle) Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetListFromReader
           Dim ul As List(Of ClassWyVehicle)
           ul = GetListFromDataReader(Of ClassWyVehicle)(sqlConn, cmdTxt, tag)
           Return ul
       End Function

       ''' <summary>
       ''' Maps the first row of the query's result through the shared helper.
       ''' </summary>
       Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassWyVehicle Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetClassFromReader
           Dim t As ClassWyVehicle
           t = GetClassFromDataReader(Of ClassWyVehicle)(sqlConn, cmdTxt, tag)
           Return t
       End Function
       ''' <summary>
       ''' Overload for a reader the caller already owns; the context label is built from the class
       ''' tag.
       ''' </summary>
       Public Function GetClassFromReader(r As IDataReader) As ClassWyVehicle Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetClassFromReader
           Dim t As ClassWyVehicle
           t = GetClassFromDataReader(Of ClassWyVehicle)(r, String.Format("{0} GetClassFromReader", Me.tag))
           Return t
       End Function
       ''' <summary>
       ''' Inserts one vehicle and returns the affected row count from SqlExecuteNonQuery, or -1
       ''' after logging any exception. The column list holds 34 names, but only 33 placeholders are
       ''' formatted, because CJBM is written as a literal empty string.
       ''' </summary>
       Public Function Insert(sqlCon As IDbConnection, t As ClassWyVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassWyVehicle).Insert
           Try
               With t
                   Dim s = "INSERT INTO wy_vehicle
                ( CZ_XM, CZ_ZJHM, CZ_LXDH, CLLX, CLYS, CLPP, CLFDJXH, CPH, CLSBDM, GMRQ, CCRQ, CJR, CJBM, CJSJ, GXR, 
                GXBM, GXSJ, SCR, SCBM, SCSJ, SCBS, sqId, SJLY, ZPXP_URL, creator, createDate
,SQ_DZBM, SQ_DZMC, SSSJ, SSFXJ,SSPCS, SSZRQ,SQ_GUID,guid) VALUES (
'{0}','{1}','{2}','{3}',
'{4}','{5}','{6}','{7}','{8}',
'{9}','{10}','{11}','','{12}',
'{13}','{14}','{15}','{16}','{17}',
'{18}','{19}','{20}','{21}','{22}',
'{23}','{24}' ,'{25}','{26}','{27}',
'{28}','{29}','{30}','{31}','{32}')"
                   ' Argument order is tied to the placeholders: {12} is CJSJ because CJBM has no
                   ' placeholder, and {32}, the guid column, receives a newly generated value
                   ' rather than t.guid. createDate and the other dates are formatted with the
                   ' current culture through Trim.
                   s = String.Format(s, SqlArgs(Trim(.CZ_XM), Trim(.CZ_ZJHM), Trim(.CZ_LXDH), Trim(.CLLX), Trim(.CLYS), Trim(.CLPP), Trim(.CLFDJXH), Trim(.CPH), Trim(.CLSBDM), Trim(.GMRQ), Trim(.CCRQ), Trim(.CJR), Trim(.CJSJ), Trim(.GXR), Trim(.GXBM), Trim(.GXSJ), Trim(.SCR), Trim(.SCBM), Trim(.SCSJ), Trim(.SCBS), Trim(.sqId), Trim(.SJLY), Trim(.ZPXP_URL), Trim(.creator), Trim(.createDate), Trim(.SQ_DZBM), Trim(.SQ_DZMC), Trim(.SSSJ), Trim(.SSFXJ), Trim(.SSPCS), Trim(.SSZRQ), Trim(.SQ_GUID), Guid.NewGuid.ToString))
                   Return SqlExecuteNonQuery(sqlCon, s)
               End With

           Catch ex As Exception
               ClassMyLog.WriteException(ex, $"{Me.tag} Insert")
           End Try
           Return -1
       End Function

       ''' <summary>
       ''' Overwrites every listed column of the row with the given id and returns the affected
       ''' count, or -1 after logging. A count of 0 means no row had that id. CJBM is always reset
       ''' to an empty string.
       ''' </summary>
       Public Function Update(sqlCon As IDbConnection, t As ClassWyVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassWyVehicle).Update
           Try
               With t
                   Dim s = "UPDATE  wy_vehicle
SET CZ_XM = '{0}' ,CZ_ZJHM = '{1}' ,CZ_LXDH = '{2}' ,CLLX = '{3}' ,CLYS = '{4}' ,
CLPP = '{5}' ,CLFDJXH = '{6}' ,CPH = '{7}' ,CLSBDM = '{8}' ,GMRQ = '{9}' ,
CCRQ = '{10}' ,CJR = '{11}' ,CJBM = '' ,CJSJ = '{12}' ,GXR = '{13}' ,
GXBM = '{14}' ,GXSJ = '{15}' ,SCR = '{16}' ,SCBM = '{17}' ,SCSJ = '{18}' ,
SCBS = '{19}' ,sqId = '{20}' ,SJLY = '{21}' ,ZPXP_URL = '{22}' ,creator = '{23}' ,
createDate = '{24}'
, SQ_DZBM ='{25}', SQ_DZMC ='{26}',SSSJ ='{27}', SSFXJ ='{28}', 
SSPCS ='{29}', SSZRQ ='{30}',SQ_GUID='{31}',guid='{32}'
where id= {33}"
                   ' Placeholders {0} to {32} line up with the SET clause as in Insert, with
                   ' t.guid at {32}; the untrimmed integer id fills {33} in the WHERE clause.
                   s = String.Format(s, SqlArgs(Trim(.CZ_XM), Trim(.CZ_ZJHM), Trim(.CZ_LXDH), Trim(.CLLX), Trim(.CLYS), Trim(.CLPP), Trim(.CLFDJXH), Trim(.CPH), Trim(.CLSBDM), Trim(.GMRQ), Trim(.CCRQ), Trim(.CJR), Trim(.CJSJ), Trim(.GXR), Trim(.GXBM), Trim(.GXSJ), Trim(.SCR), Trim(.SCBM), Trim(.SCSJ), Trim(.SCBS), Trim(.sqId), Trim(.SJLY), Trim(.ZPXP_URL), Trim(.creator), Trim(.createDate), Trim(.SQ_DZBM), Trim(.SQ_DZMC), Trim(.SSSJ), Trim(.SSFXJ), Trim(.SSPCS), Trim(.SSZRQ), Trim(.SQ_GUID), Trim(.guid), .id))
                   Return SqlExecuteNonQuery(sqlCon, s)
               End With

           Catch ex As Exception
               ClassMyLog.WriteException(ex, $"{Me.tag} Update")
           End Try
           Return -1
       End Function

       ''' <summary>
       ''' Returns rows whose GXSJ is at or after Now plus lastMinutes, so a negative value looks
       ''' back: -30 at 10:00 gives every row updated since 09:30. Soft-deleted rows are included,
       ''' since UpdateDelete also moves GXSJ.
       ''' </summary>
       Public Function GetListBy(sqlConn As IDbConnection, lastMinutes As Integer) As List(Of ClassWyVehicle)
           Dim s = $"SELECT distinct  Wy_Vehicle.* FROM      Wy_Vehicle  
where Wy_Vehicle.gxsj>='{DateAdd(DateInterval.Minute, lastMinutes, Now)}'"
           Return GetListFromReader(sqlConn, s, "GetListBy")
       End Function
       Public Function GetListBy(sqlcon As IDbConnection, qList As List(Of ClassQuery), centersn As Integer) As List(Of ClassWyVehicle)
           ' GenerateQueryString combines the query list with a fixed filter limiting results to
           ' the caller's rows that are not soft-deleted.
           Dim s = GenerateQueryString(Of ClassWyVehicle)("Wy_Vehicle", qList, $"{tag}-GetListBy", $" creator={centersn}  and SCBS='N' ", 0)
           Return GetListFromReader(sqlcon, s, Me.tag)
       End Function

       ''' <summary>
       ''' Soft delete: sets SCBS to 'Y' and stamps SCSJ and GXSJ with now, which hides the row from
       ''' the creator-filtered GetListBy and surfaces it in the time-window GetListBy.
       ''' </summary>
       Public Function UpdateDelete(sqlCon As IDbConnection, id As Integer) As Integer
           Dim sqlStr = $"update Wy_Vehicle set scbs='Y',scsj='{Now}',gxsj='{Now}' where id={id}"
           Return SqlExecuteNonQuery(sqlCon, sqlStr)
       End Function

       ''' <summary>
       ''' Physically removes the row with t.id; only the id of the passed object is used.
       ''' </summary>
       Public Function Delete(sqlCon As IDbConnection, t As ClassWyVehicle) As Integer Implements InterfaceSqlCommonNew(Of ClassWyVehicle).Delete
           Try
               With t
                   Dim s = $"delete from Wy_Vehicle where id={t.id}"
                   Return SqlExecuteNonQuery(sqlCon, s)
               End With

           Catch ex As Exception
               ClassMyLog.WriteException(ex, $"{Me.tag} Delete")
           End Try
           Return -1
       End Function

       ''' <summary>
       ''' Also a physical delete by id, not a flag change; exceptions are logged under the name
       ''' DeleteByID.
       ''' </summary>
       Public Function DeleteByFlag(sqlCon As IDbConnection, id As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassWyVehicle).DeleteByFlag
           Try

               Dim s = $"delete from Wy_Vehicle where id={id}"
               Return SqlExecuteNonQuery(sqlCon, s)

           Catch ex As Exception
               ClassMyLog.WriteException(ex, $"{Me.tag} DeleteByID")
           End Try
           Return -1
       End Function

       ''' <summary>
       ''' All rows of one creator regardless of SCBS, so soft-deleted rows come back too.
       ''' </summary>
       Public Function GetListByFlag(sqlCon As IDbConnection, creator As Integer) As List(Of ClassWyVehicle) Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetListByFlag
           Dim s = $"select * from Wy_Vehicle where creator={creator}"
           Return GetListFromReader(sqlCon, s, $"{tag} GetListByCreator")
       End Function
       ''' <summary>
       ''' Substring match on the plate number after trimming and doubling quotes; an empty CPH
       ''' becomes like '%%' and matches every row.
       ''' </summary>
       Public Function GetListByCPH(sqlCon As IDbConnection, CPH As String) As List(Of ClassWyVehicle)
           Dim s = $"select * from Wy_Vehicle where CPH like '%{Trim(CPH).Replace("'", "''")}%'"
           Return GetListFromReader(sqlCon, s, $"{tag} GetListByCPH")
       End Function
       ''' <summary>
       ''' Interface overload taking a string; it routes to the plate search.
       ''' </summary>
       Private Function GetListByFlag(sqlCon As IDbConnection, CPH As String) As List(Of ClassWyVehicle) Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetListByFlag
           Return GetListByCPH(sqlCon, CPH)
       End Function
       ''' <summary>
       ''' Lookup by string flag always returns Nothing in this class.
       ''' </summary>
       Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassWyVehicle Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetClassByFlag
           Return Nothing
       End Function
       ''' <summary>
       ''' Returns the mapped row with the given id; ImportFromExcel treats a Nothing result as not
       ''' yet stored.
       ''' </summary>
       Public Function GetClassByID(sqlCon As IDbConnection, id As Integer) As ClassWyVehicle
           Dim s = $"select  * from Wy_Vehicle where id={id}"
           Return GetClassFromReader(sqlCon, s, $"{tag} GetClassByID")
       End Function
       ''' <summary>
       ''' Interface overload taking an integer; it routes to the id lookup.
       ''' </summary>
       Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassWyVehicle Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetClassByFlag
           Return GetClassByID(sqlCon, id)
       End Function
       ''' <summary>
       ''' The creator's row with the highest id, including soft-deleted rows.
       ''' </summary>
       Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassWyVehicle Implements InterfaceSqlCommonNew(Of ClassWyVehicle).GetLast
           Dim s = $"select top 1 * from Wy_Vehicle where creator={centersn} order by id desc"
           Return GetClassFromReader(sqlCon, s, $"{Me.tag} GetLast")
       End Function

   End Class
End Namespace
