Imports System.Data.SqlClient
Imports system.math
Imports CommonDll

Namespace Material

''' <summary>
''' 物料类
''' </summary>
''' <remarks></remarks>
Public Class ClassMaterial
    Private isAlertValue As Boolean
    ''' <summary>
    ''' Raw comma-separated text behind belongSite. It starts empty, so belongSite reads "" until
    ''' something is assigned.
    ''' </summary>
    Private belongSiteValue As String = ""
    ''' <summary>
    ''' Integer form of belongSite, rebuilt on every belongSite assignment so that the text and the
    ''' list stay in step.
    ''' </summary>
    Private belongSiteListValue As List(Of Integer)

    ''' <summary>
    ''' Every property below carries a DescAttribute with a caption and, on some, a memo. The
    ''' initializers give a new instance the current time for dates and empty strings for text.
    ''' </summary>
    <DescAttribute(desc:="创建时间")> _
    Public Property createDate As DateTime = Now

    <DescAttribute(desc:="创建人")> _
    Public Property creator As String = ""

    <DescAttribute(desc:="序号")> _
    Public Property sn As Integer

    <DescAttribute(desc:="名称")> _
    Public Property materialName As String = ""

    <DescAttribute(desc:="类型", memo:="用户自行定义")> _
    Public Property materialType As String = ""

    <DescAttribute(desc:="入库数量", memo:="卡口中不显示，默认1")> _
    Public Property inCount As Decimal

    <DescAttribute(desc:="入库日期", memo:="卡口中叫登记日期")> _
    Public Property inDate As DateTime = Now

    <DescAttribute(desc:="生产日期")> _
    Public Property produceDate As DateTime = Now

    <DescAttribute(desc:="单位")> _
    Public Property unit As String = ""

    <DescAttribute(desc:="放置位置")> _
    Public Property place As String = ""

    <DescAttribute(desc:="剩余数量", memo:="卡口中不显示，默认为1")> _
    Public Property remainCount As Decimal

    <DescAttribute(desc:="RFID卡ID")> _
    Public Property cardID As String = ""

    <DescAttribute(desc:="编码ID")> _
    Public Property materialID As String = ""

    <DescAttribute(desc:="详细信息")> _
    Public Property details As String = ""

    <DescAttribute(desc:="服务天数")> _
    Public Property serviceInDay As Integer

    ''' <summary>
    ''' Number of days from lastCheckDate to the next due check. isAlert reads it to compute the due
    ''' date.
    ''' </summary>
    <DescAttribute(desc:="检验周期(天)")> _
    Public Property checkInterval As Integer

    <DescAttribute(desc:="报警")> _
    Public Property isAlert As Boolean
        Get
            ' da is the next due date and db is 15 days before it. Example: if lastCheckDate was
            ' 10 days ago and checkInterval is 30, da is 20 days ahead and db is 5 days ahead, so
            ' the result is False. With checkInterval 20, da is 10 days ahead and db was 5 days
            ' ago, so the result is True.
            Dim da As DateTime = DateAdd(DateInterval.Day, checkInterval, lastCheckDate)
            Dim db As DateTime = DateAdd(DateInterval.Day, -15, da)
            ' db is never later than da, so the result is True exactly when Now has reached db.
            ' The first branch only returns early for items already past due.
            If (da <= Now) Then
                Return True
            ElseIf (db <= Now) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            isAlertValue = value
        End Set
    End Property

    <DescAttribute(desc:="检验内容")> _
    Public Property checkContent As String = ""

    ''' <summary>
    ''' Defaults to the creation time. A new instance whose checkInterval is 15 or less therefore
    ''' reports isAlert as True at once, because db already lies at or before Now.
    ''' </summary>
    <DescAttribute(desc:="检验日期")> _
    Public Property lastCheckDate As DateTime = Now

    <DescAttribute(desc:="最近检查结果")> _
    Public Property lastCheckResult As String = ""

    <DescAttribute(desc:="检查人")> _
    Public Property checkPerson As String = ""

    <DescAttribute(desc:="是否到期", memo:="卡口中不显示")> _
    Public Property isInvalidate As Boolean

    <DescAttribute(desc:="备注")> _
    Public Property memo As String = ""

    <DescAttribute(desc:="长", memo:="在卡口中不显示")> _
    Public Property length As Decimal

    <DescAttribute(desc:="宽", memo:="在卡口中不显示")> _
    Public Property width As Decimal

    <DescAttribute(desc:="高", memo:="在卡口中不显示")> _
    Public Property height As Decimal
    <DescAttribute(desc:="重量", memo:="在卡口中不显示")> _
    Public Property weight As Decimal
    ''' <summary>
    ''' The setter keeps belongSiteValue and belongSiteListValue together. The value must not be
    ''' Nothing, since its Length is read before anything else.
    ''' </summary>
    <DescAttribute(desc:="归属库位", memo:="在卡口中叫归属卡口，应该可以对应多个卡口的SN，中间用英文半角逗号分隔")> _
    Public Property belongSite As String
        Set(value As String)
            belongSiteValue = value
            If value.Length > 0 Then
                ' Splits with the comma split type and drops empty entries, so stray or doubled
                ' commas add no items.
                belongSiteListValue = ModuleString.ConvertStringToListInt(value, ModuleEnum.SplitStrType.逗号, StringSplitOptions.RemoveEmptyEntries)
            Else
                ' Empty text skips the parser and gives an empty list.
                belongSiteListValue = New List(Of Integer)
            End If
        End Set
        Get
            Return belongSiteValue
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored list instance itself. Editing that list does not change the belongSite
    ''' text, and the list is only rebuilt when belongSite is assigned again.
    ''' </summary>
    Public ReadOnly Property belongSiteList As List(Of Integer)
        Get
            Return belongSiteListValue
        End Get
    End Property
    ''' <summary>
    ''' Plain text set independently; nothing in this class keeps it in step with belongSite.
    ''' </summary>
    <DescAttribute(desc:="归属库位名称", memo:="归属库位或归属卡口对应的名称，中间用英文半角逗号分隔")> _
    Public Property belongSiteName As String = ""

    ''' <summary>
    ''' Managers convert this enum to its integer value before writing it to SQL.
    ''' </summary>
    <DescAttribute("类型", "")> _
    Public Property mtType As EnumMaterialToolType

