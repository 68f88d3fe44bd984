Imports ClosedXML.Excel
Imports NetLibrary
Imports NetLibrary.WuYe

''' <summary>
''' Excel export with ClosedXML: ModuleExcel's DataTable export and ClassExcelHelper's list export,
''' read back by ClassExcelHelper's import.
''' </summary>
Public Class ExcelTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test writes into its own folder, named
    ''' with a fresh GUID.
    ''' </summary>
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "excel-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes the workbooks the test wrote, after each test.
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub DataTableGoesUnderAMergedTitle()
        Dim dt As New DataTable
        dt.Columns.Add("车牌", GetType(String))
        dt.Columns.Add("里程", GetType(Double))
        dt.Rows.Add("粤B12345", 12.5)
        dt.Rows.Add("粤B54321", 3.0)
        Dim file As String = IO.Path.Combine(dir, "report.xlsx")
        Dim err As String = ""
        ' The expected layout puts the title in row 1, merged at least over column 2, the headers
        ' in row 2 and the data from row 3. So the second data row, "粤B54321", lands in row 4.
        ModuleExcel.ExportDataTableToExcel(dt, "里程统计", "日报", file, 16, 11, "宋体", False, err)
        Assert.Equal("", err)
        Using book As New XLWorkbook(file)
            Dim sheet = book.Worksheet(1)
            ' Only the end of the sheet name is checked, so the export may put text before "日报".
            Assert.EndsWith("日报", sheet.Name)
            Assert.Equal("里程统计", sheet.Cell(1, 1).GetString())
            Assert.True(sheet.Cell(1, 2).IsMerged())
            Assert.Equal("车牌", sheet.Cell(2, 1).GetString())
            Assert.Equal("粤B54321", sheet.Cell(4, 1).GetString())
            Assert.Equal(12.5, sheet.Cell(3, 2).GetDouble())
        End Using
    End Sub

    <Fact>
    Public Sub WorkbookExportCountsTheTableRows()
        Dim dt As New DataTable
        dt.Columns.Add("车牌", GetType(String))
        For Each plate In {"粤B1", "粤B2", "粤B3"}
            dt.Rows.Add(plate)
        Next
        Dim msg As String = ""
        ' This overload takes no file path. It returns the workbook and reports the row count
        ' through msg. With the title in row 1 and the headers in row 2, the third plate sits in
        ' row 5 (2 + 3).
        Using book = ModuleExcel.ExportDataTableToExcel(dt, "车辆", "清单", 16, 11, "宋体", False, msg)
            Assert.Equal("粤B3", book.Worksheet(1).Cell(5, 1).GetString())
        End Using
        Assert.Equal("共计3行", msg)
    End Sub

    <Fact>
    Public Sub ListExportReadsBackThroughTheImport()
        Dim fees As New List(Of ClassWyFee) From {
            New ClassWyFee With {.YZXM = "张三", .JFXM = "wyf", .JFJE = 120.5D, .JFRQ = New Date(2024, 3, 1, 9, 30, 0)},
            New ClassWyFee With {.YZXM = "李四", .JFXM = "sf", .JFJE = 8D, .JFRQ = New Date(2024, 3, 2)}}
        ' The same property names choose and order the columns both for the export and for the
        ' import below.
        Dim cols As String() = {"YZXM", "JFXM", "JFJE", "JFRQ"}
        Dim err As String = ""
        Dim helper As New ClassExcelHelper
        Dim file As String = helper.ExportToExcel(Of ClassWyFee)("物业收费", dir, "fee.xlsx", cols, fees, err)
        Assert.Equal("", err)
        Using book As New XLWorkbook(file)
            ' The header row carries each column's description.
            Assert.Equal("业主姓名", book.Worksheet(1).Cell(1, 1).GetString())
        End Using
        ' Read back with the same column list, the rows come in sheet order. The decimal 120.5 and
        ' the date with its 09:30 time survive the round trip.
        Dim back = helper.ImportFromExcel(Of ClassWyFee)(file, cols, err)
        Assert.Equal("", err)
        Assert.Equal(2, back.Count)
        Assert.Equal("李四", back(1).YZXM)
        Assert.Equal("sf", back(1).JFXM)
        Assert.Equal(120.5D, back(0).JFJE)
        Assert.Equal(New Date(2024, 3, 1, 9, 30, 0), back(0).JFRQ)
    End Sub

    ''' <summary>
    ''' Handler for ImportExelNeedColValue: it judges each cell value, and a value of "x" makes that
    ''' row invalid.
    ''' </summary>
    Private Shared Sub RejectX(colName As String, ByRef colValue As String, ByRef isValide As Boolean)
        isValide = colValue <> "x"
    End Sub

    <Fact>
    Public Sub RejectedRowsAreNamedByTheirOwnRowNumbers()
        Dim file As String = IO.Path.Combine(dir, "rows.xlsx")
        Using book As New XLWorkbook()
            Dim sheet = book.Worksheets.Add("fee")
            sheet.Cell(1, 1).Value = "业主姓名"
            sheet.Cell(2, 1).Value = "x"
            sheet.Cell(3, 1).Value = "x"
            sheet.Cell(4, 1).Value = "张三"
            sheet.Cell(5, 1).Value = "李四"
            book.SaveAs(file)
        End Using
        Dim helper As New ClassExcelHelper
        AddHandler helper.ImportExelNeedColValue, AddressOf RejectX
        Dim err As String = ""
        Dim back = helper.ImportFromExcel(Of ClassWyFee)(file, {"YZXM"}, err)
        ' Sheet rows 2 and 3 hold "x". Each rejection appends "第n行YZXM不符合要求，舍弃", where n is the
        ' sheet row number rather than the index among data rows. The messages are joined with no
        ' separator, and only rows 4 and 5 come back.
        Assert.Equal("第2行YZXM不符合要求，舍弃第3行YZXM不符合要求，舍弃", err)
        Assert.Equal({"张三", "李四"}, back.Select(Function(f) f.YZXM))
    End Sub
End Class
