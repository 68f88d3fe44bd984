Imports System.Windows.Forms
Imports NetLibrary
Imports WindowsControlLibrary.ZenriRen

''' <summary>
''' The ZenriRen contract reports: a month report made from a contract and carried as text, the daily
''' report read from a line of the report file, report grids read back into classes, and the contracts
''' of a project on PostgreSQL and MariaDB (001's shipped schema).
''' </summary>
Public Class ZenriRenTests

    ''' <summary>
    ''' A fixed contract whose createDate is pinned, so every value copied from it can be compared
    ''' exactly. The month-report test passes it to InitFromContract.
    ''' </summary>
    Private Shared Function Contract() As ClassZenriRenContract
        Return New ClassZenriRenContract With {.contractSn = "ht-7", .project_no = "p01", .Rcv_Name = "白云风场",
                                               .blade_model = "b45", .machine_model = "m2000", .quantity = 33,
                                               .lastYearArriveQty = 10, .currentYearPlanQty = 20,
                                               .createDate = New Date(2024, 2, 3, 4, 5, 6)}
    End Function

    ''' <summary>A daily report line of 51 fields where each number field holds its own index.</summary>
    Private Shared Function DailyLine() As String()
        ' Builds 51 fields (indices 0 to 50), each holding its own index as text. An asserted
        ' number then names the column it came from, for example 11 means column 11. Column 0
        ' stays "0", which becomes the row index.
        Dim arr(50) As String
        For i = 0 To 50
            arr(i) = CStr(i)
        Next
        arr(1) = "p01"
        ' The receiver name is written inside single quotes, and the test expects the quotes
        ' removed. Column 3 has padding around the slash, and the test expects it split into the
        ' blade model and the machine model, both trimmed.
        arr(2) = "'白云风场'"
        arr(3) = " b45/m2000 "
        arr(48) = "备注"
        arr(50) = "202403"
        Return arr
    End Function

    <Fact>
    Public Sub MonthReport_MadeFromAContract_TravelsAsTextAndBack()
        Dim m As New ClassZenriRenMonthReport
        Assert.True(m.InitFromContract(Contract()))
        Assert.Equal(Now.ToString("yyyyMM"), m.monthReportDate)
        Assert.Equal("ht-7", m.contractSn)
        Dim n As Integer = 1
        ' Gives each writable Integer property its own value (1, 2, 3, ...). If ToStr and FromStr
        ' disagree on field order, two properties trade values and the comparison fails.
        For Each p In GetType(ClassZenriRenMonthReport).GetProperties.Where(Function(x) x.CanWrite AndAlso x.PropertyType Is GetType(Integer))
            p.SetValue(m, n)
            n += 1
        Next
        m.createDate = New Date(2024, 3, 5, 6, 7, 8)

        Dim back As New ClassZenriRenMonthReport
        Dim i As Integer = 0
        ' The split fields and a position are passed in. The next assertion expects the position
        ' to end on the last field (Length - 1), which proves FromStr used every field ToStr
        ' wrote.
        Assert.True(back.FromStr(m.ToStr.Split(","c), i))
        Assert.Equal(m.ToStr.Split(","c).Length - 1, i)
        For Each p In GetType(ClassZenriRenMonthReport).GetProperties.Where(Function(x) x.CanWrite)
            ' Shared Equals compares the boxed values, so Dates and Strings are compared by value.
            ' The property name is the failure message.
            Assert.True(Equals(p.GetValue(m), p.GetValue(back)), p.Name)
        Next
    End Sub

    <Fact>
    Public Sub MonthReport_TurbineSetsAreTheFewestPartsWithBladesInThrees()
        ' Plans of 5 turbines, 4 rotors, 6 motors and 8 blades. Before this month there were 10,
        ' 10, 10 and 28. This month 3 turbines.
        Dim m As New ClassZenriRenMonthReport With {.turbinPlanInCurMth = 5, .rotorPlanInCurMth = 4, .motorPlanInCurMth = 6, .bladePlanInCurMth = 8,
                                                    .turbinBefCurMth = 10, .rotorBefCurMth = 10, .motorBefCurMth = 10, .bladeBefCurMth = 28,
                                                    .turbinInCurMth = 3}
        ' Eight blades divided by 3 is 2.67, which the Integer result rounds to 3. The smallest of
        ' 5, 4, 6 and 3 is 3.
        Assert.Equal(3, m.targetQtyInCurMonth)      ' 8 blades make 3 sets (8 / 3 rounds to 3)
        m.bladePlanInCurMth = 7
        ' Seven blades divided by 3 is 2.33, rounded to 2. That is now below the 4 rotors, so the
        ' target falls to 2.
        Assert.Equal(2, m.targetQtyInCurMonth)      ' 7 blades make 2 sets
        Assert.Equal(9, m.ackQtyBefCurMonth)        ' 28 blades before this month: 9 sets
        Assert.Equal(9, m.totalSendQty)             ' shipped, not planned: (28 + 0) / 3 rounds to 9, fewer than 13, 10 and 10
        Assert.Equal(-2, m.turbinVariance)
        ' Thirteen equals the 10 turbines before this month plus the 3 this month.
        Assert.Equal(13, m.turbinTotalSend)
    End Sub

    <Fact>
    Public Sub DailyReport_ReadsALineOfTheReportFile()
        Dim d As New ClassZenriRenDailyReport
        ' A full line is read with the second argument True. Each expected value below is the
        ' index of the column it came from.
        Assert.True(d.FromTxtLine(String.Join(",", DailyLine()), True))
        Assert.Equal(0, d.rowIndex)
        Assert.Equal("白云风场", d.Rcv_Name)
        Assert.Equal("b45", d.blade_model)
        Assert.Equal("m2000", d.machine_model)
        Assert.Equal(4, d.quantity)
        Assert.Equal(5, d.lastYearArriveQty)
        Assert.Equal(6, d.currentYearPlanQty)
        ' Expected column indices, in the same order as the properties in the second array. Turbin
        ' comes from 11 and blade from 14 before this month, 15 and 18 planned, 19 and 22 this
        ' month, 35 and 38 arrived, 39 and 42 planned to arrive. The transfer-warehouse count
        ' comes from 47.
        Assert.Equal({11, 14, 15, 18, 19, 22, 35, 38, 39, 42, 47},
                     {d.turbinBefCurMth, d.bladeBefCurMth, d.turbinPlanInCurMth, d.bladePlanInCurMth, d.turbinInCurMth, d.bladeInCurMth,
                      d.turbinArrCurMth, d.bladeArrCurMth, d.turbinArrPlan, d.bladeArrPlan, d.numOfTansWarehouse})
        Assert.Equal("备注", d.memo)
        ' Column 49 is kept as text, so the year comes back as the string "49".
        Assert.Equal("49", d.ReportYear)
        Assert.Equal("202403", d.monthReportDate)
    End Sub

    <Fact>
    Public Sub DailyReport_RefusesShortLinesBadRowNumbersAndModels_AndCountsBlankNumbersAsZero()
        Dim arr = DailyLine()
        ' Forty-eight fields are refused and 49 are accepted. So columns 49 and 50 (year and
        ' month) may be missing, but column 48, the memo, may not.
        Assert.False(New ClassZenriRenDailyReport().FromTxtLine(String.Join(",", arr.Take(48)), False))
        Assert.True(New ClassZenriRenDailyReport().FromTxtLine(String.Join(",", arr.Take(49)), False))
        Assert.False(New ClassZenriRenDailyReport().FromTxtLine("", False))
        ' Each case spoils one column of an otherwise good line. Column 0 gets a row number that
        ' is not numeric or is blank. Column 2 gets a name that is empty once the quotes are
        ' removed. Column 3 gets a model without exactly one slash.
        For Each bad In {New With {.i = 0, .v = "第一"}, New With {.i = 0, .v = " "}, New With {.i = 2, .v = "''"},
                         New With {.i = 3, .v = "b45/m2000/x"}, New With {.i = 3, .v = "b45"}}
            Dim a = DailyLine()
            a(bad.i) = bad.v
            Assert.False(New ClassZenriRenDailyReport().FromTxtLine(String.Join(",", a), True), bad.v)
        Next
        ' An empty column 11 and a non-numeric column 12 must still be accepted, and both read as
        ' 0. This also shows that column 12 feeds rotorBefCurMth.
        arr(11) = ""
        arr(12) = "abc"
        Dim d As New ClassZenriRenDailyReport
        Assert.True(d.FromTxtLine(String.Join(",", arr), True))
        Assert.Equal(0, d.turbinBefCurMth)
        Assert.Equal(0, d.rotorBefCurMth)
    End Sub

    ''' <summary>A grid with one column per name, holding one row of the source's values.</summary>
    Private Shared Function GridRow(source As Object, names As IEnumerable(Of String), Optional value As Func(Of String, Object) = Nothing) As DataGridViewRow
        ' With AllowUserToAddRows off, the grid has no blank new-row, so Rows(0) is the data row.
        ' Each column's name is the property name, which the converters look up.
        Dim dg As New DataGridView With {.AllowUserToAddRows = False}
        For Each name In names
            dg.Columns.Add(name, name)
        Next
        ' A cell takes the override's value when it gives one. Otherwise the source property of
        ' the same name is read late-bound through CallByName.
        dg.Rows.Add(names.Select(Function(name) If(value IsNot Nothing AndAlso value(name) IsNot Nothing, value(name),
                                                    CallByName(source, name, CallType.Get))).ToArray)
        Return dg.Rows(0)
    End Function

    <Fact>
    Public Sub DailyReportGrid_RowIsReadBackIntoAReport_AndARowLackingAColumnGivesNothing()
        Dim d As New ClassZenriRenDailyReport
        Assert.True(d.FromTxtLine(String.Join(",", DailyLine()), False))
        d.contractSn = "ht-7"
        d.monthReportDate = "202403"
        d.createDate = New Date(2024, 3, 5, 6, 7, 8)
        ' Every column the daily-report converter reads, including contractSn, createDate and
        ' monthReportDate, which FromTxtLine does not fill and so are set above.
        Dim names = {"bladeArrBefCurMth", "bladeArrCurMth", "bladeBefCurMth", "bladeInCurMth", "bladePlanInCurMth", "currentYearPlanQty",
                     "lastYearArriveQty", "machine_model", "blade_model", "memo", "motorArrBefCurMth", "motorArrCurMth", "motorBefCurMth",
                     "motorInCurMth", "motorPlanInCurMth", "numOfTansWarehouse", "project_no", "quantity", "Rcv_Name", "rotorArrBefCurMth",
                     "rotorArrCurMth", "rotorBefCurMth", "rotorInCurMth", "rotorPlanInCurMth", "rowIndex", "turbinArrBefCurMth",
                     "turbinArrCurMth", "turbinBefCurMth", "turbinInCurMth", "turbinPlanInCurMth", "turbinArrPlan", "rotorArrPlan",
                     "motorArrPlan", "bladeArrPlan", "contractSn", "createDate", "monthReportDate"}
        Dim m As New ClassZenriRenManager
        Dim back = m.ConvertDGRow2DailyReportClasss(GridRow(d, names))
        Assert.NotNull(back)
        For Each name In names
            Assert.True(Equals(CallByName(d, name, CallType.Get), CallByName(back, name, CallType.Get)), name)
        Next
        Assert.Equal(6, back.currentYearPlanQty)
        ' The same row without the memo column makes the converter return Nothing rather than a
        ' part-filled report.
        Assert.Null(m.ConvertDGRow2DailyReportClasss(GridRow(d, names.Where(Function(n) n <> "memo"))))
    End Sub

    <Fact>
    Public Sub OnlineReportGrid_RowIsReadBackWithYesNoAndTheCategoryNumber()
        Dim r As New ClassZenriRenOnlineReport With {.rowIndex = 2, .Rcv_Name = "白云风场", .blade_model = "b45", .machine_model = "m2000",
            .Batch_Number = "B1", .Serial_Number = "S1", .item_desc = "叶片", .Load_Amount = 3, .Carrier_Name = "顺达", .Car_Card_Number = "浙A1",
            .Driver_Phone = "139", .Arrive_Date = New Date(2024, 3, 2), .Arrive_Address = "风场", .Load_Date = New Date(2024, 3, 1),
            .beginDate = New Date(2024, 3, 1, 8, 0, 0), .Rcv_Address = "白云", .Req_Pick_Time = New Date(2024, 2, 28), .gpsDate = New Date(2024, 3, 1, 12, 0, 0),
            .gpsAddr = "高速", .abnormal_explain = "堵车", .measure_plan = "绕行", .act_arrival_time = New Date(2024, 3, 2, 9, 0, 0),
            .act_discharge_time = New Date(2024, 3, 2, 11, 0, 0), .act_on_way_time = "25", .press_time = "2", .Doc_number = "D1",
            .memo = "", .dischargeMan = "李四", .area = "华东"}
        Dim names = {"rowIndex", "Rcv_Name", "blade_model", "machine_model", "Batch_Number", "Serial_Number", "item_desc", "Load_Amount",
                     "Carrier_Name", "Car_Card_Number", "Driver_Phone", "Arrive_Date", "Arrive_Address", "Load_Date", "beginDate", "Rcv_Address",
                     "Req_Pick_Time", "gpsDate", "gpsAddr", "is_Normal", "abnormal_explain", "is_solve", "measure_plan", "act_arrival_time",
                     "act_discharge_time", "act_on_way_time", "press_time", "category_type", "Doc_number", "memo", "dischargeMan", "area"}
        ' These three cells hold display values, not property values. "否" must read back as False,
        ' "是" as True, and the number 2 as the 叶轮 category.
        Dim shown As New Dictionary(Of String, Object) From {{"is_Normal", "否"}, {"is_solve", "是"}, {"category_type", 2}}
        Dim back = New ClassZenriRenManager().ConvertDGRow2OnlineReportClass(GridRow(r, names, Function(n) If(shown.ContainsKey(n), shown(n), Nothing)))
        Assert.NotNull(back)
        Assert.False(back.is_Normal)
        Assert.True(back.is_solve)
        Assert.Equal(EnumZenriRenCategory_Type.叶轮, back.category_type)
        ' The remaining cells came straight from the properties, so they must survive unchanged.
        For Each name In names.Except(shown.Keys)
            Assert.True(Equals(CallByName(r, name, CallType.Get), CallByName(back, name, CallType.Get)), name)
        Next
    End Sub

    <Fact>
    Public Sub Project_ANewProjectOrAnUnknownStatusGivesTheNewProjectStatus()
        Dim p As New ClassZenriRenProject
        ' A project with no status, and a status text that is not one of the enum's names such as
        ' "暂停", both give 最新项目. A matching name gives its own member.
        Assert.Equal(EnumZenriRenProjectStatus.最新项目, p.ProjectStatus())
        p.status = "在建项目"
        Assert.Equal(EnumZenriRenProjectStatus.在建项目, p.ProjectStatus())
        p.status = "暂停"
        Assert.Equal(EnumZenriRenProjectStatus.最新项目, p.ProjectStatus())
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub ContractManager_GivesAProjectsContracts_OrNothing(type As ModuleSql.EnumDatabaseType)
        Dim errors As New List(Of String)
        ' Errors may be logged through this shared event rather than thrown. They are collected
        ' here and asserted empty after the handler is removed.
        Dim onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.Message)
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Try
            ' dllDatabaseType is shared module state that picks the SQL dialect. The Finally block
            ' puts it back to sqlServer so later tests are not affected.
            ModuleSql.dllDatabaseType = type
            ' The default server ports, 5432 for PostgreSQL and 3306 for MariaDB.
            Dim port As Integer = If(type = ModuleSql.EnumDatabaseType.postGreSql, 5432, 3306)
            Dim dbStr As String = ModuleSql.GetDBConnectionString("127.0.0.1", port, "pelnera", "pelnera", "pelnera")
            Dim file As String = If(type = ModuleSql.EnumDatabaseType.postGreSql, "windowscontrollibrary.postgresql.sql", "windowscontrollibrary.mysql.sql")
            ' Whole-line "--" comments are dropped before the script is split on ";". A semicolon
            ' in a comment would otherwise cut a statement in two. Indented comments are kept.
            Dim schema As String = String.Join(vbLf, IO.File.ReadAllLines(IO.Path.Combine("sql", file)).Where(Function(l) Not l.StartsWith("--")))
            ' A random suffix keeps each run's rows apart from rows left by other runs.
            Dim project As String = "风场" & New Random().Next(100000, 900000)
            Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                con.Open()
                For Each statement In schema.Split(";"c).Where(Function(s) s.Trim.Length > 0)
                    ModuleSql.SqlExecuteNonQuery(con, statement)
                Next
                ' Two contracts have the exact project name. The third has the name plus "乙", and
                ' must not be returned, which proves the lookup is exact and not by prefix.
                For Each row In {"'ht-1', '" & project & "', 'b45', 30", "'ht-2', '" & project & "', 'b52', 12", "'ht-3', '" & project & "乙', 'b45', 5"}
                    Assert.Equal(1, ModuleSql.SqlExecuteNonQuery(con, "insert into ZenriRenContract (contractSn, Rcv_Name, blade_model, quantity) values (" & row & ")"))
                Next
                Dim list = New ClassZenriRenContractManager().GetClassListByRcv_Name(con, project)
                ' The order of the returned list is not assumed, so the numbers are sorted before
                ' comparing.
                Assert.Equal({"ht-1", "ht-2"}, list.Select(Function(c) c.contractSn).OrderBy(Function(s) s))
                Assert.Equal(12, list.Single(Function(c) c.contractSn = "ht-2").quantity)
                Assert.Equal(project, list(0).Rcv_Name)
                ' A name with no contracts gives Nothing, not an empty list.
                Assert.Null(New ClassZenriRenContractManager().GetClassListByRcv_Name(con, project & "丙"))
                ' The LIKE prefix also removes the "乙" row, leaving the table as it was found.
                ModuleSql.SqlExecuteNonQuery(con, "delete from ZenriRenContract where Rcv_Name like '" & project & "%'")
            End Using
        Finally
            RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
            ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
        End Try
        ' Checked after the handler is removed, so the result reflects only this test's database
        ' calls.
        Assert.Empty(errors)
    End Sub
End Class
