' Reads and writes rows of the driverRoadTransCard table as ClassDriverRoadTransCard objects,
' building each SQL statement as text and handing it to NetLibrary.ModuleSql to execute or to read
' rows. Insert, Update, UpdateByColumn and Delete return the executor's result, or -1 after
' logging an exception through ClassMyLog with a class-and-method tag. Read methods pass the same
' kind of tag to the ModuleSql readers. Private integer overloads route the interface's
' GetListByFlag and GetClassByFlag to the center-number list and the sn lookup. Text values are
' trimmed and have single quotes doubled by SqlText before they go inside quoted literals.
Imports CommonDll
Imports NetLibrary
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.SqlClient

''' <summary>
''' 司机车辆证件数据库操作
''' </summary>
''' <remarks></remarks>
Public Class ClassDriverRoadTransCardManager
    Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard)

    ''' <summary>
    ''' Every list query in this class ends here, passing a tag that names the calling method in the
    ''' same form used for exception logs.
    ''' </summary>
    Public Function GetListFromReader(ByVal sqlConn As System.Data.IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As System.Collections.Generic.List(Of ClassDriverRoadTransCard) Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetListFromReader
        Return NetLibrary.ModuleSql.GetListFromDataReader(Of ClassDriverRoadTransCard)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' GetClassById and GetLast go through this overload, while the vehicle, transport-number and
    ''' card-number lookups call ModuleSql directly with the same kind of arguments.
    ''' </summary>
    Public Function GetClassFromReader(ByVal sqlConn As System.Data.IDbConnection, ByVal cmdTxt As String, ByVal tag As String) As ClassDriverRoadTransCard Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassDriverRoadTransCard)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Overload for a reader the caller already holds; the tag is fixed to this method's name.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassDriverRoadTransCard Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetClassFromReader
        Return NetLibrary.ModuleSql.GetClassFromDataReader(Of ClassDriverRoadTransCard)(r, "ClassDriverRoadTransCardManager_ " & "GetClassFromReader")
    End Function
    ''' <summary>
    ''' 插入司机车辆证件
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverRoadTransCard) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).Insert
        Try
            Dim classCur As ClassDriverRoadTransCard
            classCur = t
            ' sn is not in the column list, and createDate is filled from Now at insert time, so
            ' t.createDate is ignored; dates are written in their default current-culture text
            ' form inside quotes, and vehiclesn is the only unquoted value.
            Dim cmd As String = _
            String.Format("INSERT INTO driverRoadTransCard" & vbCrLf & _
            "                (name, vehicleNo, vehicleType, weightSit, size, cardDepart, transNo," & vbCrLf & _
            "cardSignDate, cardNo, creator, createDate, memo,photo1, photo2, photo3,valideDate,vehiclesn)" & vbCrLf & _
            "VALUES   ('{0}','{1}','{2}','{3}','{4}','{5}','{6}'," & vbCrLf & _
            "'{7}','{8}','{9}','{10}','{11}','{12}', '{13}', '{14}'," & vbCrLf & _
            "'{15}',{16})", SqlText(classCur.name), SqlText(classCur.vehicleNo), SqlText(classCur.vehicleType), SqlText(classCur.weightSit), SqlText(classCur.size), SqlText(classCur.cardDepart), SqlText(classCur.transNo), Trim(classCur.cardSignDate), SqlText(classCur.cardNo), SqlText(classCur.creator), Now, SqlText(classCur.memo), SqlText(classCur.photo1), SqlText(classCur.photo2), SqlText(classCur.photo3), classCur.valideDate, classCur.vehiclesn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager_ " & "Insert")
        End Try
        ' Reached only after an exception has been logged; a normal run returns the executor's
        ' result above.
        Return -1
    End Function

    ''' <summary>
    ''' 更新司机车辆证件
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverRoadTransCard) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).Update
        Try
            Dim classCur As ClassDriverRoadTransCard
            classCur = t
            ' Rewrites every column of the row whose sn equals t.sn, and createDate is reset to
            ' Now rather than kept; if no row has that sn, the statement changes nothing.
            Dim cmd As String = _
            String.Format("UPDATE  driverRoadTransCard" & vbCrLf & _
            "SET         name ='{0}', vehicleNo ='{1}', vehicleType ='{2}', weightSit ='{3}', " & vbCrLf & _
            "size ='{4}', cardDepart ='{5}', transNo ='{6}', cardSignDate ='{7}'," & vbCrLf & _
            "cardNo ='{8}', creator ='{9}',createDate ='{10}', memo ='{11}',photo1 ='{12}', " & vbCrLf & _
            "photo2 ='{13}',photo3 ='{14}',valideDate='{15}',vehiclesn={16}  where sn={17}", _
                SqlText(classCur.name), SqlText(classCur.vehicleNo), SqlText(classCur.vehicleType), SqlText(classCur.weightSit), SqlText(classCur.size), SqlText(classCur.cardDepart), SqlText(classCur.transNo), Trim(classCur.cardSignDate), SqlText(classCur.cardNo), SqlText(classCur.creator), Now, SqlText(classCur.memo), SqlText(classCur.photo1), SqlText(classCur.photo2), SqlText(classCur.photo3), classCur.valideDate, classCur.vehiclesn, classCur.sn)

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager_ " & "Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新某列
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="colName"></param>
    ''' <param name="colVal"></param>
    ''' <param name="sn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateByColumn(ByVal sqlCon As System.Data.IDbConnection, ByVal colName As String, ByVal colVal As String, ByVal sn As Integer) As Integer
        Try
            ' Looks the name up among the card's public instance properties and ignores case, so
            ' "VEHICLENO" resolves to vehicleNo and the property's own spelling becomes the
            ' bracketed column; an unmatched name throws, is logged below and yields -1.
            Dim colProp As System.Reflection.PropertyInfo = GetType(ClassDriverRoadTransCard).GetProperty(colName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)
            If colProp Is Nothing Then
                Throw New ArgumentException("Unknown column: " & colName, "colName")
            End If
            ' The value is always sent as a quoted string literal, even for sn, vehiclesn or date
            ' columns, so any conversion is left to the database.
            Dim cmdTxt As String = String.Format("UPDATE  driverRoadTransCard SET [{0}] ='{1}'  where sn={2}", colProp.Name, SqlText(colVal), sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager_ " & "UpdateByColumn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除司机车辆证件
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverRoadTransCard) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).Delete
        Try
            ' Only t.sn is read; the other fields of t play no part in which row is removed.
            Dim cmd As String = _
            String.Format("delete from driverRoadTransCard where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager_ " & "Delete")
        End Try
        Return -1
    End Function
    Public Function DeleteByFlag(sqlCon As System.Data.IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).DeleteByFlag
        Return -1
    End Function
    ''' <summary>
    ''' 获取service结点所属单位所管车辆司机
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByCentersnWithVehicleLink(sqlCon As System.Data.IDbConnection, centersn As Integer) As List(Of ClassDriverRoadTransCard)
        ' With centersn = -1, every card whose vehiclesn matches a Vehicle row is returned; the
        ' inner join drops cards with no matching vehicle.
        Dim cmd As String = _
        "SELECT   driverRoadTransCard.* " & vbCrLf & _
        "FROM      driverRoadTransCard INNER JOIN" & vbCrLf & _
        "                Vehicle ON driverRoadTransCard.vehicleSn = Vehicle.VehicleSN"
        If centersn <> -1 Then
            ' Otherwise the join also goes through _Grouping and keeps rows for that CenterSN; a
            ' vehicle listed more than once in _Grouping for the same center yields the card once
            ' per listing.
            cmd = String.Format("SELECT   driverRoadTransCard.*" & vbCrLf & _
                            "FROM      driverRoadTransCard INNER JOIN" & vbCrLf & _
                            "                Vehicle ON driverRoadTransCard.vehicleSn = Vehicle.VehicleSN INNER JOIN" & vbCrLf & _
                            "                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN" & vbCrLf & _
                " where  _Grouping.CenterSN={0}", centersn)
        End If
        Return GetListFromReader(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetListByCentersnWithVehicleLink")
    End Function
    ''' <summary>
    ''' Private, so it can only be reached through InterfaceSqlCommonNew; the integer argument is
    ''' treated as a center number.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As System.Data.IDbConnection, centersn As Integer) As System.Collections.Generic.List(Of ClassDriverRoadTransCard) Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetListByFlag
        Return GetListByCentersnWithVehicleLink(sqlCon, centersn)
    End Function
    Public Function GetListByFlag(sqlCon As System.Data.IDbConnection, flag As String) As System.Collections.Generic.List(Of ClassDriverRoadTransCard) Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据车辆车牌获取目标
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="vehicleNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByVehicleNo(ByVal sqlCon As System.Data.IDbConnection, ByVal vehicleNo As String) As ClassDriverRoadTransCard
        ' Exact match on the trimmed plate text; GetClassFromDataReader decides what comes back
        ' when no row or several rows match.
        Dim cmd As String = _
            String.Format("select * from driverRoadTransCard where vehicleNo='{0}'", SqlText(vehicleNo))
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverRoadTransCard)(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetClassByVehicleNo")
    End Function
    ''' <summary>
    ''' 根据运政号获取目标
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="transNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByTransNo(ByVal sqlCon As System.Data.IDbConnection, ByVal transNo As String) As ClassDriverRoadTransCard
        ' Same pattern as GetClassByVehicleNo, keyed on transNo.
        Dim cmd As String = _
            String.Format("select * from driverRoadTransCard where transNo='{0}'", SqlText(transNo))
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverRoadTransCard)(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetClassByTransNo")
    End Function

    ''' <summary>
    ''' 根据卡号获取目标
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="cardNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal cardNo As String) As ClassDriverRoadTransCard Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetClassByFlag
        ' This is the string form of the interface's GetClassByFlag, matching on cardNo; its log
        ' tag reads GetClassByCardNo instead of the method's own name.
        Dim cmd As String = _
            String.Format("select * from driverRoadTransCard where cardNo='{0}'", SqlText(cardNo))
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverRoadTransCard)(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetClassByCardNo")
    End Function
    ''' <summary>
    ''' 使用唯一编号获取司机车辆证件
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassById(ByVal sqlCon As System.Data.IDbConnection, ByVal id As Integer) As ClassDriverRoadTransCard
        ' id is an Integer, so it is formatted straight into the where clause without quotes.
        Dim cmd As String = _
            String.Format("select * from driverRoadTransCard where sn={0}", id)
        Return GetClassFromReader(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetClassById")
    End Function
    ''' <summary>
    ''' Integer form of the interface's GetClassByFlag, with the value treated as the sn key.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As System.Data.IDbConnection, id As Integer) As ClassDriverRoadTransCard Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function
    ''' <summary>
    ''' 根据条件获取目标列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="name"></param>
    ''' <param name="cardNo"></param>
    ''' <param name="vehicleNo"></param>
    ''' <param name="vehicleType"></param>
    ''' <param name="transNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListBy(ByVal sqlCon As System.Data.IDbConnection, ByVal name As String, ByVal cardNo As String, ByVal vehicleNo As String, ByVal vehicleType As String, ByVal transNo As String, endDate As Date) As List(Of ClassDriverRoadTransCard)
        Try
            ' Each text filter goes through FormatQueryPara first; after that, a zero-length value
            ' leaves that filter out of the query.
            name = FormatQueryPara(name)
            cardNo = FormatQueryPara(cardNo)
            vehicleNo = FormatQueryPara(vehicleNo)
            transNo = FormatQueryPara(transNo)
            vehicleType = FormatQueryPara(vehicleType)
            '拼接SQL查询语句
            Dim cmd As String = "select * from driverRoadTransCard"
            Dim listCon As New List(Of String)
            ' Each non-empty filter becomes a contains match; for example, name "Li" adds name
            ' like '%Li%'.
            If name.Length > 0 Then
                listCon.Add(String.Format(" name like '%{0}%'", name))
            End If
            If cardNo.Length > 0 Then
                listCon.Add(String.Format(" cardNo like '%{0}%'", cardNo))
            End If

            If vehicleNo.Length > 0 Then
                listCon.Add(String.Format(" vehicleNo like '%{0}%'", vehicleNo))
            End If
            If transNo.Length > 0 Then
                listCon.Add(String.Format(" transNo like '%{0}%'", transNo))
            End If
            If vehicleType.Length > 0 Then
                listCon.Add(String.Format(" vehicleType like '%{0}%'", vehicleType))
            End If
            ' The year turns the expiry bound on or off: Date.MinValue or any date in 1970 or
            ' earlier disables it, and a later date keeps cards whose valideDate is on or before
            ' it.
            If endDate.Year > 1970 Then
                listCon.Add(String.Format(" valideDate <= '{0}'", endDate))
            End If
            If listCon.Count > 0 Then
                ' Fragments are joined with "and"; with no filters at all, the where clause is
                ' omitted and the whole table is returned.
                cmd = String.Format("{0} where {1}", cmd, String.Join("and", listCon))
            End If
            '执行sql语句获取列表
            Return GetListFromReader(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetListBy")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager_ " & "GetListBy")
        End Try
        ' Nothing, not an empty list, is returned after a logged exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' 查询即将过期证件车辆列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centerSn">行政单位</param>
    ''' <param name="endDays">过期天数</param>
    ''' <returns>司机车辆模型列表</returns>
    ''' <remarks></remarks>
    Public Function GetEndServiceList(ByVal sqlCon As System.Data.IDbConnection, ByVal centerSn As Integer, ByVal endDays As Integer) As List(Of ClassDriverRoadTransCard)
        ' valideDate must lie between the server's clock and endDays days after it. With
        ' endDays = 30, this keeps cards not yet expired that expire within the next 30 days.
        Dim cmd As String = _
            String.Format("SELECT   driverRoadTransCard.*,UserInfo.company " & vbCrLf & _
            "FROM      driverRoadTransCard INNER JOIN" & vbCrLf & _
            "                Vehicle ON driverRoadTransCard.vehiclesn = Vehicle.VehicleSN INNER JOIN" & vbCrLf & _
            "                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn" & vbCrLf & _
            " where driverRoadTransCard.valideDate >=getdate() and driverRoadTransCard.valideDate <= DATEADD(day,{0},getdate())", endDays)
        ' centerSn = -1 keeps every center; any other value also requires UserInfo.Centersn to
        ' equal it.
        If centerSn <> -1 Then
            cmd = String.Format("SELECT   driverRoadTransCard.*,UserInfo.company " & vbCrLf & _
            "FROM      driverRoadTransCard INNER JOIN" & vbCrLf & _
            "                Vehicle ON driverRoadTransCard.vehiclesn = Vehicle.VehicleSN INNER JOIN" & vbCrLf & _
            "                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn" & vbCrLf & _
            " where driverRoadTransCard.valideDate >=getdate() and driverRoadTransCard.valideDate <= DATEADD(day,{0},getdate()) and UserInfo.Centersn={1}", endDays, centerSn)
        End If
        ' Both forms select UserInfo.company beside the card columns, which matches the card's
        ' company property; cards whose vehicle has no UserInfo row through srcCentersn are
        ' dropped by the inner join.
        Return GetListFromReader(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetEndServiceList")
    End Function

    ''' <summary>
    ''' 根据单位编号获取最新一个证件
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLast(ByVal sqlCon As System.Data.IDbConnection, ByVal centersn As Integer) As ClassDriverRoadTransCard Implements InterfaceSqlCommonNew(Of ClassDriverRoadTransCard).GetLast
        ' centersn is compared with the creator text, so centersn 12 gives creator='12'; of those
        ' rows, the one with the latest createDate is returned.
        Dim cmd As String = _
            String.Format("select top 1 * from driverRoadTransCard where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, cmd, "ClassDriverRoadTransCardManager_ " & "GetLast")
    End Function

    ''' <summary>
    ''' 去除首尾空格并转义单引号
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SqlText(ByVal value As String) As String
        ' VB's Trim turns Nothing into an empty string before quotes are doubled, so " it's 5 "
        ' becomes it''s 5, which reads back as it's 5 inside the surrounding quotes.
        Return Trim(value).Replace("'", "''")
    End Function

End Class
