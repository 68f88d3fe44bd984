Imports System.Globalization
Imports System.Threading
Imports NetLibrary
Imports WindowsControlLibrary

''' <summary>
''' 001's table managers against the PostgreSQL and MariaDB servers that tests/start-servers.sh starts
''' (user, password and database pelnera), with 001's shipped schema (001_WindowsControlLibrary/sql).
''' </summary>
Public Class TableManagerTests
    Implements IDisposable

    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly errors As New List(Of String)
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.Message)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub

    Private Function OpenDatabase(type As ModuleSql.EnumDatabaseType) As String
        ModuleSql.dllDatabaseType = type
        Dim port As Integer = If(type = ModuleSql.EnumDatabaseType.postGreSql, 5432, 3306)
        Dim dbStr As String = ModuleSql.GetDBConnectionString("127.0.0.1", port, "pelnera", "pelnera", "pelnera")
        Dim file As String = If(type = ModuleSql.EnumDatabaseType.postGreSql, "windowscontrollibrary.postgresql.sql", "windowscontrollibrary.mysql.sql")
        Dim schema As String = String.Join(vbLf, IO.File.ReadAllLines(IO.Path.Combine("sql", file)).Where(Function(l) Not l.StartsWith("--")))
        For Each statement In schema.Split(";"c).Where(Function(s) s.Trim.Length > 0)
            ModuleSql.SqlExecuteNonQuery(dbStr, statement)
        Next
        Return dbStr
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub TaxiCallRecord_IsInsertedListedUpdatedAndDeleted(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        Dim csn As Integer = New Random().Next(100000, 900000)
        Dim m As New ClassTaxiCallRecordManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Dim r As New ClassTaxiCallRecord With {.callDate = New Date(2024, 3, 1, 9, 30, 0), .src = "火车站 o'neil", .callMan = "张三",
                                                   .Dst = "机场", .humenNum = 2, .subscribeDate = New Date(2024, 3, 1, 10, 0, 0),
                                                   .callPhone = "13900000000", .callType = 1, .InputMan = "admin", .centersn = csn, .memo = ""}
            Assert.Equal(1, m.Insert(con, r))
            Dim back = Assert.Single(m.GetListByCentersn(con, csn))
            Assert.Equal("火车站 o'neil", back.src)
            Assert.Equal(2, back.humenNum)
            Assert.Equal(New Date(2024, 3, 1, 10, 0, 0), back.subscribeDate)

            back.Dst = "汽车站"
            Assert.Equal(1, m.UpdateBySn(con, back))
            Assert.Equal("汽车站", m.GetClassBySn(con, back.sn).Dst)

            Assert.Equal(1, m.Delete(con, back))
            Assert.Empty(m.GetListByCentersn(con, csn))
        End Using
        Assert.Empty(errors)
    End Sub
    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub MultiLog_SensorLogIsWrittenFoundByDeviceAndTypeAndDeleted(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        Dim device As String = "T" & New Random().Next(100000, 900000)
        Dim m As New ClassMultiLogManager(0, dbStr)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, m.InsertSensorLog(con, "浙A1", device, "油量 o'k", 3, "t"))
            Dim typeList As String = CInt(EnumMultiLogType.传感器).ToString
            Dim back = Assert.Single(m.GetList(con, "", device, "", "", "", typeList, "", Now.AddMinutes(-5), Now.AddMinutes(5), "", Nothing, True))
            Assert.Equal(EnumMultiLogType.传感器变化日志, back.msgType)
            Assert.Equal("油量 o'k", back.msgContent)
            Assert.Equal(3, back.subMsgType)
            ' another type finds nothing
            Assert.Empty(m.GetList(con, "", device, "", "", "", CInt(EnumMultiLogType.普通消息日志).ToString, "", Now.AddMinutes(-5), Now, "", Nothing, True))
            Assert.Equal(1, m.DeleteBySn(con, back.sn))
            Assert.Empty(m.GetList(con, "", device, "", "", "", typeList, "", Now.AddMinutes(-5), Now, "", Nothing, True))
        End Using
        Assert.Empty(errors)
    End Sub
    <Fact>
    Public Sub POI_ListByCenter_TakesTheKilometreSquareAndTheType()
        Dim dbStr As String = OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql)
        ' a centre of its own for each run
        Dim lng As Decimal = 100D + New Random().Next(0, 100000) / 10000D
        Dim lat As Decimal = 30D
        Dim m As New ClassPOIManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' 0.0045 degree of latitude is about 0.5 km, 0.027 about 3 km
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "近站", .poiType = EnumPoiType.地铁, .lng = lng, .lat = lat + 0.0045D}))
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "远站", .poiType = EnumPoiType.地铁, .lng = lng, .lat = lat + 0.027D}))
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "厕所", .poiType = EnumPoiType.公共设施_公共厕所, .lng = lng, .lat = lat}))
            Dim near = Assert.Single(m.GetListByCenter(con, lng, lat, 1D, EnumPoiType.地铁))
            Assert.Equal("近站", near.poiName)
            Assert.InRange(near.distance, 450D, 550D)
            Assert.Equal(2, m.GetListByCenter(con, lng, lat, 5D, EnumPoiType.地铁).Count)
            For Each p In m.GetListByCenter(con, lng, lat, 5D, EnumPoiType.地铁).Concat(m.GetListByCenter(con, lng, lat, 1D, EnumPoiType.公共设施_公共厕所))
                Assert.Equal(1, m.Delete(con, p))
            Next
        End Using
        Assert.Empty(errors)
    End Sub
End Class
