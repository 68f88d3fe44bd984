' Loads postal-code rows from a ZipCode table and answers two kinds of question. One is which rows
' represent each province, city or region, answered by querying the table directly. The other is
' which record matches a free-text address, answered from an in-memory tree that InitFromDB must
' build first. InitFromDB reads every row through GetClassFromReader, groups the rows by province
' name and then by city name into ClassProvince and ClassCity, and wraps each row in a
' ClassRegion. The lookup and CompactAddr methods walk that tree in list order, matching names as
' substrings of the address, and database failures are logged through ClassMyLog and returned as
' Nothing rather than thrown.
Imports System.Data.SqlClient
Imports NetLibrary
Imports CommonDll
Public Class ClassZipCodeManager
    ''' <summary>
    ''' Tree filled by InitFromDB and empty until then, so before loading every address lookup
    ''' returns Nothing and both CompactAddr methods return the address unchanged.
    ''' </summary>
    Dim provinceList As New List(Of ClassProvince)
    ''' <summary>
    ''' Opens its own connection from the connection string, passes it to the overload below and
    ''' disposes it afterwards; a failure to open or query is logged as Critical and yields Nothing.
    ''' </summary>
    Public Function GetZipCodeByRegion(ByVal dbStr As String, ByVal zipType As EnumZipType, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String) As List(Of ClassZipCode)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetZipCodeByRegion(sqlCon, zipType, provinceName, cityName, regionName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetZipCodeByRegion")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the caller's already open connection and leaves it open.
    ''' </summary>
    Public Function GetZipCodeByRegion(ByVal sqlCon As IDbConnection, ByVal zipType As EnumZipType, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String) As List(Of ClassZipCode)
        Try
            ' The default query also serves any zipType outside the three cases. Each query keeps
            ' the row with the lowest sn in every group, so the result has one representative row
            ' per province, per city of the given province, or per region of the given province
            ' and city.
            Dim Sql As String = "select * from zipcode where sn in(select min(sn) from zipcode group by provincename)"
            Select Case zipType
                Case EnumZipType.省
                    Sql = "select * from zipcode where sn in(select min(sn) from zipcode group by provincename)"
                Case EnumZipType.市
                    Sql = "select * from zipcode where sn in(select min(sn) from zipcode where provincename='" + SqlText(provinceName) + "' group by cityname)"
                Case EnumZipType.县
                    Sql = "select * from zipcode where sn in(select min(sn) from zipcode where provincename='" + SqlText(provinceName) + "' and cityname='" + SqlText(cityName) + "' group by regionname)"
            End Select
            Dim zcList As New List(Of ClassZipCode)
            ' The list is filled completely before Return, so disposing the reader on the way out
            ' loses nothing; rows that GetClassFromReader rejects are skipped.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, Sql, "GetZipCodeByRegion")
                While r.Read
                    Dim zc As ClassZipCode = GetClassFromReader(r)
                    If zc IsNot Nothing Then
                        zcList.Add(zc)
                    End If
                End While
                Return zcList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetZipCodeByRegion")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted literal it is joined into;
    ''' Nothing is returned as is.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Makes three passes, and each returns on its first hit in list order. In the first pass, the
    ''' first province whose name occurs in the address decides the result even when none of its
    ''' cities match. Later passes therefore run only when no province name occurs at all.
    ''' </summary>
    Public Function GetServerZipCodeForName(ByVal recAddr As String) As ClassZipCode
        For Each Province As ClassProvince In provinceList
            If recAddr.IndexOf(Province.ProvinceName) <> -1 Then
                Dim zc As ClassZipCode = Province.GetCityByRecAddrForName(recAddr)
                If zc IsNot Nothing Then
                    Return zc
                Else
                    ' No city matched, so a province-level record is built from the first region
                    ' of the province's first city, with the city and region fields cleared.
                    ' InitFromDB only creates provinces and cities from at least one row, so both
                    ' indexes exist.
                    zc = DeepCopyByReflect(Of ClassZipCode)(Province.CityList(0).regionList(0).Region, "")
                    zc.cityName = ""
                    zc.cityCode = ""
                    zc.regionName = ""
                    Return zc
                End If
            End If
        Next
        ' Tries the city names of every province.
        For Each Province As ClassProvince In provinceList
            Dim zcc As ClassZipCode = Province.GetCityByRecAddrForName(recAddr)
            If zcc IsNot Nothing Then
                Return zcc
            End If
        Next
        ' Last resort: tries the region names of every city.
        For Each Province As ClassProvince In provinceList
            For Each City As ClassCity In Province.CityList
                Dim zcc As ClassZipCode = City.GetZipCodeByRecAddr(recAddr)
                If zcc IsNot Nothing Then
                    Return zcc
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same three passes as GetServerZipCodeForName but has no province-level or
    ''' city-level fallback. A matched province returns whatever its city search gives, Nothing
    ''' included, and the search ends there.
    ''' </summary>
    Public Function GetServerZipCode(ByVal recAddr As String) As ClassZipCode
        For Each Province As ClassProvince In provinceList
            If recAddr.IndexOf(Province.ProvinceName) <> -1 Then
                Return Province.GetCityByRecAddr(recAddr)
            End If
        Next
        For Each Province As ClassProvince In provinceList
            Dim zc As ClassZipCode = Province.GetCityByRecAddr(recAddr)
            If zc IsNot Nothing Then
                Return zc
            End If
        Next
        For Each Province As ClassProvince In provinceList
            For Each City As ClassCity In Province.CityList
                Dim zc As ClassZipCode = City.GetZipCodeByRecAddr(recAddr)
                If zc IsNot Nothing Then
                    Return zc
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes every occurrence of the first matching province name, then one city name, and leaves
    ''' region names in place. For example, with province "Prov", city "City" and region "Reg",
    ''' "ProvCityReg 5" becomes "Reg 5". Without a matching province name the address comes back
    ''' unchanged, even if a city name occurs in it.
    ''' </summary>
    Public Function CompactAddr(ByVal recAddr As String) As String
        For Each Province As ClassProvince In provinceList
            If recAddr.IndexOf(Province.ProvinceName) <> -1 Then
                recAddr = recAddr.Replace(Province.ProvinceName, "")
                Return Province.CompactAddr(recAddr)
            End If
        Next
        Return recAddr
    End Function

    ''' <summary>
    ''' Works like CompactAddr but also strips the region name, so the example there becomes " 5".
    ''' </summary>
    Public Function CompactAddrXian(ByVal recAddr As String) As String
        For Each Province As ClassProvince In provinceList
            If recAddr.IndexOf(Province.ProvinceName) <> -1 Then
                recAddr = recAddr.Replace(Province.ProvinceName, "")
                Return Province.CompactAddrAll(recAddr)
            End If
        Next
        Return recAddr
    End Function

    ''' <summary>
    ''' Wraps the connection-taking overload; an open failure is logged and leaves provinceList
    ''' untouched.
    ''' </summary>
    Public Sub InitFromDB(ByVal dbStr As String)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                InitFromDB(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZipCodeManager_InitFromDB")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the tree first, so a failed load leaves it empty or partly built rather than holding
    ''' the previous data.
    ''' </summary>
    Public Sub InitFromDB(ByVal sqlCon As IDbConnection)
        Try
            Dim d As Date = Now()
            provinceList.Clear()

            Dim zcList As List(Of ClassZipCode) = GetListFromDB(sqlCon)
            If zcList IsNot Nothing Then
                ' Creates one ClassProvince per distinct province name, in order of first
                ' appearance, and hands it only that province's rows so it can group them by city.
                For Each pn As String In (From zc In zcList Select zc.provinceName).Distinct.ToArray
                    Dim Province As New ClassProvince
                    Dim pzcList As List(Of ClassZipCode) = (From zc In zcList Where zc.provinceName = pn).ToList
                    Province.GetProvince(pzcList, pn)
                    provinceList.Add(Province)
                Next
            Else
                ClassMyLog.WriteEntry("zcList is nothing")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassZipCodeManager_InitFromDB")
        End Try
    End Sub

    Public Function GetListFromDB(ByVal dbStr As String) As List(Of ClassZipCode)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromDB(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every row without a filter. The result is Nothing only on a query failure, and an
    ''' empty list when the table has no usable rows.
    ''' </summary>
    Public Function GetListFromDB(ByVal sqlCon As IDbConnection) As List(Of ClassZipCode)
        Try
            Dim Sql As String = "select * from ZipCode"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, Sql, "GetListFromDB")
                Dim res As New List(Of ClassZipCode)
                While r.Read
                    Dim zc As ClassZipCode = GetClassFromReader(r)
                    If zc IsNot Nothing Then
                        res.Add(zc)
                    End If
                End While
                Return res
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetListFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Trims every text column. Any exception while reading the row, such as a missing column or a
    ''' value that will not convert, is logged as a Warning and returns Nothing, which the callers
    ''' skip.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassZipCode
        Try
            Dim zc As New ClassZipCode
            With zc
                .cityCode = Trim(r("cityCode"))
                .cityName = Trim(r("cityName"))
                .memo = Trim(r("memo"))
                .provinceCode = Trim(r("provinceCode"))
                .provinceName = Trim(r("provinceName"))
                .regionName = Trim(r("regionName"))
                .sn = r("sn")
                .zip = Trim(r("zip"))
            End With
            Return zc
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Warning, "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A province node. Its cities are grouped only among this province's rows, so equal city names
    ''' under different provinces stay separate.
    ''' </summary>
    Private Class ClassProvince
        Private cityListValue As New List(Of ClassCity)
        Private provinceNameValue As String
        ''' <summary>
        ''' Returns the region match of the first city whose name occurs in the address. If that
        ''' city has no region match, a city-level record is built from its first region with
        ''' regionName cleared. The result is Nothing only when no city name occurs.
        ''' </summary>
        Public Function GetCityByRecAddrForName(ByVal recAddr As String) As ClassZipCode
            For Each City In Me.CityList
                If recAddr.IndexOf(City.cityName) <> -1 Then
                    Dim zc As ClassZipCode = City.GetZipCodeByRecAddr(recAddr)
                    If zc Is Nothing Then
                        zc = DeepCopyByReflect(Of ClassZipCode)(City.regionList(0).Region, "")
                        zc.regionName = ""
                        Return zc
                    End If
                    Return zc
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Stops at the first city whose name occurs, even when that city has no matching region,
        ''' so later cities are never tried.
        ''' </summary>
        Public Function GetCityByRecAddr(ByVal recAddr As String) As ClassZipCode
            For Each City In Me.CityList
                If recAddr.IndexOf(City.cityName) <> -1 Then
                    Return City.GetZipCodeByRecAddr(recAddr)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Removes every occurrence of the first matching city name only.
        ''' </summary>
        Public Function CompactAddr(ByVal recAddr As String) As String
            For Each City In Me.CityList
                If recAddr.IndexOf(City.cityName) <> -1 Then
                    Return recAddr.Replace(City.cityName, "")
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' Removes the first matching city name, then the first matching region name of that same
        ''' city.
        ''' </summary>
        Public Function CompactAddrAll(ByVal recAddr As String) As String
            For Each City In Me.CityList
                If recAddr.IndexOf(City.cityName) <> -1 Then
                    recAddr = recAddr.Replace(City.cityName, "")
                    Return City.CompactAddrAll(recAddr)
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' Builds the new city list completely before assigning it, and takes ProvinceName from the
        ''' argument rather than from the rows.
        ''' </summary>
        Public Sub GetProvince(ByVal zcList As List(Of ClassZipCode), ByVal pn As String)
            Dim newCityList As New List(Of ClassCity)
            For Each cn As String In (From zc In zcList Select zc.cityName).Distinct.ToArray
                Dim czcList As List(Of ClassZipCode) = (From zc In zcList Where zc.cityName = cn).ToList
                Dim City As New ClassCity
                City.GetCity(czcList, cn)
                newCityList.Add(City)
            Next
            Me.ProvinceName = pn
            Me.CityList = newCityList
        End Sub

        Public Property CityList As List(Of ClassCity)
            Get
                Return cityListValue
            End Get
            Set(ByVal value As List(Of ClassCity))
                cityListValue = value
            End Set
        End Property

        Public Property ProvinceName As String
            Get
                Return provinceNameValue
            End Get
            Set(ByVal value As String)
                provinceNameValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A city node that holds one ClassRegion for each row of this city within its province.
    ''' </summary>
    Private Class ClassCity
        Private regionListValue As New List(Of ClassRegion)
        Private cityNameValue As String

        ''' <summary>
        ''' Removes every occurrence of the first matching region name only.
        ''' </summary>
        Public Function CompactAddr(ByVal recAddr As String) As String
            For Each xian As ClassRegion In regionList
                If recAddr.IndexOf(xian.RegionName) <> -1 Then
                    Return recAddr.Replace(xian.RegionName, "")
                End If
            Next
            Return recAddr
        End Function

        Public Function CompactAddrAll(ByVal recAddr As String) As String
            For Each xian As ClassRegion In regionList
                If recAddr.IndexOf(xian.RegionName) <> -1 Then
                    recAddr = recAddr.Replace(xian.RegionName, "")
                    Return recAddr
                End If
            Next
            Return recAddr
        End Function

        ''' <summary>
        ''' Returns the record held in the tree for the first region whose name occurs in the
        ''' address. ClassZipCode is a class, so callers receive that same object.
        ''' </summary>
        Public Function GetZipCodeByRecAddr(ByVal recAddr As String) As ClassZipCode
            For Each xian As ClassRegion In regionList
                If recAddr.IndexOf(xian.RegionName) <> -1 Then
                    Return xian.Region
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Wraps each row without removing duplicates; when two rows share a region name, lookups
        ''' always reach the earlier one first.
        ''' </summary>
        Public Sub GetCity(ByVal cityList As List(Of ClassZipCode), ByVal cn As String)
            Dim newRegionList As New List(Of ClassRegion)
            For Each xian As ClassZipCode In cityList
                Dim region As New ClassRegion(xian)
                newRegionList.Add(region)
            Next
            Me.cityName = cn
            Me.regionList = newRegionList
        End Sub

        Public Property regionList As List(Of ClassRegion)
            Get
                Return regionListValue
            End Get
            Set(ByVal value As List(Of ClassRegion))
                regionListValue = value
            End Set
        End Property

        Public Property cityName As String
            Get
                Return cityNameValue
            End Get
            Set(ByVal value As String)
                cityNameValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs one row with the region name used for matching.
    ''' </summary>
    Private Class ClassRegion
        Private regionValue As New ClassZipCode
        Private regionNameValue As String
        ''' <summary>
        ''' RegionName is read once here, so changing Region or its regionName later does not update
        ''' it; a Nothing row throws.
        ''' </summary>
        Public Sub New(ByVal zc As ClassZipCode)
            Me.Region = zc
            Me.RegionName = zc.regionName
        End Sub
        Public Property Region As ClassZipCode
            Get
                Return regionValue
            End Get
            Set(ByVal value As ClassZipCode)
                regionValue = value
            End Set
        End Property

        Public Property RegionName As String
            Get
                Return regionNameValue
            End Get
            Set(ByVal value As String)
                regionNameValue = value
            End Set
        End Property
    End Class
End Class
''' <summary>
''' Plain record for one ZipCode row as filled by GetClassFromReader; sn is the column whose minimum
''' the representative-row queries keep per group.
''' </summary>
Public Class ClassZipCode
    Private memoValue As String
    Public Property memo() As String
        Get
            Return memoValue
        End Get
        Set(ByVal value As String)
            memoValue = value
        End Set
    End Property
    Private zipValue As String
    Public Property zip() As String
        Get
            Return zipValue
        End Get
        Set(ByVal value As String)
            zipValue = value
        End Set
    End Property
    Private regionNameValue As String
    Public Property regionName() As String
        Get
            Return regionNameValue
        End Get
        Set(ByVal value As String)
            regionNameValue = value
        End Set
    End Property
    Private cityCodeValue As String
    Public Property cityCode() As String
        Get
            Return cityCodeValue
        End Get
        Set(ByVal value As String)
            cityCodeValue = value
        End Set
    End Property
    Private cityNameValue As String
    Public Property cityName() As String
        Get
            Return cityNameValue
        End Get
        Set(ByVal value As String)
            cityNameValue = value
        End Set
    End Property
    Private provinceCodeValue As String
    Public Property provinceCode() As String
        Get
            Return provinceCodeValue
        End Get
        Set(ByVal value As String)
            provinceCodeValue = value
        End Set
    End Property
    Private provinceNameValue As String
    Public Property provinceName() As String
        Get
            Return provinceNameValue
        End Get
        Set(ByVal value As String)
            provinceNameValue = value
        End Set
    End Property
    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
End Class
