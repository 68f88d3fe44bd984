' Holds one vehicle insurance record and the data-access class that reads and writes it in the
' vehicleBaoXian table. ClassVehicleBaoXian is the row object. ClassVehicleBaoXianManager builds
' SQL text with String.Format, sends writes through ModuleSql.SqlExecuteNonQuery and turns query
' results into ClassVehicleBaoXian objects through ModuleSql's generic reader helpers. Text values
' are trimmed and have single quotes doubled before they go inside quoted literals, while integer
' keys are inserted unquoted. Some interface members are implemented privately and forward to
' public methods.
Imports NetLibrary
Imports CommonDll

Public Class ClassVehicleBaoXian
    Implements IVehicleBaoXian
    ''' <summary>
    ''' This is not part of IVehicleBaoXian and is never written by Insert or Update. Of the queries
    ''' here, only GetEndServiceList selects a column with this name, UserInfo.company.
    ''' </summary>
    Public Property company As String=""

#Region "对象"
    ''' <summary>
    ''' 序列号 sn
    ''' </summary>
    ''' <remarks></remarks>
    Public Property sn As Integer
    ''' <summary>
    ''' 车辆sn
    ''' </summary>
    ''' <remarks></remarks>
    Public Property vehiclesn As Integer Implements IVehicleBaoXian.vehiclesn
    Public Property bBaoXianRen As String="" Implements IVehicleBaoXian.bBaoXianRen

    ''' <summary>
    ''' 保险开始日期
    ''' </summary>
    ''' <remarks></remarks>
    Public Property bxBeginDate As Date = Now Implements IVehicleBaoXian.bxBeginDate

    ''' <summary>
    ''' 保险结束日期
    ''' </summary>
    ''' <remarks></remarks>
    Public Property bxEndDate As Date = Now Implements IVehicleBaoXian.bxEndDate
    
    ''' <summary>
    ''' 保险人身份证号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property bBaoXianCardId As String="" Implements IVehicleBaoXian.bBaoXianCardId


    Public Property bxCompany As String="" Implements IVehicleBaoXian.bxCompany


    '机动车保单
    Public Property jdcBaoDan As String="" Implements IVehicleBaoXian.jdcBaoDan
    Public Property jqxBaoDan As String="" Implements IVehicleBaoXian.jqxBaoDan


    ''' <summary>
    ''' 机动车保险照片
    ''' </summary>
    ''' <remarks></remarks>
    Public Property jdcPhoto As String="" Implements IVehicleBaoXian.jdcPhoto
    ''' <summary>
    ''' 交强险照片
    ''' </summary>
    ''' <remarks></remarks>
    Public Property jqxPhoto As String="" Implements IVehicleBaoXian.jqxPhoto

    ''' <summary>
    ''' 创建日期
    ''' </summary>
    ''' <remarks></remarks>
    Public Property createDate As Date = Now Implements IVehicleBaoXian.createDate
