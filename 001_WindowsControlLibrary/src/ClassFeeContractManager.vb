' Moves fee contracts between the feeContract table and Excel workbooks, and supplies the insert,
' update, delete and query operations of InterfaceSqlCommon for that table. ImportFromExcel parses
' each data row into a ClassFeeContract in a fixed column order, then saves each one through
' GetClassBySn followed by Insert or Update. ExportToExcel writes the same columns in the same
' order from GetListBy, so an exported sheet can be edited and imported back. Most public
' operations come as a pair: a version taking a connection string opens a connection and calls the
' version taking an open IDbConnection. SQL is built by string formatting, with single quotes
' doubled in text values, and failures are caught and reported as -1, Nothing or a string rather
' than thrown.
Imports NetLibrary
Imports CommonDll
Imports System.Data.SqlClient
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.IO
Imports System.Text
''' <summary>
''' Holds no fields, so each method works only from its arguments and the database, and one instance
''' can serve any connection.
''' </summary>
Public Class ClassFeeContractManager
    Implements InterfaceSqlCommon(Of ClassFeeContract)
    ''' <summary>
    ''' Reads every worksheet of the workbook in the stream and saves its rows as contracts owned by
    ''' centersn. It returns an empty string when every row was parsed and saved. Otherwise it
    ''' returns the per-row parse messages and the failed contract numbers after a "存在错误：" prefix.
    ''' sqlCon is used as given and is never opened or closed here.
    ''' </summary>
    Public Function ImportFromExcel(ByVal sr As MemoryStream, ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As String
        Try
            Dim cOrgManager As New ClassVehicleInfoManager
            Dim sErr As New System.Text.StringBuilder
            Dim xlBook As XLWorkbook = New XLWorkbook(sr)
            Dim classs As New List(Of ClassFeeContract)
            For Each ws In xlBook.Worksheets
                Dim colnum As Integer = ws.ColumnCount
                ' Counts rows from 1 within each worksheet, so the first row of every sheet is
                ' skipped as a header. The count restarts for each sheet and is the row number
                ' shown in error messages.
                Dim rownum As Integer = 1
                For Each row In ws.Rows()
                    ' This is the 1-based column cursor. Each field reads column j and then
                    ' advances it, so the sheet must have the fourteen columns in ExportToExcel's
                    ' order: number, name, partner, start, end, total price, unit price, price
                    ' type, price model, total number, unit, isEnd, memo and sn.
                    Dim j As Integer = 1
                    If rownum > 1 Then
                        Try
                            Dim mClass As New ClassFeeContract
                            With mClass
                                .createMan = centersn
                                .contractNo = Trim(row.Cell(j).Value)
                                ' A blank contract number skips the row without an error. Continue
                                ' For jumps past the shared increment at the bottom of the row
                                ' loop, so rownum has to be advanced here to keep later row
                                ' numbers right. The note rows that ExportToExcel appends have
                                ' text in column 1, so they are not skipped here and would fail to
                                ' parse.
                                If (.contractNo.Length = 0) Then rownum = rownum + 1 : Continue For
                                j = j + 1
                                .contractName = Trim(row.Cell(j).Value)
                                ' When the name is blank, the contract number is used as the name.
                                ' For example, number "A1" with an empty name is stored with the
                                ' name "A1".
                                If (.contractName.Length = 0) Then .contractName = .contractNo
                                j = j + 1
                                .partner = Trim(row.Cell(j).Value)
                                j = j + 1
                                ' CDate parses with the current culture. An empty or unreadable
                                ' date throws, and the catch below then rejects the whole row, not
                                ' just this field.
                                .startDate = CDate(Trim(row.Cell(j).Value))
                                j = j + 1
                                .endDate = CDate(Trim(row.Cell(j).Value))
                                j = j + 1
                                .totalPrice = GetIntFromInput(Trim(row.Cell(j).Value))
                                j = j + 1
                                .singlePrice = GetIntFromInput(Trim(row.Cell(j).Value))
                                j = j + 1
                                ' Enum.Parse expects an enum member name, which is what
                                ' ExportToExcel writes with Enum.GetName, or a numeric string.
                                ' Unknown text throws and the row is rejected.
                                .priceType = [Enum].Parse(GetType(EnumFeeContractPriceType), Trim(row.Cell(j).Value))
                                j = j + 1
                                .priceModel = [Enum].Parse(GetType(EnumFeeContractPriceModel), Trim(row.Cell(j).Value))
                                j = j + 1
                                .totalNumber = GetIntFromInput(Trim(row.Cell(j).Value))
                                j = j + 1
                                .unit = Trim(row.Cell(j).Value)
                                j = j + 1
                                .isEnd = ConvertYesNoToBoolean(Trim(row.Cell(j).Value))
                                j = j + 1
                                .memo = Trim(row.Cell(j).Value)
                                j = j + 1
                                ' This value is not trimmed, unlike the other columns. It is the
                                ' stored row's sn, which later decides between insert and update.
                                .sn = GetIntFromInput(row.Cell(j).Value)
                                j = j + 1
                            End With
                            ' A contract is collected only after all fourteen columns have parsed,
                            ' so one bad cell drops the whole row.
                            classs.Add(mClass)
                        Catch ex As Exception
                            ' Each rejected row is logged and reported by its sheet row number and
                            ' the exception message. Parsing then continues with the next row.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_   ImportFromExcel")
                            sErr.AppendFormat("第{0}行,{1}", rownum, ex.Message)
                        End Try
                    End If
                    rownum = rownum + 1
                Next
            Next
            ' Saving starts only after every sheet has been parsed, so a bad row does not stop the
            ' good rows from being saved. Each contract is saved by its own statement, so rows
            ' saved before a later failure stay saved.
            If classs IsNot Nothing AndAlso classs.Count > 0 Then
                For Each mClass As ClassFeeContract In classs
                    ' sn decides between insert and update. If no stored row has that sn, a new
                    ' contract is inserted and the database supplies its sn. Otherwise the stored
                    ' row is overwritten, keeping its createDate and contractPhoto, but only when
                    ' it already belongs to centersn.
                    Dim oldClass As ClassFeeContract = GetClassBySn(sqlCon, mClass.sn)
                    ' Stays -1 when the stored row belongs to a different createMan. Such rows are
                    ' skipped and reported in the failure text just like a failed save.
                    Dim nRet As Integer = -1
                    If oldClass Is Nothing Then
                        ' A failed Insert or Update is added to the returned text.
                        nRet = Insert(sqlCon, mClass)
                    ElseIf oldClass.createMan = centersn Then
                        ' Neither value is read from the sheet, and Update writes every column.
                        ' Without these copies, the stored values would be overwritten by whatever
                        ' the new object holds.
                        mClass.createDate = oldClass.createDate
                        mClass.contractPhoto = oldClass.contractPhoto
                        nRet = Update(sqlCon, mClass)
                    End If
                    ' Failures are identified by contract number, not row number, because the row
                    ' position is no longer known at this point.
                    If nRet < 0 Then sErr.AppendFormat("合同编号{0},保存失败;", mClass.contractNo)

                Next
            End If
            Dim s = sErr.ToString
            ' The prefix is added only when there is at least one message, so an empty string
            ' always means full success.
            If s.Length > 0 Then
                s = "存在错误：" & s
            End If
            ImportFromExcel = s
        Catch ex As Exception
            ' This is reached when the workbook itself cannot be read or a save step throws. In
            ' that case the caller gets only the bare message, without the prefix, and nothing is
            ' logged.
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr, runs the export through the connection overload and disposes
    ''' the connection. It returns the saved path, or an empty string if opening or exporting fails.
    ''' </summary>
    Public Function ExportToExcel(ByVal dbStr As String, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer,
                                  ByVal beginDate As Date, ByVal endDate As Date, ByVal contractName As String, ByVal contractNo As String, ByVal partner As String) As String
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return ExportToExcel(sqlcon, pageHeader, dirSaveTo, fileName, centersn, beginDate, endDate, contractName, contractNo, partner)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_   ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds one sheet named pageHeader with headers in row 1, one contract per row from row 2,
    ''' and two note rows after the data. It saves the workbook to dirSaveTo\fileName and returns
    ''' that path, or an empty string after logging any failure.
    ''' </summary>
    Public Function ExportToExcel(ByVal sqlCon As IDbConnection, ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, ByVal centersn As Integer,
                                ByVal beginDate As Date, ByVal endDate As Date, ByVal contractName As String, ByVal contractNo As String, ByVal partner As String) As String
        Try
            Dim time = Now
            'create workbook
            Dim wb As New XLWorkbook
            'add worksheet
            Dim sA As IXLWorksheet = wb.Worksheets.Add(pageHeader)
            sA.Name = pageHeader
            Dim j As Integer
            Dim i As Integer
            j = 0
            i = 1
            j = 1
            ' Each header call passes the same row and column as both corners, so every header
            ' occupies one cell of row 1. The fourteen headers follow the column order that
            ' ImportFromExcel reads.
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "合同编号", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "合同号码", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "合同方", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "开始日期", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "结束日期", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "合同额度", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "单价", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "运价类型", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "运价模型", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "总数量", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "单位", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "是否结束", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "备注", 10, True, "")
            j = j + 1
            NetLibrary.ModuleExcel.ExcelMergeESheet(sA, i, j, i, j, "存储序号", 10, True, "")
            j = j + 1
            'set column width
            j = 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            sA.Columns(j, j).Width = 20
            j = j + 1
            i = i + 1 'so start row is 2
            Dim classs As List(Of ClassFeeContract)
            ' Uses the same filters as GetListBy. If the query fails it returns Nothing, and the
            ' sheet then holds only the headers and the note rows.
            classs = GetListBy(sqlCon, centersn, beginDate, endDate, contractName, contractNo, partner)
            If classs IsNot Nothing Then
                For Each oClass In classs
                    j = 1
                    ' The contract number and the numeric columns are written as strings that
                    ' start with an apostrophe.
                    sA.Cell(i, j).Value = "'" & Trim(oClass.contractNo)
                    j = j + 1
                    sA.Cell(i, j).Value = Trim(oClass.contractName)
                    j = j + 1
                    sA.Cell(i, j).Value = Trim(oClass.partner)
                    j = j + 1
                    sA.Cell(i, j).Value = oClass.startDate
                    j = j + 1
                    sA.Cell(i, j).Value = oClass.endDate
                    j = j + 1
                    sA.Cell(i, j).Value = "'" & oClass.totalPrice
                    j = j + 1
                    sA.Cell(i, j).Value = "'" & oClass.singlePrice
                    j = j + 1
                    ' Writes the member name so ImportFromExcel can read it back with Enum.Parse.
                    ' A stored value with no matching member gives Nothing here.
                    sA.Cell(i, j).Value = [Enum].GetName(GetType(EnumFeeContractPriceType), oClass.priceType)
                    j = j + 1
                    sA.Cell(i, j).Value = [Enum].GetName(GetType(EnumFeeContractPriceModel), oClass.priceModel)
                    j = j + 1
                    sA.Cell(i, j).Value = "'" & oClass.totalNumber
                    j = j + 1
                    sA.Cell(i, j).Value = oClass.unit
                    j = j + 1
                    ' ImportFromExcel reads this column back through ConvertYesNoToBoolean.
                    sA.Cell(i, j).Value = ConvertBooleanToYesNo(oClass.isEnd)
                    j = j + 1
                    sA.Cell(i, j).Value = oClass.memo
                    j = j + 1
                    ' The sn goes in the last column. On import it is the key that turns a row
                    ' into an update of this contract rather than a new insert.
                    sA.Cell(i, j).Value = "'" & oClass.sn
                    j = j + 1
                    i = i + 1
                Next
            End If
            ' The two notes go in column 1 directly under the last data row, because i already
            ' points at the next free row. Since column 1 is not blank, ImportFromExcel would
            ' treat these lines as data, which is why the note asks for them to be deleted before
            ' import.
            sA.Cell(i, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行;"
            sA.Cell(i + 1, 1).Value = "日期格式:2018-1-2;运价类型:里程,重量;运价模型:普通按里程,普通按重量；是否结束：是或否"
            'set border
            sA.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sA.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            NetLibrary.ModuleExcel.ExcelSetCellBackGroundESheet(sA, 1, 1, 1, 2, XLColor.Periwinkle)
            ' The path is joined with a literal backslash. For example, dirSaveTo "D:\exports" and
            ' fileName "a.xlsx" give "D:\exports\a.xlsx".
            Dim newFileName As String = dirSaveTo & "\" & fileName
            'save file
            wb.SaveAs(newFileName)
            Return newFileName
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_   ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Maps reader columns to fields by name. A missing column, or a DBNull that cannot be assigned
    ''' to its field, throws; that row is then logged and Nothing is returned. Every list method
    ''' here skips Nothing, so such a row silently drops out of the results.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassFeeContract Implements InterfaceSqlCommon(Of ClassFeeContract).GetClassFromReader
        Try
            Dim mClass As New ClassFeeContract
            With mClass
                .contractName = r("contractName")
                .contractNo = r("contractNo")
                .contractPhoto = r("contractPhoto")
                .createDate = r("createDate")
                .createMan = r("createMan")
                .endDate = r("endDate")
                .isEnd = r("isEnd")
                .memo = r("memo")
                .priceModel = r("priceModel")
                .priceType = r("priceType")
                .singlePrice = r("singlePrice")
                .sn = r("sn")
                .startDate = r("startDate")
                .totalNumber = r("totalNumber")
                .totalPrice = r("totalPrice")
                .unit = r("unit")
                .partner = r("partner")
            End With
            Return mClass
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts every field except sn, so the database supplies the new sn. Text is trimmed with
    ''' quotes doubled, numbers are written unquoted, and dates and isEnd are written as their
    ''' String.Format text in the current culture. It returns the SqlExecuteNonQuery result, or -1
    ''' after logging an exception; ImportFromExcel treats any negative value as a failed save.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Insert
        Try
            With t
                ' The enums are converted to Integer first because String.Format would otherwise
                ' write the member name, and the statement stores these columns as numbers.
                Dim priceType1 As Integer = .priceType
                Dim priceModel1 As Integer = .priceModel
                ' isEnd is a Boolean, so it is written as the quoted text 'True' or 'False'.
                Dim s As String = String.Format("INSERT INTO feeContract
                (contractNo, contractName, startDate, endDate, totalPrice, singlePrice, priceType, priceModel, totalNumber, unit, 
                isEnd, contractPhoto, memo, createMan, createDate,partner)
VALUES   ('{0}','{1}','{2}','{3}',{4},{5},{6},{7},{8},'{9}',
'{10}','{11}','{12}',{13},'{14}','{15}')", Replace(Trim(.contractNo), "'", "''"), Replace(Trim(.contractName), "'", "''"), .startDate,
.endDate, .totalPrice, .singlePrice, priceType1, priceModel1, .totalNumber, Replace(Trim(.unit), "'", "''"), .isEnd, Replace(Trim(.contractPhoto), "'", "''"), Replace(Trim(.memo), "'", "''"), .createMan, .createDate, Replace(Trim(.partner), "'", "''"))
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr, inserts through the connection overload and disposes the
    ''' connection. It returns -1 if opening fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Insert
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose sn equals t.sn, including createMan, createDate and
    ''' contractPhoto, so t must be fully filled first, as ImportFromExcel does before calling it.
    ''' The sn itself is never changed, and it returns -1 after logging an exception.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Update
        Try
            With t
                Dim priceType1 As Integer = .priceType
                Dim priceModel1 As Integer = .priceModel
                Dim s As String = String.Format("UPDATE  feeContract
SET         contractNo ='{0}', contractName ='{1}', startDate ='{2}', endDate ='{3}', totalPrice ={4}, 
singlePrice ={5}, priceType ={6}, priceModel ={7},  totalNumber ={8}, unit ='{9}', 
isEnd ='{10}', contractPhoto ='{11}', memo ='{12}', createMan ={13}, createDate ='{14}',partner='{15}'  where sn={16}", Replace(Trim(.contractNo), "'", "''"), Replace(Trim(.contractName), "'", "''"), .startDate, .endDate, .totalPrice, .singlePrice, priceType1, priceModel1, .totalNumber, Replace(Trim(.unit), "'", "''"), .isEnd, Replace(Trim(.contractPhoto), "'", "''"), Replace(Trim(.memo), "'", "''"), .createMan, .createDate, Replace(Trim(.partner), "'", "''"), .sn)
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr, updates through the connection overload and disposes the
    ''' connection. It returns -1 if opening fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Update
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return Update(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only t.sn is used; all other fields of t are ignored. The statement is the same one
    ''' DeleteBySn runs.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Delete
        Try
            Dim s As String = String.Format("delete from feeContract where sn ={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection from dbStr, deletes through the connection overload and disposes the
    ''' connection. It returns -1 on failure.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassFeeContract) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).Delete
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return Delete(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and removes the row with this sn through DeleteBySn. The row is deleted
    ''' with a DELETE statement, not marked.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).DeleteByFlag
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return DeleteBySn(cn, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the row whose sn matches and returns the SqlExecuteNonQuery result, or -1 after
    ''' logging an exception.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeContract).DeleteByFlag
        Try
            Dim s As String = String.Format("delete from feeContract where sn ={0}", sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and returns the contracts created by centersn, or Nothing on failure.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassFeeContract) Implements InterfaceSqlCommon(Of ClassFeeContract).GetListByFlag
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return GetListByCentersn(cn, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches createMan exactly and applies no ordering. Unlike GetListBy, -1 here is treated as
    ''' an ordinary value, not as "all creators".
    ''' </summary>
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassFeeContract) Implements InterfaceSqlCommon(Of ClassFeeContract).GetListByFlag
        Try
            Dim s As String = String.Format("SELECT   feeContract.*  
FROM      feeContract WHERE   ( createMan= {0})", centersn)
            Dim classs As New List(Of ClassFeeContract)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetListByCentersn")
                Dim oclass As ClassFeeContract
                While r.Read
                    oclass = GetClassFromReader(r)
                    If oclass IsNot Nothing Then
                        classs.Add(oclass)
                    End If
                End While
            End Using
            Return classs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, runs the filtered query through the connection overload and disposes the
    ''' connection. It returns Nothing on failure.
    ''' </summary>
    Public Function GetListBy(ByVal dbStr As String, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal contractName As String, ByVal contractNo As String, ByVal partner As String) As List(Of ClassFeeContract)
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return GetListBy(cn, centersn, beginDate, endDate, contractName, contractNo, partner)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Each active filter adds one condition, and the conditions are joined with AND; with no
    ''' active filters every row is returned. For example, centersn 5, contractNo "A1", equal dates
    ''' and blank name and partner give SELECT * FROM feeContract where createMan=5 and contractNo
    ''' like '%A1%'.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal centersn As Integer, ByVal beginDate As Date, ByVal endDate As Date, ByVal contractName As String, ByVal contractNo As String, ByVal partner As String) As List(Of ClassFeeContract)
        Try
            Dim s As String = String.Format("SELECT * FROM feeContract ")
            Dim sTemp As New List(Of String)
            ' A date condition is added only when beginDate is strictly earlier than endDate;
            ' equal or reversed dates mean no date filter. BETWEEN is inclusive, and a contract
            ' matches when its start or end date falls in the range. A contract that starts before
            ' the range and ends after it therefore does not match.
            If beginDate < endDate Then
                sTemp.Add(String.Format(" ((startDate between '{0}' and '{1}') or (enddate between '{0}' and '{1}')) ", beginDate, endDate))
            End If
            ' Trim turns Nothing into an empty string, so a missing name, number or partner means
            ' no filter on it.
            contractName = Trim(contractName)
            contractNo = Trim(contractNo)
            partner = Trim(partner)
            ' Passing -1 means contracts from every creator.
            If centersn <> -1 Then
                sTemp.Add(String.Format(" createMan={0} ", centersn))
            End If
            If contractName.Length > 0 Then
                ' Quotes are doubled, but % and _ typed by the user still act as LIKE wildcards
                ' inside the substring match.
                sTemp.Add(String.Format(" contractName like '%{0}%' ", Replace(contractName, "'", "''")))
            End If
            If contractNo.Length > 0 Then
                sTemp.Add(String.Format(" contractNo like '%{0}%' ", Replace(contractNo, "'", "''")))
            End If
            If partner.Length > 0 Then
                sTemp.Add(String.Format(" partner like '%{0}%' ", Replace(partner, "'", "''")))
            End If
            Dim ss As String = String.Join(" and ", sTemp)
            If ss.Length > 0 Then
                s = String.Format("{0} where {1}", s, ss)
            End If
            Dim classs As New List(Of ClassFeeContract)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetListBy")
                Dim oclass As ClassFeeContract
                While r.Read
                    oclass = GetClassFromReader(r)
                    If oclass IsNot Nothing Then
                        classs.Add(oclass)
                    End If
                End While
            End Using
            Return classs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the contracts whose creator belongs to orgCode, or Nothing on
    ''' failure.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassFeeContract) Implements InterfaceSqlCommon(Of ClassFeeContract).GetListByFlag
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return GetListByOrgCode(cn, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Joins on UserInfo.Centersn. If several UserInfo rows share that Centersn and orgCode, each
    ''' matching contract appears once per such row.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, ByVal orgCode As String) As List(Of ClassFeeContract) Implements InterfaceSqlCommon(Of ClassFeeContract).GetListByFlag
        Try
            Dim classs As New List(Of ClassFeeContract)
            Dim s As String = String.Format("SELECT   feeContract.*  
FROM      feeContract INNER JOIN
                UserInfo ON feeContract.createMan = UserInfo.Centersn
 where UserInfo.orgCode='{0}'", Replace(Trim(orgCode), "'", "''"))
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetListByOrgCode")
                Dim oclass As ClassFeeContract
                While r.Read
                    oclass = GetClassFromReader(r)
                    If oclass IsNot Nothing Then
                        classs.Add(oclass)
                    End If
                End While
            End Using
            Return classs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and looks up a contract by its number, returning Nothing on failure.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal contractNo As String) As ClassFeeContract Implements InterfaceSqlCommon(Of ClassFeeContract).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByContractNo(sqlCon, contractNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetClassByContractNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches the trimmed number exactly. If several rows share the number, the first row the
    ''' reader returns is used. It returns Nothing when no row matches or when reading fails.
    ''' </summary>
    Public Function GetClassByContractNo(ByVal sqlCon As IDbConnection, ByVal contractNo As String) As ClassFeeContract Implements InterfaceSqlCommon(Of ClassFeeContract).GetClassByFlag
        Try
            Dim s As String = String.Format("SELECT * FROM feeContract WHERE   (contractNo= '{0}' )", Replace(Trim(contractNo), "'", "''"))
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetClassByContractNo")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetClassByContractNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and looks up a contract by sn, returning Nothing on failure.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassFeeContract Implements InterfaceSqlCommon(Of ClassFeeContract).GetClassByFlag
        Try
            Using sqlcon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassBySn(sqlcon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the row with this sn, or Nothing. ImportFromExcel takes Nothing to mean the row does
    ''' not exist and inserts, so a failed lookup here also leads to an insert.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassFeeContract Implements InterfaceSqlCommon(Of ClassFeeContract).GetClassByFlag
        Try
            Dim s As String = String.Format("SELECT feeContract.* 
FROM      feeContract WHERE   (feeContract.sn = {0} )", sn)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection, runs the query through the connection overload and disposes the
    ''' connection. It returns Nothing on failure.
    ''' </summary>
    Public Function GetEndServiceList(ByVal dbStr As String, ByVal centersn As Integer, ByVal lastMonth As Integer) As List(Of ClassFeeContract)
        Try
            Using cn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                cn.Open()
                Return GetEndServiceList(cn, centersn, lastMonth)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetEndServiceList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the contracts whose endDate is on or before the current time minus lastMonth months,
    ''' limited to one creator unless centersn is -1. For example, lastMonth 3 selects contracts
    ''' that ended at least three months ago, 0 selects those ended by now, and -1 also includes
    ''' those ending within the next month.
    ''' </summary>
    Public Function GetEndServiceList(ByVal sqlCon As IDbConnection, ByVal centersn As Integer, ByVal lastMonth As Integer) As List(Of ClassFeeContract)
        Try
            ' The cutoff keeps the current time of day and is written as text in the current
            ' culture.
            Dim s As String = String.Format(" select * from feeContract where endDate<='{0}'", DateAndTime.DateAdd(DateInterval.Month, 0 - lastMonth, Now))
            If centersn <> -1 Then
                s = String.Format("{0} and createMan={1}", s, centersn)
            End If
            Dim classs As New List(Of ClassFeeContract)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, s, "ClassFeeContractManager_  GetEndServiceList")
                Dim oclass As ClassFeeContract
                While r.Read
                    oclass = GetClassFromReader(r)
                    If oclass IsNot Nothing Then
                        classs.Add(oclass)
                    End If
                End While
            End Using
            Return classs
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeContractManager_  GetEndServiceList")
        End Try
        Return Nothing
    End Function

End Class
