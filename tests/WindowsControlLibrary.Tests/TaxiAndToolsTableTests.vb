Imports System.Globalization
Imports System.Threading
Imports NetLibrary
Imports WindowsControlLibrary

''' <summary>
''' 001's taxi fee, taxi trip and tool-slot managers against PostgreSQL (see TableManagerTests). The tables
''' they read are not in the shipped schema, so each case makes them as temporary tables on its connection.
''' </summary>
Public Class TaxiAndToolsTableTests
    Implements IDisposable

    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' Kept as a field so that Dispose removes the same delegate that the constructor added.
    ''' </summary>
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.Message)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ' Resets the shared server type that OpenDatabase sets to postGreSql.
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub

    ''' <summary>
    ''' Runs the shipped PostgreSQL schema, opens one connection and creates each table as TEMP on
    ''' it. Temporary tables belong to this session only and hide same-named permanent tables, so
    ''' the managers must be handed this same connection, and the tables vanish when it is disposed.
    ''' </summary>
    Private Shared Function OpenWith(ParamArray tables() As String) As IDbConnection
        Dim con As IDbConnection = ModuleSql.GetIDbConntion(TableManagerTests.OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql))
        con.Open()
        For Each t In tables
            ' Each argument is a table name followed by its column list in parentheses.
            ModuleSql.SqlExecuteNonQuery(con, "CREATE TEMP TABLE " & t)
        Next
        Return con
    End Function

    ''' <summary>
    ''' Creates the grouping, vehicle and fee tables and puts vehicle 1, terminal T1, in centre 7.
    ''' It then inserts one fee of 5 per requested type, with callID 1, 2, 3 and so on.
    ''' </summary>
    Private Shared Function OpenFeeTables(fees As IEnumerable(Of EnumTaxiFeiType)) As IDbConnection
        Dim con = OpenWith("_Grouping (CenterSN int, VehicleSN int)", "Vehicle (VehicleSN int, TerminalID varchar(20), VehicleNO varchar(20))",
                           "TaxiFeiRecord (ID serial, TID varchar(20), companyId varchar(20), yuE float, operateUser varchar(20), oprDate timestamp, oprIp varchar(20), " &
                           "fei numeric, feiType smallint, addr varchar(50), callID int, callPhone varchar(20), driverPayStatus smallint default 0, passengerPayStatus smallint default 0)")
        ' Two statements in one command text, separated by a semicolon.
        ModuleSql.SqlExecuteNonQuery(con, "insert into _Grouping values (7, 1); insert into Vehicle values (1, 'T1', '浙A1')")
        Dim n As Integer = 0
        For Each ft In fees
            ' Each fee row gets its own callID.
            n += 1
            Assert.Equal(1, New ClassTaxiFeiRecordManager().Insert(con, New ClassTaxiFeiRecord With {.tid = "T1", .companyId = "c", .operateUser = "u", .oprIp = "",
                                                                                               .fei = 5, .feiType = ft, .addr = "", .callID = n}))
        Next
        Return con
    End Function

    <Fact>
    Public Sub TaxiFeiRecord_CallTotal_CountsEachCompletedOrderOfATerminal()
        Using con = OpenFeeTables({EnumTaxiFeiType.在线评价, EnumTaxiFeiType.在线评价, EnumTaxiFeiType.在线评价})
            ' All three records share terminal T1, so they collapse into a single total for centre
            ' 7. ackCount is 3, one per 在线评价 record.
            Dim total = Assert.Single(New ClassTaxiFeiRecordManager().GetCallTotalByCentersnDateType(con, 7, Now.AddMinutes(-5), Now.AddMinutes(5)))
            Assert.Equal(3, total.ackCount)
        End Using
        ' On failure, the message lists every logged error.
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub TaxiFeiRecord_ListOfAllTypes_HoldsEveryType()
        Using con = OpenFeeTables({EnumTaxiFeiType.充值, EnumTaxiFeiType.扣费})
            ' 所有 lets both the 充值 row and the 扣费 row through.
            Assert.Equal(2, New ClassTaxiFeiRecordManager().GetListByCentersnDateType(con, 7, Now.AddMinutes(-5), Now.AddMinutes(5), EnumTaxiFeiType.所有, "").Count)
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub TaxiRunningInfo_OneDayByPhone_GivesTheNewestTrip()
        ' GetTableName gives the current month's Run table, the name the manager reads for dates
        ' in this month.
        Using con = OpenWith(NetLibrary.ModulePublicFunction.GetTableName(Now, EnumTableName.Run, EnumTableStoreType.月表) & " (sn serial, terminalID varchar(20), " &
                             "startLng numeric, startLat numeric, endLng numeric, endLat numeric, yingYunID bigint, pingJiaID bigint, pingJia int, dianZhaoID bigint, " &
                             "vehicleNo varchar(20), yingYunZheng varchar(20), zhiGeZheng varchar(20), beginDate timestamp, endDate timestamp, countDistance numeric, " &
                             "loadOffDistance numeric, extendFei numeric, weiTimeSecond int, tradeFei numeric, currentCarNumber numeric, tradeType int, createDate timestamp, " &
                             "endAddr varchar(50), payResult int, driverName varchar(20), passengerName varchar(20), passengerPhone varchar(20), startAddr varchar(50), " &
                             "payDate timestamp, payFee numeric)")
            Dim m As New ClassTaxiRunningInfoManager
            ' The hours go in out of order, so the newest trip is not simply the last one
            ' inserted.
            For Each h In {10, 12, 11}
                Assert.Equal(1, m.Insert(con, New ClassTaxiRunningInfo With {.terminalID = "T1", .zhiGeZheng = "13900000000", .beginDate = Now.Date.AddHours(h),
                                                                              .endDate = Now.Date.AddHours(h).AddMinutes(20), .createDate = Now}))
            Next
            ' The range is the single current day. Of the three trips by this phone, only one
            ' comes back: the one beginning at 12:00, the latest beginDate.
            Dim trip = Assert.Single(m.GetListByDatePhoneCallID(con, "13900000000", Now.Date, Now.Date, -1))
            Assert.Equal(Now.Date.AddHours(12), trip.beginDate)
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub ToolsSite_ToolWithinItsServiceYears_IsNotMarkedExpired()
        Using con = OpenWith("toolsSite (sn int, siteIndex int, toolsSn int, siteType int, toolsBoxSn int, lockSiteIndex int)",
                             "toolsTable (sn int, toolName varchar(20), storeDate timestamp, serviceInYear numeric)", "toolsBox (sn int, boxName varchar(20))")
            ' tool 1: stored 40 days ago for 1 year; tool 2: stored 2 years ago for 1 year
            ModuleSql.SqlExecuteNonQuery(con, "insert into toolsBox values (1, 'b'); insert into toolsSite values (1, 1, 1, 0, 1, 0), (2, 2, 2, 0, 1, 0); " &
                                         "insert into toolsTable values (1, 'k1', now() - interval '40 days', 1), (2, 'k2', now() - interval '2 years', 1)")
            ' Lists the sites of box 1 in site order: tool 1, then tool 2.
            Dim sites = New ClassToolsSiteManager(False, Nothing, "").GetListByToolsBoxSn(con, 1)
            ' Tool 1 has been stored 40 days of its 1-year service life, so it is not 过期. Tool 2
            ' has been stored 2 years of its 1 year, so it is.
            Assert.Equal({EnumToolsSiteToolsStatus.不在位, EnumToolsSiteToolsStatus.过期}, sites.Select(Function(s) s.toolsStatus).ToArray())
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub
End Class