#End Region
End Class
Public Class ClassVehicleBaoXianManager
    Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian)
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) _
        As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListFromReader
        ' The tag argument is not passed on; the fixed label is handed to ModuleSql instead, so
        ' every call through this method reports under the same name.
        Return ModuleSql.GetListFromDataReader(Of ClassVehicleBaoXian) _
            (sqlConn, cmdTxt, "ClassVehicleBaoXianManager_ GetListFromReader")
    End Function
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) _
        As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassVehicleBaoXian) _
            (sqlConn, cmdTxt, "ClassVehicleBaoXianManager_ GetClassFromReader")
    End Function
    Public Function GetClassFromReader(r As IDataReader) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassVehicleBaoXian)(r, "ClassVehicleBaoXianManager_ GetClassFromReader")
    End Function

   
    Public Function Insert(sqlCon As System.Data.IDbConnection, t As ClassVehicleBaoXian) As Integer Implements InterfaceSqlCommonNew(of ClassVehicleBaoXian).Insert
        Dim vhccomputer = t
        ' sn is absent from the column list, so its value comes from the database, and createDate
        ' is written from Now, so t.createDate is ignored. Dates go through Trim, which turns them
        ' into text in the current culture's format before they are quoted. Example: a bxCompany
        ' of " O'Neil " becomes O''Neil inside the literal.
        Dim cmdTxt = _
            String.Format("INSERT INTO vehicleBaoXian
                (vehiclesn, bBaoXianRen, bxBeginDate, bxEndDate, bBaoXianCardId, bxCompany, 
jdcBaoDan, jqxBaoDan, jdcPhoto, jqxPhoto, createDate)
VALUES   ({0},'{1}','{2}','{3}','{4}','{5}',
'{6}','{7}','{8}','{9}','{10}')",
                          vhccomputer.vehiclesn,
                          Replace(Trim(vhccomputer.bBaoXianRen), "'", "''"),
                          Trim(vhccomputer.bxBeginDate),
                          Trim(vhccomputer.bxEndDate),
                          Replace(Trim(vhccomputer.bBaoXianCardId), "'", "''"),
                          Replace(Trim(vhccomputer.bxCompany), "'", "''"),
                          Replace(Trim(vhccomputer.jdcBaoDan), "'", "''"),
                          Replace(Trim(vhccomputer.jqxBaoDan), "'", "''"),
                          Replace(Trim(vhccomputer.jdcPhoto), "'", "''"),
                          Replace(Trim(vhccomputer.jqxPhoto), "'", "''"),
                          Now)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function Update(sqlCon As System.Data.IDbConnection, t As ClassVehicleBaoXian) As Integer _
        Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).Update
        Dim vhccomputer = t
        ' Rewrites every column of the row whose sn matches t.sn, with the same trimming and quote
        ' doubling as Insert. createDate is reset to Now rather than kept from the stored row or
        ' taken from t.
        Dim cmdTxt = _
            String.Format("UPDATE  vehicleBaoXian
SET    vehiclesn ={0}, bBaoXianRen ='{1}', bxBeginDate ='{2}', bxEndDate ='{3}',
bBaoXianCardId ='{4}', bxCompany ='{5}', jdcBaoDan ='{6}', jqxBaoDan ='{7}',
jdcPhoto ='{8}', jqxPhoto ='{9}', createDate ='{10}' where sn={11}",
                          vhccomputer.vehiclesn,
                          Replace(Trim(vhccomputer.bBaoXianRen), "'", "''"),
                          Trim(vhccomputer.bxBeginDate),
                          Trim(vhccomputer.bxEndDate),
                          Replace(Trim(vhccomputer.bBaoXianCardId), "'", "''"),
                          Replace(Trim(vhccomputer.bxCompany), "'", "''"),
                          Replace(Trim(vhccomputer.jdcBaoDan), "'", "''"),
                          Replace(Trim(vhccomputer.jqxBaoDan), "'", "''"),
                          Replace(Trim(vhccomputer.jdcPhoto), "'", "''"),
                          Replace(Trim(vhccomputer.jqxPhoto), "'", "''"),
                          Now, vhccomputer.sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    Public Function Delete(sqlCon As System.Data.IDbConnection, t As ClassVehicleBaoXian) As Integer _
        Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).Delete
        Dim vhccomputer = t
        ' Removes the single row keyed by t.sn; no other property of t is used.
        Dim cmdTxt = _
            String.Format("delete from vehicleBaoXian where sn={0}", vhccomputer.sn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    Public Function DeleteByFlag(sqlCon As IDbConnection, vehiclesn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).DeleteByFlag
        ' Deletes every insurance row for the given vehicle, so zero, one or several rows may go.
        Dim cmdTxt = _
            String.Format("delete from vehicleBaoXian where vehiclesn={0}", vehiclesn)
        Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function
    Public Function GetListByCentersnWithVehicleLink(sqlCon As System.Data.IDbConnection, centersn As Integer) As List(Of ClassVehicleBaoXian)
        Dim cmdTxt As String
        ' With centersn = -1 this unfiltered query is kept. It returns every insurance row whose
        ' vehiclesn matches an existing Vehicle, and the inner join leaves out rows for vehicles
        ' missing from Vehicle.
        cmdTxt = "SELECT   vehicleBaoXian.* " & vbCrLf &
                 "FROM      vehicleBaoXian INNER JOIN" & vbCrLf &
                 "                Vehicle ON vehicleBaoXian.vehiclesn = Vehicle.VehicleSN"
        If centersn <> -1 Then
            ' Any other value adds a join through _Grouping and keeps only vehicles grouped under
            ' that CenterSN. For example, centersn 5 returns rows for vehicles that have a
            ' _Grouping row with CenterSN = 5.
            cmdTxt = String.Format("SELECT   vehicleBaoXian.*" & vbCrLf &
                                   "FROM      vehicleBaoXian INNER JOIN" & vbCrLf &
                                   "                Vehicle ON vehicleBaoXian.vehiclesn = Vehicle.VehicleSN INNER JOIN" & vbCrLf &
                                   "                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN" & vbCrLf &
                                   "where _Grouping.CenterSN={0}", centersn)
        End If
        Return GetListFromReader(sqlCon, cmdTxt, "ClassVehicleBaoXianManager_ GetListByCentersnWithVehicleLink")
    End Function

    Private Function GetListByFlag(sqlCon As System.Data.IDbConnection, centersn As Integer) As List(Of ClassVehicleBaoXian) Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetListByFlag
        ' Private, so this method is reachable only through an InterfaceSqlCommonNew reference. It
        ' returns the same result as the public method.
        Return GetListByCentersnWithVehicleLink(sqlCon, centersn)
    End Function

    Public Function GetClassByFlag(sqlCon As System.Data.IDbConnection, sn As String) As ClassVehicleBaoXian Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetClassByFlag
        ' sn arrives as a string and is placed inside quotes, so the database compares that text
        ' literal with the sn column.
        Dim cmdTxt = String.Format("select * from vehicleBaoXian where sn='{0}'", Replace(sn, "'", "''"))
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassVehicleBaoXianManager_ GetClassBySn")
    End Function
    Public Function GetClassByVehicleSn(sqlCon As System.Data.IDbConnection, vehicleSn As Integer) As ClassVehicleBaoXian 
        ' Looks up by vehiclesn, not sn; the private GetClassByFlag(Integer) overload below
        ' forwards here.
        Dim cmdTxt = String.Format("select * from vehicleBaoXian where vehiclesn={0}", vehicleSn)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassVehicleBaoXianManager_ GetClassByVehicleSn")
    End Function

    Private Function GetClassByFlag(sqlCon As System.Data.IDbConnection, vehicleSn As Integer) As ClassVehicleBaoXian _
        Implements InterfaceSqlCommonNew(Of ClassVehicleBaoXian).GetClassByFlag
        Return Me.GetClassByVehicleSn(sqlCon, vehicleSn)
    End Function

    Public Function UpdateByColumn(sqlCon As System.Data.IDbConnection, colName As String, colVal As String, sn As Integer) As Integer
        Try
            ' The column name is wrapped in square brackets with any ] doubled. The value is
            ' trimmed, has its quotes doubled and is always written as a quoted literal, so the
            ' database must convert it for non-text columns. Example: colName bxCompany, colVal
            ' "A'B" and sn 7 give UPDATE vehicleBaoXian SET [bxCompany] ='A''B' where sn=7.
            Dim cmdTxt = String.Format("UPDATE  vehicleBaoXian SET [{0}] ='{1}'  where sn={2}", Replace(colName, "]", "]]"), Replace(Trim(colVal), "'", "''"),
                                       sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ' Any exception while building or running the statement is logged, and the method then
            ' falls through to return -1.
            WriteException(ex, "ClassVehicleBaoXianManager_ UpdateByColumn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 获取过期的保险
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centerSn"></param>
    ''' <param name="endDays"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEndServiceList(sqlCon As System.Data.IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassVehicleBaoXian)
        Dim cmdTxt As String
        ' DATEADD and getdate are SQL Server functions. A row qualifies when bxEndDate is at most
        ' endDays days after the current server time, with no lower bound. For example, endDays 30
        ' returns policies ending within the next 30 days plus those already ended, and a negative
        ' endDays returns only policies that ended at least that long ago. The join to UserInfo on
        ' Vehicle.srcCentersn supplies the company column.
        cmdTxt = String.Format("SELECT   vehicleBaoXian.*,UserInfo.company " & vbCrLf &
                               "FROM      vehicleBaoXian INNER JOIN" & vbCrLf &
                               "                Vehicle ON vehicleBaoXian.vehiclesn = Vehicle.VehicleSN INNER JOIN" & vbCrLf &
                               "                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn" & vbCrLf &
                               "where vehiclebaoxian.bxendDate <=DATEADD(day,{0},getdate())", endDays)
        If centerSn <> -1 Then
            ' A centerSn other than -1 adds a UserInfo.Centersn filter to the same query.
            cmdTxt = String.Format("SELECT   vehicleBaoXian.*,UserInfo.company " & vbCrLf &
                                   "FROM      vehicleBaoXian INNER JOIN" & vbCrLf &
                                   "                Vehicle ON vehicleBaoXian.vehiclesn = Vehicle.VehicleSN INNER JOIN" & vbCrLf &
                                   "                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn" & vbCrLf &
                                   "where vehiclebaoxian.bxendDate<=DATEADD(day,{0},getdate()) and UserInfo.Centersn={1}", endDays, centerSn)
        End If
        Return GetListFromReader(sqlCon, cmdTxt, "ClassVehicleBaoXianManager_ GetEndServiceList")
    End Function
End Class
