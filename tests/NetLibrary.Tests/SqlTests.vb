Imports System.Globalization
Imports System.Threading
Imports NetLibrary

''' <summary>
''' ModuleSql and the InterfaceSqlCommonNew managers against the PostgreSQL and MariaDB servers that
''' tests/start-servers.sh starts (user, password and database pelnera), with the shipped schema.
''' Values go in as text in the program's own culture, zh-CN.
''' </summary>
Public Class SqlTests
    Implements IDisposable

    ''' <summary>
    ''' The thread's culture is captured before the constructor changes it, so Dispose can put it
    ''' back.
    ''' </summary>
    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' The handler is kept in a field so RemoveHandler detaches the very same delegate; a second
    ''' lambda would not match. Exceptions logged through ClassMyLog land in errors, which each test
    ''' asserts is empty.
    ''' </summary>
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.ToString())

    Public Sub New()
        ' zh-CN makes values that pass through text, such as dates, use the program's own culture.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ' OpenDatabase changes the module-wide database type, so Dispose sets it back to sqlServer
        ' for whatever runs next.
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub

    Private Function OpenDatabase(type As ModuleSql.EnumDatabaseType) As String
        ' The database type is set before the connection string is built and stays set until
        ' Dispose.
        ModuleSql.dllDatabaseType = type
        ' 5432 and 3306 are the default ports of PostgreSQL and MariaDB.
        Dim port As Integer = If(type = ModuleSql.EnumDatabaseType.postGreSql, 5432, 3306)
        Dim dbStr As String = ModuleSql.GetDBConnectionString("127.0.0.1", port, "pelnera", "pelnera", "pelnera")
        Dim file As String = If(type = ModuleSql.EnumDatabaseType.postGreSql, "netlibrary.postgresql.sql", "netlibrary.mysql.sql")
        ' Lines starting with "--" are dropped whole before the split, so comment-only lines never
        ' reach the server as statements.
        Dim schema As String = String.Join(vbLf, IO.File.ReadAllLines(IO.Path.Combine("sql", file)).Where(Function(l) Not l.StartsWith("--")))
        ' The script runs one statement at a time, split on each ';'; pieces that are only
        ' whitespace are skipped.
        For Each statement In schema.Split(";"c).Where(Function(s) s.Trim.Length > 0)
            ' CREATE TABLE reports -1 rows, so the log tells whether it failed.
            ModuleSql.SqlExecuteNonQuery(dbStr, statement)
            ' Errors are checked after each statement, so the message shows the first statement
            ' that failed.
            Assert.True(errors.Count = 0, String.Join(vbLf, errors))
        Next
        Return dbStr
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub CompanyRowIsWrittenReadChangedAndDeleted(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        ' "91" plus 16 hex characters gives an 18-character code that is new on every run, so rows
        ' left by earlier runs never collide.
        Dim uscc As String = "91" & Guid.NewGuid.ToString("N").Substring(0, 16)
        Dim m As New ClassCompanyManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' The name holds an apostrophe, so it must travel through the insert and the read
            ' unchanged.
            Dim c As New ClassCompany With {.USCC = uscc, .name = "物业公司 o'neil", .org_type = EnumOrgType.无, .belongTo = 7,
                                            .BLEndDate = New Date(2030, 6, 1), .creator = "test"}
            Assert.Equal(1, m.Insert(con, c))
            Dim back = m.GetClassByFlag(con, uscc)
            Assert.NotNull(back)
            Assert.Equal("物业公司 o'neil", back.name)
            Assert.Equal(7, back.belongTo)
            Assert.Equal(New Date(2030, 6, 1), back.BLEndDate)
            ' createDate is not set on the object, yet it comes back within five minutes of now.
            Assert.InRange(back.createDate, Now.AddMinutes(-5), Now.AddMinutes(5))
            ' CLng makes the count comparison independent of the integer type the provider
            ' returns.
            Assert.Equal(1L, CLng(ModuleSql.SqlGetExecuteScalar(con, $"select count(*) from company where uscc='{uscc}'")))

            back.name = "物业二公司"
            Assert.Equal(1, m.Update(con, back))
            Assert.Equal("物业二公司", m.GetClassById(con, back.sn).name)
            Assert.Contains(m.GetListByOrgType(con, 99), Function(x) x.sn = back.sn)

            Assert.Equal(1, m.Delete(con, back))
            ' After the delete, the lookup by sn gives Nothing rather than throwing.
            Assert.Null(m.GetClassById(con, back.sn))
        End Using
        Assert.Empty(errors)
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub MqttInterfacesLoadIntoTheLookup(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        ' A random URL means the lookup below can only find this test's row.
        Dim url As String = "/api/" & Guid.NewGuid.ToString("N")
        Dim m As New ClassMqttInterfaceManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, m.Insert(con, New ClassMqttInterface With {.name = "接口", .interfaceUrl = url, .maker = "me"}))
        End Using
        ' initAll reads every row through GetListAll, keyed by the lower-cased URL.
        Assert.True(m.initAll(dbStr))
        ' The URL is queried in upper case, so the match succeeds only if the lookup ignores case.
        Dim found = m.isContainsInterfaceUrl(dbStr, url.ToUpper)
        Assert.NotNull(found)
        Assert.Equal("接口", found.name)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, m.Delete(con, found))
            ' The URL also serves as the flag for GetClassByFlag, which finds nothing after the
            ' delete.
            Assert.Null(m.GetClassByFlag(con, url))
        End Using
        Assert.Empty(errors)
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub CommunityKeepsTheGuidItIsInsertedWith(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        ' This is the full GUID with hyphens; the count below looks the row up by exactly this
        ' text.
        Dim id As String = Guid.NewGuid.ToString
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, New WuYe.ClassSQInfoManager().Insert(con, New WuYe.ClassSQInfo With {.guid = id, .Sq_name = "幸福社区", .SCBS = "N"}))
            Assert.Equal(1L, CLng(ModuleSql.SqlGetExecuteScalar(con, $"select count(*) from wy_sqinfo where guid='{id}'")))
        End Using
        Assert.Empty(errors)
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub CommunityListKeepsItsNameCondition(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        Dim name As String = "社区" & Guid.NewGuid.ToString("N")
        Dim m As New WuYe.ClassSQInfoManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, m.Insert(con, New WuYe.ClassSQInfo With {.guid = Guid.NewGuid.ToString, .Sq_name = name, .SCBS = "N"}))
            Assert.Equal(1, m.Insert(con, New WuYe.ClassSQInfo With {.guid = Guid.NewGuid.ToString, .Sq_name = name & "二", .SCBS = "N"}))
            ' With 等于 on Sq_name, the second community, named name & "二", must not come back; a
            ' prefix match would return both.
            Dim q As New ClassQuery With {.fn = "Sq_name", .fv = name, .qt = EnumQueryType.等于}
            Assert.Equal({name}, m.GetListBy(con, New List(Of ClassQuery) From {q}, 0).Select(Function(c) c.Sq_name))
        End Using
        Assert.Empty(errors)
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub AddressListHoldsOnlyTheCentersRows(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        Dim code As String = Guid.NewGuid.ToString("N")
        Dim m As New WuYe.ClassWy_AddrManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Assert.Equal(1, m.Insert(con, New WuYe.ClassWy_addr With {.NODE_CODE = code & "a", .NODE_NAME = "1号", .creator = 9001}))
            Assert.Equal(1, m.Insert(con, New WuYe.ClassWy_addr With {.NODE_CODE = code & "b", .NODE_NAME = "2号", .creator = 9002}))
            ' With 9001 passed, every returned row must have creator 9001, so the row created by
            ' 9002 is left out.
            Dim list = m.GetListBy(con, New List(Of ClassQuery), 9001, 0)
            Assert.Contains(list, Function(a) a.NODE_CODE = code & "a")
            Assert.All(list, Sub(a) Assert.Equal(9001, a.creator))
        End Using
        Assert.Empty(errors)
    End Sub
End Class
