' Builds SQL text for the driverVehicleLicense table and hands it to ModuleSql helpers, which
' either read rows into ClassDriverVehicleLicense objects or run insert, update and delete
' statements. Every statement is a formatted string. Text values pass through Trim and EscapeSql,
' and the column name in UpdateByColumn passes through QuoteIdentifier. Insert, Update,
' UpdateByColumn and Delete catch exceptions, log them with a method tag through ClassMyLog, and
' return -1. The interface members GetListByFlag and the Integer GetClassByFlag forward to
' GetListByCentersnWithVehicleLink and GetClassById, and a center number of -1 selects the
' unfiltered query in the center-based lookups.
Imports CommonDll
Imports NetLibrary
Public Class ClassDriverVehicleLicenseManager
    Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense)

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal, and turns Nothing
    ''' into an empty string; for example O'Brien becomes O''Brien.
    ''' </summary>
    Private Shared Function EscapeSql(s As String) As String
        Return If(s, String.Empty).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Trims the name, doubles any closing bracket and wraps the result in square brackets so it
    ''' stays one identifier; for example " memo " gives [memo] and a]b gives [a]]b].
    ''' </summary>
    Private Shared Function QuoteIdentifier(name As String) As String
        Return "[" & If(name, String.Empty).Trim().Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' The tag is passed through to ModuleSql so the helper can identify which caller ran the
    ''' query.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDriverVehicleLicense) Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetListFromReader
        Return ModuleSql.GetListFromDataReader(Of ClassDriverVehicleLicense)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDriverVehicleLicense Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverVehicleLicense)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps a row from a reader the caller already holds, using a fixed tag that names this method.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDriverVehicleLicense Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetClassFromReader
        Return ModuleSql.GetClassFromDataReader(Of ClassDriverVehicleLicense)(r, "ClassDriverVehicleLicenseManager_ GetClassFromReader")
    End Function


    ''' <summary>
    ''' The column list omits sn. The result is whatever SqlExecuteNonQuery returns, or -1 if
    ''' building or running the statement throws.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverVehicleLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).Insert

        Try

            Dim v = t

            ' Placeholders 0 to 18 are wrapped in quotes, while {19} (vehiclesn) is not, so it
            ' must format as a number. createDate takes Now instead of a value from t. valideDate
            ' and lastCheckDate are inserted as they format, without Trim or EscapeSql.
            Dim txt As String = String.Format("INSERT INTO driverVehicleLicense
                (plateNo, vehicleType, owner, address, useCharacter, model, vin, 
engineNo, registerDate, issueDate, creator, 
                createDate, photo1, photo2, photo3, photo4, memo,valideDate,lastCheckDate,vehiclesn)
VALUES   ('{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}',
'{7}', '{8}', '{9}', '{10}',
'{11}', '{12}', '{13}', '{14}', '{15}', '{16}','{17}','{18}',{19})",
           EscapeSql(Trim(v.plateNo)),
           EscapeSql(Trim(v.vehicleType)),
           EscapeSql(Trim(v.owner)),
           EscapeSql(Trim(v.address)),
           EscapeSql(Trim(v.useCharacter)),
           EscapeSql(Trim(v.model)),
           EscapeSql(Trim(v.vin)),
           EscapeSql(Trim(v.engineNo)),
           EscapeSql(Trim(v.registerDate)),
           EscapeSql(Trim(v.issueDate)),
            EscapeSql(Trim(v.creator)),
           Now,
           EscapeSql(Trim(v.photo1)),
           EscapeSql(Trim(v.photo2)),
           EscapeSql(Trim(v.photo3)),
           EscapeSql(Trim(v.photo4)),
           EscapeSql(Trim(v.memo)),
           v.valideDate,
           v.lastCheckDate, v.vehiclesn)

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverVehicleLicenseManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every listed column of the row whose sn equals t.sn, so a field left empty on t
    ''' replaces the stored value with empty text. createDate is set to Now here too. Returns -1 on
    ''' any exception.
    ''' </summary>
    Public Function Update(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverVehicleLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).Update
        Try
            Dim v = t
            ' Uses the same value order as Insert, with t.sn appended as {20} for the where
            ' clause. Both {19} and {20} are unquoted numbers.
            Dim txt As String = String.Format("UPDATE  driverVehicleLicense
SET         plateNo ='{0}', vehicleType ='{1}', owner ='{2}', address ='{3}', 
useCharacter ='{4}', model ='{5}', vin ='{6}', engineNo ='{7}', registerDate ='{8}',
issueDate ='{9}', creator ='{10}', createDate ='{11}', photo1 ='{12}', photo2 ='{13}', 
photo3 ='{14}', photo4 ='{15}', memo ='{16}',valideDate='{17}',lastCheckDate='{18}',
vehiclesn={19} where sn={20}",
         EscapeSql(Trim(v.plateNo)),
           EscapeSql(Trim(v.vehicleType)),
           EscapeSql(Trim(v.owner)),
           EscapeSql(Trim(v.address)),
           EscapeSql(Trim(v.useCharacter)),
           EscapeSql(Trim(v.model)),
           EscapeSql(Trim(v.vin)),
           EscapeSql(Trim(v.engineNo)),
           EscapeSql(Trim(v.registerDate)),
           EscapeSql(Trim(v.issueDate)),
            EscapeSql(Trim(v.creator)),
           Now,
           EscapeSql(Trim(v.photo1)),
           EscapeSql(Trim(v.photo2)),
           EscapeSql(Trim(v.photo3)),
           EscapeSql(Trim(v.photo4)),
           EscapeSql(Trim(v.memo)),
           v.valideDate,
           v.lastCheckDate, v.vehiclesn, v.sn)

            Return ModuleSql.SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverVehicleLicenseManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes a single text column of one row, and the value is always quoted. For example,
    ''' colName "memo", colVal " ok " and sn 5 give UPDATE DriverVehicleLicense SET [memo] ='ok'
    ''' where sn=5.
    ''' </summary>
    Public Function UpdateByColumn(ByVal sqlCon As System.Data.IDbConnection, ByVal colName As String, ByVal colVal As String, ByVal sn As Integer) As Integer
        Try

            Dim txt As String = String.Format("UPDATE  DriverVehicleLicense SET {0} ='{1}'  where sn={2}", QuoteIdentifier(colName), EscapeSql(Trim(colVal)), sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverVehicleLicenseManager_ UpdateByColumn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is read from the object, so a caller needs just the key to be set.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As System.Data.IDbConnection, ByVal t As ClassDriverVehicleLicense) As Integer Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).Delete
        Try
            Dim txt As String = String.Format("delete from DriverVehicleLicense where sn={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, txt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverVehicleLicenseManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' With centersn -1, returns each license whose vehicleSn matches a Vehicle row. Any other
    ''' value also joins _Grouping and keeps only rows for that CenterSN. The query is sent without
    ''' a try block, so any exception handling is left to ModuleSql.
    ''' </summary>
    Public Function GetListByCentersnWithVehicleLink(ByVal sqlCon As System.Data.IDbConnection, ByVal centersn As Integer) As List(Of ClassDriverVehicleLicense)

        Dim txt As String = "SELECT   driverVehicleLicense.* 
FROM      driverVehicleLicense INNER JOIN
                Vehicle ON driverVehicleLicense.vehicleSn = Vehicle.VehicleSN"
        If centersn <> -1 Then
            txt = String.Format("SELECT   driverVehicleLicense.* 
FROM      driverVehicleLicense INNER JOIN
                Vehicle ON driverVehicleLicense.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN
where _Grouping.CenterSN={0}", centersn)
        End If
        Return GetListFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetListByCentersnWithVehicleLink")

    End Function

    ''' <summary>
    ''' Private interface implementation that forwards the flag to the center-based vehicle lookup.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassDriverVehicleLicense) Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetListByFlag
        Return GetListByCentersnWithVehicleLink(sqlCon, centersn)
    End Function

    ''' <summary>
    ''' Matches engineNo exactly. The argument is escaped but not trimmed, unlike the values written
    ''' by Insert and Update, so surrounding spaces will prevent a match.
    ''' </summary>
    Public Function GetClassByFlag(sqlCon As IDbConnection, engineNo As String) As ClassDriverVehicleLicense Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetClassByFlag
        Dim txt As String = String.Format("select * from DriverVehicleLicense where engineNo='{0}'", EscapeSql(engineNo))
        Return GetClassFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetClassByEngineNo")
    End Function

    ''' <summary>
    ''' Exact match on vin. The argument is escaped but not trimmed.
    ''' </summary>
    Public Function GetClassByVin(sqlCon As IDbConnection, vin As String) As ClassDriverVehicleLicense
        Dim txt As String = String.Format("select * from DriverVehicleLicense where vin='{0}'", EscapeSql(vin))
        Return GetClassFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetClassByvin")
    End Function

    ''' <summary>
    ''' Exact match on plateNo. The argument is escaped but not trimmed.
    ''' </summary>
    Public Function GetClassByPlateNo(sqlCon As IDbConnection, plateNo As String) As ClassDriverVehicleLicense
        Dim txt As String = String.Format("select * from DriverVehicleLicense where plateNo='{0}'", EscapeSql(plateNo))
        Return GetClassFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetClassByplateNo")
    End Function

    ''' <summary>
    ''' id is an Integer, so it is formatted without quotes.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, id As Integer) As ClassDriverVehicleLicense
        Dim txt As String = String.Format("select * from DriverVehicleLicense where sn={0}", id)
        Return GetClassFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetClassById")
    End Function

    ''' <summary>
    ''' The Integer overload of the interface flag lookup resolves by sn, while the String overload
    ''' above matches the engine number.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, id As Integer) As ClassDriverVehicleLicense Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetClassByFlag
        Return GetClassById(sqlCon, id)
    End Function

    ''' <summary>
    ''' Each non-empty text argument adds a substring LIKE condition, and the conditions are joined
    ''' by "and". For example, owner "Li" and plateNo "A1" yield: select * from DriverVehicleLicense
    ''' where  owner like '%Li%'and plateNo like '%A1%'. Returns Nothing if anything throws.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, owner As String, address As String, plateNo As String, vehicleType As String, model As String, endDate As Date, useCharacter As String, vin As String, engineNo As String) As List(Of ClassDriverVehicleLicense)
        Try
            ' The FormatQueryPara results are read with .Length below. A Nothing result would
            ' therefore throw, be logged, and make the method return Nothing.
            owner = FormatQueryPara(owner)
            address = FormatQueryPara(address)
            plateNo = FormatQueryPara(plateNo)
            model = FormatQueryPara(model)
            vehicleType = FormatQueryPara(vehicleType)
            useCharacter = FormatQueryPara(useCharacter)
            vin = FormatQueryPara(vin)
            engineNo = FormatQueryPara(engineNo)
            Dim txt As String = "select * from DriverVehicleLicense"

            Dim cols As New List(Of String)
            If owner.Length > 0 Then
                cols.Add(String.Format(" owner like '%{0}%'", owner))
            End If
            If address.Length > 0 Then
                cols.Add(String.Format(" address like '%{0}%'", address))
            End If

            If plateNo.Length > 0 Then
                cols.Add(String.Format(" plateNo like '%{0}%'", plateNo))
            End If

            If model.Length > 0 Then
                cols.Add(String.Format(" model like '%{0}%'", model))
            End If

            If vehicleType.Length > 0 Then
                cols.Add(String.Format(" vehicleType like '%{0}%'", vehicleType))
            End If

            If useCharacter.Length > 0 Then
                cols.Add(String.Format(" useCharacter like '%{0}%'", useCharacter))
            End If

            If vin.Length > 0 Then
                cols.Add(String.Format(" vin like '%{0}%'", vin))
            End If

            If engineNo.Length > 0 Then
                cols.Add(String.Format(" engineNo like '%{0}%'", engineNo))
            End If

            ' An endDate in year 1970 or earlier, including the default Date value in year 1, adds
            ' no date filter. A later date keeps rows whose valideDate is on or before it.
            If endDate.Year > 1970 Then
                cols.Add(String.Format(" valideDate <= '{0}'", endDate))
            End If

            ' With no conditions collected, the whole table is returned.
            If cols.Count > 0 Then
                txt = String.Format("{0} where {1}", txt, String.Join("and", cols))
            End If

            Return GetListFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetListBy")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverVehicleLicenseManager_ GetListBy")
        End Try
        ' Reached only after a logged exception. Callers get Nothing rather than an empty list and
        ' must check for it.
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins Vehicle and then UserInfo on srcCentersn to add the company column. Keeps rows where
    ''' issueDate plus endDays days is today or later. With endDays 30, a license issued 10 days ago
    ''' is kept because the sum falls 20 days ahead, and one issued 40 days ago is dropped. centerSn
    ''' -1 skips the center filter.
    ''' </summary>
    Public Function GetEndServiceList(sqlCon As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassDriverVehicleLicense)
        Dim txt As String = String.Format("SELECT   driverVehicleLicense.*,UserInfo.company 
FROM      driverVehicleLicense INNER JOIN
                Vehicle ON driverVehicleLicense.vehiclesn = Vehicle.VehicleSN INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
 where DATEADD(day,{0},driverVehicleLicense.issueDate) >=getdate()", endDays)
        If centerSn <> -1 Then
            txt = String.Format("SELECT   driverVehicleLicense.*,UserInfo.company 
FROM      driverVehicleLicense INNER JOIN
                Vehicle ON driverVehicleLicense.vehiclesn = Vehicle.VehicleSN INNER JOIN
                UserInfo ON Vehicle.srcCentersn = UserInfo.Centersn
 where DATEADD(day,{0},driverVehicleLicense.issueDate) >=getdate() and UserInfo.Centersn={1}", endDays, centerSn)
        End If
        Return GetListFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetEndServiceList")
    End Function

    ''' <summary>
    ''' Returns the row with the latest createDate whose creator text equals centersn written as
    ''' text; for example centersn 12 gives creator='12'.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDriverVehicleLicense Implements InterfaceSqlCommonNew(Of ClassDriverVehicleLicense).GetLast
        Dim txt As String = String.Format("select top 1 * from DriverVehicleLicense where creator='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, txt, "ClassDriverVehicleLicenseManager_ GetLast")
    End Function


End Class