End Class


Partial Public Class ClassMaterialCheckLogManager
    Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog)

    ''' <summary>
    ''' Used as the prefix of the tag strings the query methods pass on, such as
    ''' "ClassMaterialCheckLogManager_ GetListBy". It is also passed directly by the reader overload
    ''' that has no tag parameter.
    ''' </summary>
    Dim tag As String = "ClassMaterialCheckLogManager"

    ''' <summary>
    ''' Runs cmdTxt through ModuleSql and gets back ClassMaterialCheckLog objects. The tag parameter
    ''' shadows the field and is passed on unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As List(Of ClassMaterialCheckLog) Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassMaterialCheckLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As ClassMaterialCheckLog Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMaterialCheckLog)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Overload for a reader the caller already holds; it uses the class field tag, since it takes
    ''' none.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassMaterialCheckLog Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMaterialCheckLog)(r, tag)
    End Function

    ''' <summary>
    ''' Text values are trimmed (except creator) and single quotes are doubled before being placed
    ''' in quotes. materialSn and mtType go in unquoted as numbers. Dates are formatted by
    ''' String.Format in the current culture. createDate comes from Now, not from t.createDate.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassMaterialCheckLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).Insert
        With t
            ' Converting to Integer makes String.Format emit the numeric value; formatting the
            ' enum directly would emit its member name.
            Dim _temptype As Integer = .mtType
            Dim sqlStr As String = String.Format("INSERT INTO materialCheckLog
                ( materialId, checkDate, checkContent, checkResult, checkPerson, createDate, cardId, materialSn,creator,mtType,materialName)
VALUES   ('{0}', '{1}', '{2}', '{3}', 
'{4}', '{5}', '{6}', {7},'{8}',{9},'{10}')",
Replace(Trim(.materialId), "'", "''"), .checkDate, Replace(Trim(.checkContent), "'", "''"), Replace(Trim(.checkResult), "'", "''"), Replace(Trim(.checkPerson), "'", "''"),
Now, Replace(Trim(.cardId), "'", "''"), .materialSn, Replace(.creator, "'", "''"), _temptype, Replace(Trim(.materialName), "'", "''"))
            ' Returns whatever ModuleSql.SqlExecuteNonQuery returns for the statement.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        End With
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn, including createDate taken from t.
    ''' Callers should therefore start from a loaded object so no column is replaced with a default.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, ByVal t As ClassMaterialCheckLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).Update
        With t
            Dim _temptype As Integer = .mtType
            Dim sqlStr As String = String.Format("UPDATE  materialCheckLog
SET         materialId ='{0}', checkDate ='{1}', checkContent ='{2}', 
checkResult ='{3}', checkPerson ='{4}', createDate ='{5}', cardId ='{6}',
materialSn ={7},creator='{8}',mtType={9},materialName='{10}' where sn={11}",
Replace(Trim(.materialId), "'", "''"), Trim(.checkDate),
Replace(Trim(.checkContent), "'", "''"), Replace(Trim(.checkResult), "'", "''"), Replace(Trim(.checkPerson), "'", "''"), .createDate, Replace(Trim(.cardId), "'", "''"), .materialSn, Replace(.creator, "'", "''"), _temptype, Replace(Trim(.materialName), "'", "''"), .sn)

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        End With
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t play no part.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, ByVal t As ClassMaterialCheckLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).Delete
        Dim sqlStr As String = String.Format("delete from   materialCheckLog where sn={0}", t.sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function

    ''' <summary>
    ''' Same statement as Delete, keyed by the sn argument instead of an object.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).DeleteByFlag
        Dim sqlStr As String = String.Format("delete from   materialCheckLog where sn={0}", sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function

    ''' <summary>
    ''' Builds an optional WHERE clause. Empty text parameters, EnumMaterialToolType.所有 and equal
    ''' begin and end dates each leave their filter out. With no filters left, every row is
    ''' returned.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, materialName As String, cardID As String, materialID As String, mtType As EnumMaterialToolType, checkBeginDate As Date, checkEndDate As Date) As List(Of ClassMaterialCheckLog)
        Dim SqlStr As String = "select *  from   materialCheckLog "
        ' The text parameters pass through ModuleSql.FormatQueryPara before being placed inside
        ' the like patterns, and the Length checks below read the formatted values.
        materialName = ModuleSql.FormatQueryPara(materialName)
        cardID = ModuleSql.FormatQueryPara(cardID)
        materialID = ModuleSql.FormatQueryPara(materialID)
        Dim whereValues As New List(Of String)
        If materialName.Length > 0 Then
            ' Substring match: "%{0}%" finds the value anywhere in the column.
            whereValues.Add(String.Format(" materialName like '%{0}%' ", materialName))
        End If
        If (cardID.Length > 0) Then
            whereValues.Add(String.Format(" cardID like '%{0}%' ", cardID))
        End If
        If (materialID.Length > 0) Then
            whereValues.Add(String.Format(" materialID like '%{0}%' ", materialID))
        End If
        If mtType <> EnumMaterialToolType.所有 Then
            Dim _temptype As Integer = mtType
            whereValues.Add(String.Format(" mtType='{0}' ", _temptype))
        End If
        ' Only applied when the dates differ, and then inclusive at both ends. Passing the same
        ' date twice gives no date filter at all, not a one-day filter.
        If checkBeginDate <> checkEndDate Then
            whereValues.Add(String.Format(" checkDate>='{0}' and checkDate<='{1}' ", checkBeginDate, checkEndDate))
        End If

        If whereValues.Count > 0 Then
            ' Fragments are joined with "and" and no spaces of their own; each fragment supplies
            ' its own leading and trailing space. Two filters give " materialName like '%x%' and
            ' cardID like '%y%' ".
            SqlStr = String.Format("{0} where {1}", SqlStr, String.Join("and", whereValues))
        End If
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListBy", tag))
    End Function

    ''' <summary>
    ''' String form of the interface lookup: substring match on materialName, with quotes doubled.
    ''' An empty name selects the whole table instead.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, name As String) As List(Of ClassMaterialCheckLog) Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetListByFlag
        Dim SqlStr As String = String.Format("select *  from   materialCheckLog where materialName like '%{0}%'", Replace(name, "'", "''"))
        If name.Length = 0 Then
            SqlStr = "select *  from   materialCheckLog"
        End If
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListByName", tag))
    End Function

    ''' <summary>
    ''' Returns the single row whose sn matches, via GetClassFromReader.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassMaterialCheckLog
        Dim SqlStr As String = String.Format("select *  from   materialCheckLog where sn={0}", sn)
        Return GetClassFromReader(sqlCon, SqlStr, String.Format("{0}_ GetClassBySn", tag))
    End Function
    ''' <summary>
    ''' A log has no text key; like the other managers without one, the String lookup finds nothing.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassMaterialCheckLog Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Integer overload of the interface member. It is Private, so it is reached only through the
    ''' interface, and it routes to GetClassBySn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassMaterialCheckLog Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function

    ''' <summary>
    ''' Picks the newest row by createDate whose creator text equals centersn. "top 1" is SQL Server
    ''' syntax.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassMaterialCheckLog Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetLast
        Dim SqlStr As String = String.Format("select top 1 *  from   materialCheckLog where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, SqlStr, String.Format("{0}_ GetLast", tag))
    End Function

    ''' <summary>
    ''' All check logs recorded against one material sn.
    ''' </summary>
    Public Function GetListByMaterialSn(sqlCon As IDbConnection, materialSn As Integer) As List(Of ClassMaterialCheckLog)
        Dim SqlStr As String = String.Format("select *  from   materialCheckLog where materialSn={0}", materialSn)
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListByMaterialSn", tag))
    End Function
    ''' <summary>
    ''' The interface's Integer list lookup resolves to the materialSn query, not to sn.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, materialSn As Integer) As List(Of ClassMaterialCheckLog) Implements InterfaceSqlCommonNew(Of ClassMaterialCheckLog).GetListByFlag
        Return GetListByMaterialSn(sqlCon, materialSn)
    End Function
