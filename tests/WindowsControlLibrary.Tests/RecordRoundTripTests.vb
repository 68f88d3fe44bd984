Imports NetLibrary
Imports WindowsControlLibrary
Imports WindowsControlLibrary.WuLiu

''' <summary>
''' 001's records written out as text or as a workbook and read back by their own readers.
''' </summary>
Public Class RecordRoundTripTests

    <Fact>
    Public Sub WuLiuVendor_ACommaInATextFieldKeepsTheLaterFieldsInPlace()
        ' other and vendorTel both hold commas. Splitting ToString on every comma must still leave
        ' sn, vendorId and vendorName where FromStr expects them.
        Dim sent As New ClassWuLiuVendors With {.other = "冷链,加急", .sn = 12, .vendorId = "V-1", .vendorTel = "0571-1,0571-2", .vendorName = "顺达"}
        Dim got As New ClassWuLiuVendors
        Assert.True(got.FromStr(sent.ToString().Split(","c)))
        Assert.Equal(12, got.sn)
        Assert.Equal("V-1", got.vendorId)
        Assert.Equal("顺达", got.vendorName)
    End Sub

    <Fact>
    Public Sub XmlCmd_ACommandWithTwoSubCommandsComesBackWhole()
        ' As the later assert shows, the constructor's command and value become the first
        ' sub-command ("添加 A"), and the added one ("删除 B") comes second.
        Dim sent As New ClassXmlCmd(EnumXMLCommand.Pho, EnumXMLSubCommand.添加, "A")
        sent.SubCmdList.Add(New ClassXmlSubCmd(EnumXMLSubCommand.删除, "B"))
        Dim got As New ClassXmlCmd(EnumXMLCommand.Vhl, EnumXMLSubCommand.无, "")
        ' got's constructor arguments differ on purpose, and its list is cleared. The asserts can
        ' then pass only if FromStr sets Cmd and rebuilds the whole sub-command list from the
        ' text.
        got.SubCmdList.Clear()
        Assert.True(got.FromStr(sent.ToString()))
        Assert.Equal(EnumXMLCommand.Pho, got.Cmd)
        Assert.Equal({"添加 A", "删除 B"}, got.SubCmdList.Select(Function(s) s.SubCmd.ToString & " " & s.CmdValue))
    End Sub

    <Fact>
    Public Sub TransTask_ImportReadsTheRequisitionerFromTheColumnTheExportNamesSo()
        Dim m As New ClassTransTaskManager
        ' The export runs with a Nothing connection and empty filters. The path it returns is
        ' opened as the workbook whose first row holds the column headers.
        Dim file = m.ExportToExcel(CType(Nothing, IDbConnection), "任务", IO.Path.GetTempPath, "tt" & Guid.NewGuid.ToString("N") & ".xlsx", -1, Now, Now, "", "", "", "", "", "", "",
                                   EnumTransTaskWorkStatus.所有状态, "", EnumApproveStatus.所有状态, "", "", -1)
        Dim sr As New IO.MemoryStream
        Using wb As New ClosedXML.Excel.XLWorkbook(file)
            ' a row typed under the headers, each cell holding its own header's text
            Dim ws = wb.Worksheet(1)
            ' Every header text is copied into row 2, so each field holds its own column name. The
            ' requisitioner name therefore matches nobody, and the error names that column.
            For Each cell In ws.Row(1).CellsUsed
                ws.Cell(2, cell.Address.ColumnNumber).Value = cell.GetString
            Next
            ' Column 1 gets a task number in place of its header text.
            ws.Cell(2, 1).Value = "'20240301000001"
            ' The edited book is saved to memory, so the temporary file can be deleted before the
            ' import.
            wb.SaveAs(sr)
        End Using
        IO.File.Delete(file)
        ' The stream is rewound because SaveAs leaves it at its end, and the import reads from the
        ' current position.
        sr.Position = 0
        Assert.Equal("存在错误：第2行,申请人姓名不存在", m.ImportFromExcel(sr, Nothing, 1))
    End Sub

    <Fact>
    Public Sub TransTask_TheFullUpdateWritesTheOrgCodeAndBothPhones()
        Using con As IDbConnection = ModuleSql.GetIDbConntion(TableManagerTests.OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql))
            con.Open()
            ' the table is not in the shipped schema: each column as text takes what the manager writes
            Dim cols = "taskNo departAddr dstAddr humanCount materialCount expectedDepartDate expectedOnlineHour mustArrDate contactHuman contactPhone " &
                "departLng departLat dstLng dstLat departToCustomer arriveToCustomer workStatus approver approverName requisitioner requisitionerName " &
                "requestDate requestMemo approveDate approveMemo approveStatus dispatcher dispatcherName vehicleSn vehicleNo dispatchDate dispatchMemo " &
                "driverSn driverName smsToDriver driverAckDate distanceBef distanceAf actDepartDate actArriveDate departDateReport arriveDateReport " &
                "oilBef oilAf oilAdd distanceReport oilReport oilReportPer returnDate parkAddr parkLng parkLat createDate taskCancelMan updateDate " &
                "requesterOrgCode driverPhone dispatcherPhone taskName contractNo"
            ' A TEMP TABLE lives only for this connection's session. Its serial sn starts at 1,
            ' which is why GetClassBySn(con, 1) finds the row inserted below.
            ModuleSql.SqlExecuteNonQuery(con, "CREATE TEMP TABLE transTask (sn serial, " & String.Join(", ", cols.Split(" "c).Select(Function(c) c & " text")) & ")")
            Dim m As New ClassTransTaskManager
            Assert.Equal(1, m.Insert(con, New ClassTransTask With {.taskNo = "20240301000001", .requesterOrgCode = "A01", .driverPhone = "13900000001", .dispatcherPhone = "13900000002"}))
            Dim t = m.GetClassBySn(con, 1)
            t.requesterOrgCode = "B02" : t.driverPhone = "13900000003" : t.dispatcherPhone = "13900000004"
            ' The full update mode must write requesterOrgCode, driverPhone and dispatcherPhone,
            ' which the read-back then checks together.
            Assert.Equal(1, m.Update(con, t, EnumTransTaskUpdateMode.全部更新))
            Dim back = m.GetClassBySn(con, 1)
            Assert.Equal({"B02", "13900000003", "13900000004"}, {back.requesterOrgCode, back.driverPhone, back.dispatcherPhone})
        End Using
    End Sub
End Class
