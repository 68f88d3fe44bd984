Imports System.Data
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.ModuleSql

Public Class ClassDriverManagerNew
    Implements InterfaceSqlCommonNew(Of ClassDriver)


    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassDriver) Implements InterfaceSqlCommonNew(Of ClassDriver).GetListFromReader
        ' Delegates to the shared generic reader helper, which runs cmdTxt on sqlConn and maps
        ' each returned row to a ClassDriver; tag labels that query in the helper's exception log
        ' so failures can be told apart.
        Return GetListFromDataReader(Of ClassDriver)(sqlConn, cmdTxt, tag)
    End Function
    ''' <summary>
    ''' Same helper pattern as the list version, but yields a single ClassDriver; GetClassById
    ''' relies on this returning Nothing when the query finds no row, which triggers its fallback
    ''' query.
    ''' </summary>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetClassFromReader
        Return GetClassFromDataReader(Of ClassDriver)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Maps the row the caller's reader is already positioned on, without issuing any query of its
    ''' own.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetClassFromReader
        Return GetClassFromDataReader(Of ClassDriver)(r, "ClassdriverManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal, e.g. O'Neil
    ''' becomes O''Neil; Nothing is passed through unchanged, and String.Format then renders it as
    ''' empty text.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Wraps a column name in square brackets after trimming it, doubling any closing bracket
    ''' inside, e.g. " a]b " becomes [a]]b]; Nothing throws, which UpdateByColumn's Catch turns into
    ''' a -1 result.
    ''' </summary>
    Private Shared Function QuoteSqlIdentifier(name As String) As String
        If name Is Nothing Then Throw New ArgumentNullException("name")
        Return "[" & Trim(name).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Builds one INSERT from the driver's fields and returns SqlExecuteNonQuery's result, or -1
    ''' after logging if anything throws. Text fields are trimmed and quote-escaped, driverPhoto is
    ''' always written as empty, and createDate is stamped with the current time rather than taken
    ''' from t.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassDriver) As Integer Implements InterfaceSqlCommonNew(Of ClassDriver).Insert
        Try
            With t
                ' Converting the enum to Integer first makes String.Format emit the numeric value;
                ' formatting the enum directly would produce its member name, which the unquoted
                ' {12} slot cannot hold.
                Dim status As Integer = .reviewStatus
                ' Placeholder numbers must stay aligned with the argument order below: {11} is Now
                ' and {12} is status, while driverPhoto takes a literal '' with no placeholder.
                ' CenterSN and Vehiclesn are written unquoted as numbers. VehicleNo is escaped but
                ' not trimmed, unlike the other text fields.
                Dim strSql = String.Format(
                "INSERT INTO Driver
                (CenterSN,  DriverName, DriverAddress, DriverMobileTelephone, DriverPhone, 
DriverICCard, DriverZhengShu,DriverCardId, Other, zhengShuOrg, endDate,
driverPhoto, createDate,reviewStatus,reviewSuggestion,reviewPerson,reviewDate,VehicleNo,Vehiclesn)
VALUES   ({0},'{1}','{2}','{3}','{4}',
'{5}','{6}','{7}','{8}','{9}','{10}',
'','{11}',{12},'{13}','{14}','{15}','{16}',{17})",
t.CenterSN, EscapeSqlText(Trim(.DriverName)), EscapeSqlText(Trim(.DriverAddress)), EscapeSqlText(Trim(.DriverMobileTelephone)), EscapeSqlText(Trim(.DriverPhone)),
EscapeSqlText(Trim(.DriverICCard)), EscapeSqlText(Trim(.DriverZhengShu)), EscapeSqlText(Trim(.DriverCardId)),
EscapeSqlText(Trim(.Other)), EscapeSqlText(Trim(.zhengShuOrg)), Trim(.endDate), Now, status, EscapeSqlText(Trim(.reviewSuggestion)), EscapeSqlText(Trim(.reviewPerson)), .reviewDate, EscapeSqlText(.VehicleNo), .Vehiclesn)

                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ Insert")
        End Try

        ' Reached only when the Try block threw, so -1 tells callers the insert failed, as
        ' distinct from a row count.
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose driverId equals t.DriverID, including resetting
    ''' createDate to the current time and driverPhoto to empty. The result follows the same
    ''' convention as Insert: SqlExecuteNonQuery's value, or -1 after a logged exception.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassDriver) As Integer Implements InterfaceSqlCommonNew(Of ClassDriver).Update
        Try
            With t
                Dim status As Integer = .reviewStatus
                ' The argument order here differs from Insert: {16} is Vehiclesn (unquoted) and
                ' {17} is VehicleNo (quoted), with DriverID last as {18} in the WHERE clause. Any
                ' column added must keep these indices in step.
                Dim strSql = String.Format(
                "UPDATE  Driver
SET         CenterSN ={0}, DriverName ='{1}', DriverAddress ='{2}', 
DriverMobileTelephone ='{3}', DriverPhone ='{4}', DriverICCard ='{5}', 
DriverZhengShu ='{6}', DriverCardId ='{7}', Other ='{8}', zhengShuOrg ='{9}',
endDate ='{10}',  driverPhoto ='', createDate ='{11}', reviewStatus={12},reviewSuggestion='{13}',
reviewPerson='{14}',reviewDate='{15}',Vehiclesn={16},VehicleNo='{17}' where driverId={18}",
Trim(t.CenterSN), EscapeSqlText(Trim(.DriverName)), EscapeSqlText(Trim(.DriverAddress)), EscapeSqlText(Trim(.DriverMobileTelephone)), EscapeSqlText(Trim(.DriverPhone)),
EscapeSqlText(Trim(.DriverICCard)), EscapeSqlText(Trim(.DriverZhengShu)), EscapeSqlText(Trim(.DriverCardId)),
EscapeSqlText(Trim(.Other)), EscapeSqlText(Trim(.zhengShuOrg)), Trim(.endDate), Now, status, EscapeSqlText(Trim(.reviewSuggestion)), EscapeSqlText(Trim(.reviewPerson)), .reviewDate, .Vehiclesn, EscapeSqlText(.VehicleNo), .DriverID)

                Return SqlExecuteNonQuery(sqlCon, strSql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ Update")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Sets one named column of one driver to a text value. The column name is bracket-quoted and
    ''' the value trimmed and quote-escaped, so the value is always written as a string literal
    ''' whatever the column's type. Returns -1 if building or running the statement throws.
    ''' </summary>
    Public Function UpdateByColumn(sqlCon As IDbConnection, colName As String, colVal As String, driverId As Integer) As Integer
        Try
            Dim strSql = String.Format(
                "UPDATE  driver SET {0} ='{1}'  where driverId={2}", QuoteSqlIdentifier(colName), EscapeSqlText(Trim(colVal)), driverId)

            Return SqlExecuteNonQuery(sqlCon, strSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ UpdateByColumn")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Only t.DriverID is read; no other field of t affects which row is removed.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassDriver) As Integer Implements InterfaceSqlCommonNew(Of ClassDriver).Delete
        Try


            Dim strSql = String.Format("delete from driver where driverId={0}", t.DriverID)

            Return SqlExecuteNonQuery(sqlCon, strSql)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' A centersn of -1 is the sentinel for all drivers. Any other value, including 0, filters on
    ''' that exact CenterSN.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassDriver)
        Dim strSql = String.Format("SELECT * FROM  Driver  where centersn= {0}", centersn)
        If centersn = -1 Then
            strSql = "SELECT * FROM  Driver "
        End If
        Return GetListFromReader(sqlCon, strSql, "GetListByCentersn")
    End Function

    ''' <summary>
    ''' Private interface implementation that simply forwards to GetListByCentersn, so the -1
    ''' meaning holds through the interface too.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassDriver) Implements InterfaceSqlCommonNew(Of ClassDriver).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    ''' <summary>
    ''' First tries the driver joined with its DriverVehicle row so vehicle columns are populated. A
    ''' driver with no DriverVehicle row yields Nothing from that inner join, so a second query
    ''' reads the bare Driver row. The result is Nothing only if the driver itself does not exist.
    ''' </summary>
    Public Function GetClassById(sqlCon As IDbConnection, driverId As Integer) As ClassDriver
        Dim strSql = String.Format("SELECT   Driver.*,DriverVehicle.*
FROM      Driver INNER JOIN
                DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID
 where Driver.DriverID={0}", driverId)
        Dim c = GetClassFromReader(sqlCon, strSql, "ClassCardIdManager_ GetClassById")
        If c Is Nothing Then
            strSql = String.Format("SELECT   Driver.* FROM      Driver  where Driver.DriverID={0}", driverId)
            c = GetClassFromReader(sqlCon, strSql, "ClassCardIdManager_ GetClassById")
        End If
        Return c
    End Function

    ''' <summary>
    ''' Private interface implementation forwarding to GetClassById, so callers using the interface
    ''' get the same join-then-fallback lookup.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, driverId As Integer) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetClassByFlag
        Return GetClassById(sqlCon, driverId)
    End Function

    ''' <summary>
    ''' Inner joins mean only drivers linked through DriverVehicle to an existing Vehicle appear. A
    ''' driver linked to several vehicles appears once per link, which matters because
    ''' GetDriverByDriverId later picks the first match.
    ''' </summary>
    Public Function GetDriverListWithVehicle(sqlcon As IDbConnection) As List(Of ClassDriver)
        Dim strSql = "SELECT   Driver.*, Vehicle.VehicleNO,Vehicle.TerminalID,vehicle.Vehiclesn 
FROM      Driver INNER JOIN
                DriverVehicle ON Driver.DriverID = DriverVehicle.DriverID INNER JOIN
                Vehicle ON DriverVehicle.VehicleSN = Vehicle.VehicleSN"
        Return GetListFromReader(sqlcon, strSql, "GetDriverListWithVehicle")
    End Function

    ''' <summary>
    ''' Search in three stages. Text, date and status filters go into one query on Driver joined to
    ''' UserInfo. Each non-empty card criterion then appends drivers from its own joined table, so
    ''' the results are a union, not an intersection. Finally, drivers with a vehicle link are
    ''' swapped for their vehicle-joined version. Returns Nothing after logging if anything throws.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, DriverName As String, DriverICCard As String, DriverMobileTelephone As String, DriverPhone As String, DriverAddress As String, endDateBegin As Date, endDateEnd As Date, LicenseNo As String, cardNo As String, qcCardNo As String, reviewStatus As EnumReviewStatus, reviewBeginDate As Date, reviewEndDate As Date) As List(Of ClassDriver)
        Try
            ' Every search text passes through FormatQueryPara before use. The Length checks below
            ' rely on the results being non-Nothing.
            DriverName = FormatQueryPara(DriverName)
            DriverICCard = FormatQueryPara(DriverICCard)
            DriverMobileTelephone = FormatQueryPara(DriverMobileTelephone)
            DriverPhone = FormatQueryPara(DriverPhone)
            DriverAddress = FormatQueryPara(DriverAddress)
            LicenseNo = FormatQueryPara(LicenseNo)
            cardNo = FormatQueryPara(cardNo)
            qcCardNo = FormatQueryPara(qcCardNo)
            Dim strSql = "SELECT   Driver.*, UserInfo.company 
FROM      Driver INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn"
            Dim strList As New List(Of String)
            ' Each fragment starts with a space because String.Join below uses "and" with no
            ' surrounding spaces. Joining " A='x'" and " B='y'" therefore gives " A='x'and B='y'",
            ' which still parses.
            If DriverName.Length > 0 Then strList.Add(String.Format(" DriverName like '%{0}%'", DriverName))
            If DriverICCard.Length > 0 Then strList.Add(String.Format(" DriverICCard like '%{0}%'", DriverICCard))
            If DriverMobileTelephone.Length > 0 Then strList.Add(String.Format(" DriverMobileTelephone like '%{0}%'", DriverMobileTelephone))
            If DriverPhone.Length > 0 Then strList.Add(String.Format(" DriverPhone like '%{0}%'", DriverPhone))
            If DriverAddress.Length > 0 Then strList.Add(String.Format(" DriverAddress='{0}'", DriverAddress))
            ' The date range only applies when the end is strictly after the start. Passing equal
            ' dates, e.g. both set to the same day, disables the endDate filter entirely.
            If endDateEnd > endDateBegin Then strList.Add(String.Format(" endDate <= '{0}' and endDate >= '{1}' ", endDateEnd, endDateBegin))
            If reviewEndDate > reviewBeginDate Then strList.Add(String.Format(" reviewDate <= '{0}' and reviewDate >= '{1}' ", reviewEndDate, reviewBeginDate))
            ' The 所有状态 member means no status restriction. Any other member adds an equality test
            ' on its numeric value.
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim status As Integer = reviewStatus
                strList.Add(String.Format(" reviewStatus={0}", status))
            End If
            If strList.Count > 0 Then
                strSql = String.Format("{0} where {1}", strSql, String.Join("and", strList))
            End If
            Dim list = GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy")
            ' Card-number matches are appended to whatever the filtered query returned, without
            ' applying the other filters or the UserInfo join. A driver matching several criteria
            ' can therefore be added more than once.
            If LicenseNo.Length > 0 Then
                strSql = String.Format("SELECT   Driver.* 
FROM      Driver INNER JOIN
                driverLicense ON Driver.DriverID = driverLicense.DriverID where driverLicense.cardNo like '%{0}%'", LicenseNo)
                list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy1"))
            End If
            If cardNo.Length > 0 Then
                strSql = String.Format("SELECT   Driver.* 
FROM      Driver INNER JOIN
                cardId ON Driver.DriverID = cardId.DriverID where cardId.cardId like '%{0}%'", cardNo)
                list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy2"))
            End If
            If qcCardNo.Length > 0 Then
                strSql = String.Format("SELECT   Driver.* 
FROM      Driver INNER JOIN
                driverQCCard ON Driver.DriverID = driverQCCard.DriverID where driverQCCard.cardNo like '%{0}%'", qcCardNo)
                list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy3"))
            End If
            ' Duplicates collected from the separate queries are collapsed with Distinct, which
            ' depends on how ClassDriver defines equality.
            If list.Count > 0 Then
                list = (From dr In list Select dr Distinct).ToList
            End If

            ' For each result that also appears in the vehicle-joined list, the whole object is
            ' replaced by the vehicle-joined one. That object comes from a query selecting Driver
            ' columns plus vehicle fields, not UserInfo.company.
            Dim vList = GetDriverListWithVehicle(sqlCon)
            For i = 0 To list.Count - 1
                Dim vIndex = GetDriverByDriverId(vList, list(i).DriverID)
                If vIndex >= 0 Then
                    list(i) = vList(vIndex)
                End If
            Next
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ GetListBy")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Linear search returning the zero-based index of the first driver with the given DriverID, or
    ''' -1 if none matches. For example, IDs [5, 9, 9] searched for 9 give 1.
    ''' </summary>
    Public Function GetDriverByDriverId(driverList As List(Of ClassDriver), driverId As Integer) As Integer
        Dim n = 0
        For Each d In driverList

            If d.DriverID = driverId Then Return n
            n += 1

        Next
        Return -1
    End Function
    ''' <summary>
    ''' Report search. centersn -1 means all centers. If any of LicenseNo, cardNo or qcCardNo is
    ''' non-empty, only those card queries run and the name, phone, address and review filters in
    ''' strList are not used. Otherwise the single filtered query runs. Each driver is then wrapped
    ''' with its card, license and QC card records.
    ''' </summary>
    Public Function GetListExtBy(sqlCon As IDbConnection, centersn As Integer, DriverName As String, DriverICCard As String, DriverMobileTelephone As String, DriverPhone As String, DriverAddress As String, endDate As Date, LicenseNo As String, cardNo As String, qcCardNo As String, reviewStatus As EnumReviewStatus, reviewBeginDate As Date, reviewEndDate As Date, company As String) As List(Of ClassDriverReport)
        Try
            DriverName = FormatQueryPara(DriverName)
            DriverICCard = FormatQueryPara(DriverICCard)
            DriverMobileTelephone = FormatQueryPara(DriverMobileTelephone)
            DriverPhone = FormatQueryPara(DriverPhone)
            DriverAddress = FormatQueryPara(DriverAddress)
            LicenseNo = FormatQueryPara(LicenseNo)
            cardNo = FormatQueryPara(cardNo)
            qcCardNo = FormatQueryPara(qcCardNo)
            company = FormatQueryPara(company)

            Dim strSql = "SELECT   Driver.*, UserInfo.company
FROM      Driver INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn"
            ' A specific center adds a WHERE clause to the base query. Later filters are joined
            ' with another "where", so the combined SQL is only well formed when centersn is -1 or
            ' strList stays empty.
            If centersn <> -1 Then
                strSql = String.Format("SELECT   Driver.*, UserInfo.company
FROM      Driver INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn where Driver.centersn={0}", centersn)
            End If
            Dim strList As New List(Of String)
            If DriverName.Length > 0 Then strList.Add(String.Format(" Driver.DriverName like '%{0}%'", DriverName))
            If DriverICCard.Length > 0 Then strList.Add(String.Format(" Driver.DriverICCard like '%{0}%'", DriverICCard))
            If DriverMobileTelephone.Length > 0 Then strList.Add(String.Format(" Driver.DriverMobileTelephone like '%{0}%'", DriverMobileTelephone))
            If DriverPhone.Length > 0 Then strList.Add(String.Format(" Driver.DriverPhone like '%{0}%'", DriverPhone))
            If DriverAddress.Length > 0 Then strList.Add(String.Format(" Driver.DriverAddress='{0}'", DriverAddress))
            If reviewEndDate > reviewBeginDate Then strList.Add(String.Format(" Driver.reviewDate <= '{0}' and Driver.reviewDate >= '{1}' ", reviewEndDate, reviewBeginDate))
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                Dim status As Integer = reviewStatus
                strList.Add(String.Format(" Driver.reviewStatus={0}", status))
            End If
            Dim list As New List(Of ClassDriver)
            If LicenseNo.Length = 0 AndAlso cardNo.Length = 0 AndAlso qcCardNo.Length = 0 Then
                If strList.Count > 0 Then
                    strSql = String.Format("{0} where {1}", strSql, String.Join("and", strList))
                End If
                list = GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy")
            Else
                If LicenseNo.Length > 0 Then
                    strSql = String.Format("SELECT   Driver.*, UserInfo.company
FROM      Driver INNER JOIN
                driverLicense ON Driver.DriverID = driverLicense.driverId INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn where driverLicense.cardNo like '%{0}%'", LicenseNo)
                    ' The center restriction is appended as an extra AND to each card-table query,
                    ' since these queries replace the base query instead of extending it.
                    If centersn <> -1 Then strSql = String.Format("{0}  and driver.centersn={1}", strSql, centersn)

                    list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy1"))
                End If
                If cardNo.Length > 0 Then
                    strSql = String.Format("SELECT   Driver.*, UserInfo.company
FROM      Driver INNER JOIN
                cardId ON Driver.DriverID = cardId.driverId INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn where cardId.cardId like '%{0}%'", cardNo)
                    If centersn <> -1 Then strSql = String.Format("{0}  and driver.centersn={1}", strSql, centersn)
                    list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy2"))
                End If
                If qcCardNo.Length > 0 Then
                    strSql = String.Format("SELECT   Driver.*, UserInfo.company
FROM      Driver INNER JOIN
                driverQCCard ON Driver.DriverID = driverQCCard.driverId INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn where driverQCCard.cardNo like '%{0}%'", qcCardNo)
                    If centersn <> -1 Then strSql = String.Format("{0}  and driver.centersn={1}", strSql, centersn)
                    list.AddRange(GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy3"))
                End If

            End If
            ' The company filter runs in memory on the UserInfo.company column returned by the
            ' queries, as a substring match. For example, company "Trans" keeps "CityTrans Ltd".
            If list.Count > 0 Then
                If company.Length > 0 Then
                    list = (From dr In list Select dr Where dr.company.Contains(company)).ToList
                End If

                If list.Count > 0 Then
                    list = (From dr In list Select dr Distinct).ToList
                End If
            End If
            strSql = ""
            Dim drReportList As New List(Of ClassDriverReport)

            Dim cardManager As New ClassCardIdManager
            Dim licenseManager As New ClassdriverLicenseManager
            Dim driverQcCardManager As New ClassDriverQCCardManager(-1)


            ' Unlike GetListBy, matching drivers are updated in place with only the three vehicle
            ' fields, so the company value from the UserInfo join is kept.
            Dim driverWithVehicleList = GetDriverListWithVehicle(sqlCon)
            For Each dr In list
                Dim vIndex = GetDriverByDriverId(driverWithVehicleList, dr.DriverID)
                If vIndex >= 0 Then
                    dr.VehicleNo = driverWithVehicleList(vIndex).VehicleNo
                    dr.Vehiclesn = driverWithVehicleList(vIndex).Vehiclesn
                    dr.TerminalID = driverWithVehicleList(vIndex).TerminalID
                End If
                Dim drReport As New ClassDriverReport
                drReport.driver = dr
                ' Each driver costs three further lookups, one per related table, so the number of
                ' round trips grows linearly with the result count.
                drReport.cardId = cardManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReport.driverLicense = licenseManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReport.driverQCCard = driverQcCardManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReportList.Add(drReport)
            Next
            Return drReportList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ GetListExtBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the same report records for an explicit set of IDs. Nothing in gives Nothing back,
    ''' and an empty list gives an empty result without touching the database.
    ''' </summary>
    Public Function GetListExtBy(sqlCon As IDbConnection, driverIdList As List(Of Integer)) As List(Of ClassDriverReport)
        Try
            If driverIdList Is Nothing Then Return Nothing
            If driverIdList.Count = 0 Then Return New List(Of ClassDriverReport)
            ' The integer IDs are joined into an IN list, e.g. {3, 7} becomes "driverId in (3,7)".
            ' These rows come from Driver alone, so company is not populated here.
            Dim strSql = String.Format("select * from driver where driverId in ({0})", String.Join(",", driverIdList))

            Dim list As New List(Of ClassDriver)
            list = GetListFromReader(sqlCon, strSql, "ClassdriverManager_ GetListBy")

            If list.Count > 0 Then
                list = (From dr In list Select dr Distinct).ToList
            End If

            strSql = ""

            Dim drReportList As New List(Of ClassDriverReport)

            Dim cardManager As New ClassCardIdManager
            Dim licenseManager As New ClassdriverLicenseManager
            Dim driverQcCardManager As New ClassDriverQCCardManager(-1)

            Dim driverWithVehicleList = GetDriverListWithVehicle(sqlCon)
            For Each dr In list
                Dim vIndex = GetDriverByDriverId(driverWithVehicleList, dr.DriverID)
                If vIndex >= 0 Then
                    dr.VehicleNo = driverWithVehicleList(vIndex).VehicleNo
                    dr.Vehiclesn = driverWithVehicleList(vIndex).Vehiclesn
                    dr.TerminalID = driverWithVehicleList(vIndex).TerminalID
                End If
                Dim drReport As New ClassDriverReport
                drReport.driver = dr
                drReport.cardId = cardManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReport.driverLicense = licenseManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReport.driverQCCard = driverQcCardManager.GetClassByDriverId(sqlCon, dr.DriverID)
                drReportList.Add(drReport)
            Next
            Return drReportList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassdriverManager_ GetListExtBy")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Picks the single most recently created driver for the center. centersn is placed inside
    ''' quotes here, unlike the numeric comparisons elsewhere. The result is Nothing when the center
    ''' has no drivers.
    ''' </summary>
    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassDriver Implements InterfaceSqlCommonNew(Of ClassDriver).GetLast
        Dim strSql = String.Format("select top 1 * from driver where centersn='{0}' order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, strSql, "ClassdriverManager_ GetLast")
    End Function

    ''' <summary>
    ''' Collects card, license and QC card records that expire within endDays for the center from
    ''' their three managers, then groups them by company. On failure it logs and returns an empty
    ''' list rather than Nothing.
    ''' </summary>
    Public Function GetDriverRelateEndService(sqlConn As IDbConnection, centerSn As Integer, endDays As Integer) As List(Of ClassDriverRelateEndService)
        Dim cardManager As New ClassCardIdManager
        Dim licenseManager As New ClassdriverLicenseManager
        Dim driverQcCardManager As New ClassDriverQCCardManager(-1)
        Try
            Dim cardList = cardManager.GetEndServiceList(sqlConn, centerSn, endDays)
            Dim licenseList = licenseManager.GetEndServiceList(sqlConn, centerSn, endDays)
            Dim qcCardList = driverQcCardManager.GetEndServiceList(sqlConn, centerSn, endDays)
            ' The company sets from the three lists are merged and de-duplicated, so each company
            ' yields exactly one group even if it appears in several lists.
            Dim companyList = (From card In cardList Select card.company Distinct).ToList
            companyList.AddRange((From license In licenseList Select license.company Distinct).ToList)
            companyList.AddRange((From qcCard In qcCardList Select qcCard.company Distinct).ToList)
            companyList = (From c In companyList Select c Distinct).ToList
            Dim drRelateEndService As New List(Of ClassDriverRelateEndService)
            For Each co In companyList
                Dim drRe As New ClassDriverRelateEndService
                With drRe
                    .company = co
                    ' Only the displayed label is replaced by a fixed placeholder when the company
                    ' is empty. The filters below still compare against the original co, so
                    ' records with an empty company remain grouped under that placeholder.
                    If .company.Length = 0 Then
                        .company = "未知"
                    End If


                    ' Distinct on these records depends on their own equality definitions. Records
                    ' whose company differs from every entry in companyList cannot occur, since
                    ' the list was built from these same collections.
                    .cardIdList = (From card In cardList Select card Where card.company = co Distinct).ToList

                    .licenseList = (From license In licenseList Select license Where license.company = co Distinct).ToList
                    .qcCardList = (From qc In qcCardList Select qc Where qc.company = co Distinct).ToList

                End With
                drRelateEndService.Add(drRe)

            Next

            Return drRelateEndService
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetDriverRelateEndService")
        End Try
        Return New List(Of ClassDriverRelateEndService)
    End Function


End Class