End Class

''' <summary>
''' One materialCheckLog row. Its property names match the column names used by the manager's INSERT
''' and UPDATE statements.
''' </summary>
Public Class ClassMaterialCheckLog
    Public Property creator As String = ""
    Public Property mtType As EnumMaterialToolType
    Public Property materialName As String = ""
    Public Property sn As Integer
    Public Property materialId As String = ""
    Public Property checkDate As date = Now
    Public Property checkContent As String = ""
    Public Property checkResult As String = ""
    Public Property checkPerson As String = ""
    Public Property createDate As Date = Now
    Public Property cardId As String = ""
    Public Property materialSn As Integer
End Class


Partial Public Class ClassMaterialLogManager
    Implements InterfaceSqlCommonNew(Of ClassMaterialLog)

    ''' <summary>
    ''' Prefix for the tag strings this manager passes on; it is also used directly by the reader
    ''' overload without a tag parameter.
    ''' </summary>
    Dim tag As String = "ClassMaterialLogManager"

    ''' <summary>
    ''' Runs cmdTxt through ModuleSql and gets back ClassMaterialLog objects, passing the tag
    ''' parameter on unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As List(Of ClassMaterialLog) Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassMaterialLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, ByVal cmdTxt As String, tag As String) As ClassMaterialLog Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMaterialLog)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassMaterialLog Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassMaterialLog)(r, tag)
    End Function

    ''' <summary>
    ''' Like the check log insert, text is trimmed and quotes are doubled. returnDate, isReturn and
    ''' materialSn are converted to text by Trim and written in quotes; isReturn becomes "True" or
    ''' "False". outCount, mtType and borrowerId are written unquoted. createDate is taken from Now.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, ByVal t As ClassMaterialLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialLog).Insert
        With t
            Dim _temptype As Integer = .mtType
            Dim sqlStr As String = String.Format("INSERT INTO materialLog
                (materialId, materialName, outCount, unit, [use], returnDate, cardId, isReturn, materialSn,createDate,
creator,mtType,borrowerId,borrower)
VALUES   ('{0}','{1}',{2},'{3}','{4}',
'{5}','{6}','{7}','{8}','{9}','{10}',{11},{12},'{13}')",
Replace(Trim(.materialId), "'", "''"), Replace(Trim(.materialName), "'", "''"), .outCount, Replace(Trim(.unit), "'", "''"), Replace(Trim(.use), "'", "''"), Trim(.returnDate), Replace(Trim(.cardId), "'", "''"), Trim(.isReturn), Trim(.materialSn), Now, Replace(Trim(.creator), "'", "''"), _temptype, .borrowerId, Replace(Trim(.borrower), "'", "''"))

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        End With
    End Function

    ''' <summary>
    ''' Rewrites every column of the row with sn = t.sn, including createDate from t. Here
    ''' materialSn is quoted, unlike in the check log update.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, ByVal t As ClassMaterialLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialLog).Update
        With t
            Dim _temptype As Integer = .mtType
            Dim sqlStr As String = String.Format("UPDATE  materialLog
SET         materialId ='{0}', materialName ='{1}', outCount ={2}, unit ='{3}', 
[use] ='{4}', returnDate ='{5}', cardId ='{6}', isReturn ='{7}', materialSn ='{8}',
createDate='{9}',creator='{10}',mtType={11},borrowerId={12},borrower='{13}' where sn={14}",
Replace(Trim(.materialId), "'", "''"), Replace(Trim(.materialName), "'", "''"), .outCount, Replace(Trim(.unit), "'", "''"), Replace(Trim(.use), "'", "''"), Trim(.returnDate), Replace(Trim(.cardId), "'", "''"), Trim(.isReturn), .materialSn, .createDate, Replace(Trim(.creator), "'", "''"), _temptype, .borrowerId, Replace(Trim(.borrower), "'", "''"), .sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        End With
    End Function

    ''' <summary>
    ''' Only t.sn selects the row to remove.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, ByVal t As ClassMaterialLog) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialLog).Delete
        Dim sqlStr As String = String.Format("delete from   materialLog where sn={0}", t.sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function

    ''' <summary>
    ''' Same statement as Delete, keyed by the sn argument.
    ''' </summary>
    Public Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassMaterialLog).DeleteByFlag
        Dim sqlStr As String = String.Format("delete from   materialLog where sn={0}", sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function

    ''' <summary>
    ''' Same filter-building scheme as the check log search, with two additions: a borrower
    ''' substring filter and a creator filter. The date range here applies to createDate, not
    ''' returnDate.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, materialName As String, cardID As String, materialID As String, mtType As EnumMaterialToolType, BeginDate As Date, EndDate As Date, borrower As String, centersn As Integer) As List(Of ClassMaterialLog)
        Dim SqlStr As String = "select *  from   materialLog "
        materialName = ModuleSql.FormatQueryPara(materialName)
        cardID = ModuleSql.FormatQueryPara(cardID)
        materialID = ModuleSql.FormatQueryPara(materialID)
        borrower = ModuleSql.FormatQueryPara(borrower)
        Dim whereValues As New List(Of String)
        ' -1 means "any creator"; any other value must equal the creator text exactly.
        If centersn <> -1 Then
            whereValues.Add(String.Format(" creator='{0}' ", centersn))
        End If
        If materialName.Length > 0 Then
            whereValues.Add(String.Format(" materialName like '%{0}%' ", materialName))
        End If
        If (cardID.Length > 0) Then
            whereValues.Add(String.Format(" cardID like '%{0}%' ", cardID))
        End If
        If (materialID.Length > 0) Then
            whereValues.Add(String.Format(" materialID like '%{0}%' ", materialID))
        End If
        If borrower.Length > 0 Then
            whereValues.Add(String.Format(" borrower like '%{0}%' ", borrower))
        End If
        If mtType <> EnumMaterialToolType.所有 Then
            Dim _temptype As Integer = mtType
            whereValues.Add(String.Format(" mtType='{0}' ", _temptype))
        End If
        ' Applied only when the dates differ; it is inclusive at both ends, so equal dates give no
        ' date filter at all.
        If BeginDate <> EndDate Then
            whereValues.Add(String.Format(" createDate>='{0}' and createDate<='{1}' ", BeginDate, EndDate))
        End If

        If whereValues.Count > 0 Then
            ' Each fragment has its own leading and trailing spaces, so joining with a bare "and"
            ' still yields valid separators.
            SqlStr = String.Format("{0} where {1}", SqlStr, String.Join("and", whereValues))
        End If
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListBy", tag))
    End Function

    ''' <summary>
    ''' Substring match on materialName with quotes doubled; an empty name returns the whole table.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, name As String) As List(Of ClassMaterialLog) Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetListByFlag
        Dim SqlStr As String = String.Format("select *  from   materialLog where materialName like '%{0}%'", Replace(name, "'", "''"))
        If name.Length = 0 Then
            SqlStr = "select *  from   materialLog"
        End If
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListByName", tag))
    End Function

    ''' <summary>
    ''' Single row lookup by sn through GetClassFromReader.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassMaterialLog
        Dim SqlStr As String = String.Format("select *  from   materialLog where sn={0}", sn)
        Return GetClassFromReader(sqlCon, SqlStr, String.Format("{0}_ GetClassBySn", tag))
    End Function
    ''' <summary>
    ''' A log has no text key; like the other managers without one, the String lookup finds nothing.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassMaterialLog Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Private Integer overload that satisfies the interface by routing to GetClassBySn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassMaterialLog Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Newest row by createDate whose creator text equals centersn.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassMaterialLog Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetLast
        Dim SqlStr As String = String.Format("select top 1 *  from   materialLog where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, SqlStr, String.Format("{0}_ GetLast", tag))
    End Function

    ''' <summary>
    ''' All materialLog rows recorded against one material sn.
    ''' </summary>
    Public Function GetListByMaterialSn(sqlCon As IDbConnection, materialSn As Integer) As List(Of ClassMaterialLog)
        Dim SqlStr As String = String.Format("select *  from   materialLog where materialSn={0}", materialSn)
        Return GetListFromReader(sqlCon, SqlStr, String.Format("{0}_ GetListByMaterialSn", tag))
    End Function
    ''' <summary>
    ''' The interface's Integer list lookup resolves to the materialSn query.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, materialSn As Integer) As List(Of ClassMaterialLog) Implements InterfaceSqlCommonNew(Of ClassMaterialLog).GetListByFlag
        Return GetListByMaterialSn(sqlCon, materialSn)
    End Function
End Class
''' <summary>
''' One materialLog row. Its property names match the columns written by ClassMaterialLogManager.
''' </summary>
Public Class ClassMaterialLog

    ''' <summary>
    ''' Defaults to -1 and is written into SQL unquoted, so an unset borrower is stored as -1.
    ''' </summary>
    Public Property borrowerId As Integer = -1

    Public Property borrower As String = ""
    Public Property mtType As EnumMaterialToolType
    Public Property createDate As Date = Now

    Public Property creator As String = ""

    Public Property sn As Integer

    Public Property materialId As String = ""

    Public Property materialName As String = ""

    Public Property outCount As Decimal

    Public Property unit As String = ""

    ''' <summary>
    ''' The matching column is bracketed as [use] in the SQL, because USE is a reserved word in SQL
    ''' Server.
    ''' </summary>
    Public Property use As String = ""

    ''' <summary>
    ''' Defaults to the creation time. Insert and Update write it as text produced by Trim.
    ''' </summary>
    Public Property returnDate As Date = Now

    Public Property cardId As String = ""

    Public Property isReturn As Boolean

    Public Property materialSn As Integer
End Class
End Namespace
