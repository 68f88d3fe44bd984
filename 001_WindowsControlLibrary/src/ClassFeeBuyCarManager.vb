' Moves vehicle purchase-cost records between the feeBuyCar table and Excel workbooks, and
' implements the shared insert, update, delete and lookup operations for that table. Most
' operations come in pairs: one overload takes a connection string, opens a connection inside a
' Using block and delegates to the overload that takes an open IDbConnection. That overload builds
' SQL text with String.Format and runs it through SqlExecuteNonQuery or SqlGetReader. Import
' parses sheet rows and resolves each plate to a vehicle serial, then uses GetClassByVehicleSn to
' choose Insert or Update; export fetches rows through GetListBy. Exceptions are caught inside
' each method, and callers receive -1, Nothing, an empty string or message text instead.
Imports NetLibrary
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleExcel
Imports CommonDll
Imports ClosedXML.Excel

''' <summary>
''' The class holds no fields, so each call works only with the connection or connection string
''' passed to it.
''' </summary>
Public Class ClassFeeBuyCarManager : Implements InterfaceSqlCommon(Of ClassFeeBuyCar)
#Region "Import_Export_Excel"
    ''' <summary>
    ''' Reads every worksheet in the stream. Row 1 of each sheet is a header; columns 1 to 6 are
    ''' plate, buy date, receipt, provider, car fee and extra fee. Returns an empty string when
    ''' nothing went wrong, otherwise the collected row messages after a prefix.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            ' Used only to turn a plate into a vehicle serial through GetVehicleInfoByVno.
            Dim x As New ClassVehicleInfoManager
            Dim sb As New System.Text.StringBuilder
            Dim workbook As New ClosedXML.Excel.XLWorkbook(sr)
            Dim l As New List(Of ClassFeeBuyCar)
            For Each worksheet As IXLWorksheet In workbook.Worksheets
                Dim columnCount As Integer = worksheet.ColumnCount()
                ' nRow restarts at 1 for each sheet and counts rows as they are enumerated; it is
                ' the row number quoted in messages.
                Dim nRow = 1
                For Each row As IXLRow In worksheet.Rows()
                    ' i is the column cursor, reset for every row. The order of the assignments
                    ' below fixes which column feeds which field.
                    Dim i As Integer = 1

                    ' Row 1 is the header and is never parsed.
                    If nRow > 1 Then
                        Try
                            Dim o As ClassFeeBuyCar = New ClassFeeBuyCar()
                            With o
                                .vehicleNo = Trim(row.Cell(i).Value)
                                ' A blank plate skips the row without any message. Continue For
                                ' leaves the row loop body, so nRow must be advanced here or the
                                ' increment at the bottom would be missed.
                                If (.vehicleNo.Length = 0) Then
                                    nRow += 1
                                    Continue For
                                End If
                                Dim v As ClassVehicleInfo = x.GetVehicleInfoByVno(.vehicleNo, sqlCon, False, False, -1)
                                ' An unknown plate adds a message with the row number and plate,
                                ' and the row is not imported.
                                If v Is Nothing Then
                                    sb.AppendFormat("第{0}行,{1}", nRow, .vehicleNo + "不存在")
                                    nRow += 1
                                    Continue For
                                End If
                                o.vehicleSn = v.vehiclesn
                                i += 1

                                ' CDate and CDec throw on text they cannot convert, for example an
                                ' empty fee cell or "abc". The Catch below then reports that row
                                ' with the exception message and leaves it out of the list.
                                .buyDate = CDate(Trim(row.Cell(i).Value))

                                i += 1
                                .receipt = Trim(row.Cell(i).Value)

                                i += 1
                                .provider = Trim(row.Cell(i).Value)

                                i += 1
                                .carFee = CDec(Trim(row.Cell(i).Value))

                                i += 1
                                .extFee = CDec(Trim(row.Cell(i).Value))
                                i += 1
                            End With
                            ' Only rows whose six columns all convert get here. Fields the sheet
                            ' does not carry, such as useYearLimit, maintenancePeriod and
                            ' receiptPhoto, keep whatever the ClassFeeBuyCar constructor gives
                            ' them.
                            l.Add(o)

                        Catch ex As Exception
                            ' A bad row is logged and reported, and the loop goes on with the next
                            ' row.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_  ImportFromExcel")
                            sb.AppendFormat("第{0}行,{1}", nRow, ex.Message)

                        End Try
                    End If
                    ' Reached for the header row, for imported rows and for rows that failed
                    ' inside the Try.
                    nRow += 1
                Next
            Next
            ' Writing starts only after all sheets are parsed, so a parse error in one row does
            ' not stop the other rows from being saved.
            If Not l Is Nothing AndAlso l.Count > 0 Then
                For Each m As ClassFeeBuyCar In l
                    ' Each vehicle is checked against the database at write time. If the same
                    ' vehicle appears twice in the workbook, the first row is inserted and the
                    ' second goes through Update. A failed Insert or Update is named in the
                    ' returned text by its vehicle.
                    Dim existing As ClassFeeBuyCar = GetClassByVehicleSn(sqlCon, m.vehicleSn)
                    If existing Is Nothing Then
                        ' Only a negative result counts as a failure; a zero result from
                        ' SqlExecuteNonQuery adds no message.
                        If Me.Insert(sqlCon, m) < 0 Then sb.AppendFormat("{0},{1}", m.vehicleNo, "保存失败")
                    Else
                        ' Update matches on sn, so the stored record's sn is copied in. Update
                        ' then overwrites every column it sets, including providerPhone,
                        ' providerAddr, useYearLimit, maintenancePeriod and receiptPhoto, with the
                        ' values of the imported object.
                        m.sn = existing.sn
                        If Me.Update(sqlCon, m) < 0 Then sb.AppendFormat("{0},{1}", m.vehicleNo, "保存失败")
                    End If
                Next
            End If
            Dim s As String = sb.ToString
            ' The prefix is added only when at least one message exists, so an empty result means
            ' every row was handled.
            If s.Length > 0 Then
                s = "存在错误：" & s
            End If
            Return s
        Catch ex As Exception
            ' Reached when the stream cannot be opened as a workbook or an unexpected error
            ' occurs. The bare exception message is returned without the prefix and without
            ' logging.
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens its own connection for the export and returns an empty string if the connection fails.
    ''' The inner overload also returns an empty string on failure.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String,
                                  centersn As Integer, buyBeginDate As Date, buyEndDate As Date, provider As String,
                                  vehicleNo As String, vendor As String, transType As String,
                                  yingYunStatus As EnumYingYunStatus, vehicleType As ModuleEnum.EnumCarTypeCn, vehicleModule As String) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn,
                                     buyBeginDate, buyEndDate, provider, vehicleNo, vendor, transType, yingYunStatus, vehicleType, vehicleModule)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds one sheet named pageHeader with headers in row 1 and data from row 2, saves it to
    ''' dirSaveTo\fileName and returns that path. The filter parameters pass unchanged to GetListBy.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String,
                                  centersn As Integer, buyBeginDate As Date, buyEndDate As Date, provider As String,
                                  vehicleNo As String, vendor As String, transType As String,
                                  yingYunStatus As EnumYingYunStatus, vehicleType As ModuleEnum.EnumCarTypeCn, vehicleModule As String) As String
        Try
            Dim ndtNow = Now
            Dim workbook As New XLWorkbook()

            ' ClosedXML throws on a sheet name it rejects; the Catch then logs the error and the
            ' method returns an empty string.
            Dim workSheet As IXLWorksheet = workbook.Worksheets.Add(pageHeader)

            workSheet.Name = pageHeader
            Dim nCol = 0
            Dim nRow = 1

            nCol = 1
            ' Start and end coordinates are equal, so each call addresses a single header cell.
            ' The column order here matches the order rows are written below and the order
            ' ImportFromExcel reads.
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "车牌号", 10)
            nCol += 1
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "购车日期", 10)
            nCol += 1
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "发票号码", 10)
            nCol += 1
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "供货商", 10)
            nCol += 1
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "购车费用", 10)
            nCol += 1
            ExcelMergeESheet(workSheet, nRow, nCol, nRow, nCol, "附加费用", 10)
            Dim x = 1
            ' All six columns get a width of 20.
            workSheet.Columns(x, x).Width = 20
            x += 1
            workSheet.Columns(x, x).Width = 20
            x += 1
            workSheet.Columns(x, x).Width = 20
            x += 1
            workSheet.Columns(x, x).Width = 20
            x += 1
            workSheet.Columns(x, x).Width = 20
            x += 1
            workSheet.Columns(x, x).Width = 20

            nRow += 1

            ' If the query fails it returns Nothing, and the file is still saved with only the
            ' header row.
            Dim list = GetListBy(sqlCon, centersn, buyBeginDate, buyEndDate, provider,
                                 vehicleNo, vendor, transType, yingYunStatus, vehicleType, vehicleModule)
            If list IsNot Nothing Then
                For Each c As ClassFeeBuyCar In list
                    nCol = 1
                    workSheet.Cell(nRow, nCol).Value = Trim(c.vehicleNo)
                    nCol += 1
                    ' Trim turns the Date into text, so the cell holds the date as a string in the
                    ' current culture's format.
                    workSheet.Cell(nRow, nCol).Value = Trim(c.buyDate)
                    nCol += 1
                    workSheet.Cell(nRow, nCol).Value = "'" & Trim(c.receipt)
                    nCol += 1
                    workSheet.Cell(nRow, nCol).Value = Trim(c.provider)
                    nCol += 1
                    workSheet.Cell(nRow, nCol).Value = "'" & Trim(c.carFee)
                    nCol += 1
                    workSheet.Cell(nRow, nCol).Value = "'" & Trim(c.extFee)
                    nCol += 1
                    nRow += 1
                Next
            End If
            '外边框
            workSheet.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            '内边框
            workSheet.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(workSheet, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The path is joined with a literal backslash, so a dirSaveTo that ends in a separator
            ' produces a doubled one.
            Dim fnRet = dirSaveTo & "\" & fileName
            workbook.SaveAs(fnRet)

            Return fnRet
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_  ExportToExcel")
        End Try
        Return ""
    End Function

#End Region
    ''' <summary>
    ''' Maps one reader row to an object by column name. vehicleNo is not set here; callers fill it
    ''' from the joined Vehicle column. If a column is missing or its value cannot be converted to
    ''' the property's type, the error is logged and Nothing is returned. The list readers skip such
    ''' rows.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassFromReader
        Try
            Dim o As ClassFeeBuyCar = New ClassFeeBuyCar With {
            .buyDate = r("buyDate"),
            .carFee = r("carFee"),
            .extFee = r("extFee"),
            .maintenancePeriod = r("maintenancePeriod"),
            .provider = r("provider"),
            .providerAddr = r("providerAddr"),
            .providerPhone = r("providerPhone"),
            .receipt = r("receipt"),
            .sn = r("sn"),
            .useYearLimit = r("useYearLimit"),
            .vehicleSn = r("vehicleSn"),
            .receiptPhoto = r("receiptPhoto"),
            .createMan = r("createMan"),
            .createDate = r("createDate")
        }
            Return o
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Text fields are trimmed and single quotes doubled, so receipt "O'Neil " becomes 'O''Neil'.
    ''' receiptPhoto is quote-doubled but not trimmed. Numbers and dates are written using
    ''' String.Format's default culture formatting. createDate is always the current time, not the
    ''' value from t. Returns SqlExecuteNonQuery's result, or -1 on an exception.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Insert
        Try
            With t
                Dim sqlCmd As String = String.Format("INSERT INTO feeBuyCar
                (vehicleSn, receipt, provider, providerPhone, providerAddr, carFee, extFee, buyDate, useYearLimit, 
                maintenancePeriod,receiptPhoto,createDate,createMan)
VALUES   ({0},'{1}','{2}','{3}','{4}',{5},{6},'{7}',{8},{9},'{10}','{11}',{12})",
                                                     .vehicleSn, Replace(Trim(.receipt), "'", "''"),
                                                     Replace(Trim(.provider), "'", "''"), Replace(Trim(.providerPhone), "'", "''"), Replace(Trim(.providerAddr), "'", "''"), .carFee,
                                                     .extFee, .buyDate, .useYearLimit, .maintenancePeriod, Replace(.receiptPhoto, "'", "''"),
                                                     Now, .createMan)
                Return SqlExecuteNonQuery(sqlCon, sqlCmd)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for a single insert and returns -1 if opening fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Placeholders are out of order: {10} is sn in the WHERE clause and {11} is receiptPhoto,
    ''' which must match the argument list. createDate and createMan are left unchanged. Unlike
    ''' Insert, receiptPhoto is trimmed here. An sn that matches no row is not turned into -1 here.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Update
        Try
            With t
                Dim sqlCmd As String = String.Format("UPDATE  feeBuyCar
SET         vehicleSn ={0}, receipt ='{1}', provider ='{2}', providerPhone ='{3}', providerAddr ='{4}', 
carFee ={5}, extFee ={6}, buyDate ='{7}', useYearLimit ={8}, maintenancePeriod ={9}, receiptPhoto='{11}' where sn={10}",
                                                     .vehicleSn, Replace(Trim(.receipt), "'", "''"),
                                                     Replace(Trim(.provider), "'", "''"), Replace(Trim(.providerPhone), "'", "''"), Replace(Trim(.providerAddr), "'", "''"), .carFee,
                                                     .extFee, .buyDate, .useYearLimit, .maintenancePeriod, .sn, Replace(Trim(.receiptPhoto), "'", "''"))
                Return SqlExecuteNonQuery(sqlCon, sqlCmd)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used; the other fields of t are ignored.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Delete
        Try
            Dim sqlCmd As String = String.Format("delete from feeBuyCar where sn ={0}", t.sn)

            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassFeeBuyCar) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The flag is treated as a vehicle serial, and every fee row for that vehicle is removed.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByVehicleSn(sqlCon, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' This overload and the one above implement the same interface member and differ only in their
    ''' first parameter's type.
    ''' </summary>
    Public Function DeleteByVehicleSn(sqlCon As IDbConnection, vehiclesn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeBuyCar).DeleteByFlag
        Try
            Dim sqlCmd As String = String.Format("delete from feeBuyCar where vehiclesn ={0}", vehiclesn)
            Return SqlExecuteNonQuery(sqlCon, sqlCmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ DeleteByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for GetListByCentersn and returns Nothing if opening fails.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The inner join through _Grouping leaves out vehicles with no grouping row. A vehicle with
    ''' several matching _Grouping rows for the center appears once per row. Returns an empty list
    ''' when nothing matches and Nothing on failure.
    ''' </summary>
    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeBuyCar) Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetListByFlag
        Try
            Dim sqlCmd As String = String.Format("SELECT   feeBuyCar.*,vehicle.VehicleNO 
FROM      feeBuyCar INNER JOIN
                Vehicle ON feeBuyCar.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN 
WHERE   (_Grouping.CenterSN = {0})", centersn)
            Dim l As New List(Of ClassFeeBuyCar)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlCmd, "ClassFeeBuyCarManager_ GetListByCentersn")
                While r.Read
                    Dim o As ClassFeeBuyCar = GetClassFromReader(r)
                    If o IsNot Nothing Then
                        o.vehicleNo = r("vehicleNo")
                        l.Add(o)
                    End If
                End While
            End Using

            Return l
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the filtered query and returns Nothing if opening fails.
    ''' </summary>
    Public Function GetListBy(dbStr As String, centersn As Integer, buyBeginDate As Date, buyEndDate As Date, provider As String,
                              vehicleNo As String, vendor As String, transType As String,
                              yingYunStatus As EnumYingYunStatus, vehicleType As ModuleEnum.EnumCarTypeCn, vehicleModule As String) As List(Of ClassFeeBuyCar)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, buyBeginDate, buyEndDate,
                                 provider, vehicleNo, vendor, transType, yingYunStatus, vehicleType, vehicleModule)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each filter is added only when it is set, and the filters are joined with AND. For example,
    ''' centersn 3, provider "Li", equal dates, empty text and 所有 for both enums give: where
    ''' _Grouping.CenterSN=3 and feeBuyCar.provider like '%Li%'.
    ''' </summary>
    Public Function GetListBy(sqlCon As IDbConnection, centersn As Integer, buyBeginDate As Date, buyEndDate As Date, provider As String,
                              vehicleNo As String, vendor As String, transType As String,
                              yingYunStatus As EnumYingYunStatus, vehicleType As ModuleEnum.EnumCarTypeCn, vehicleModule As String) As List(Of ClassFeeBuyCar)
        Try
            Dim sqlCmd As String = String.Format("SELECT   feeBuyCar.*,vehicle.vehicleno 
FROM      feeBuyCar INNER JOIN
                Vehicle ON feeBuyCar.vehicleSn = Vehicle.VehicleSN INNER JOIN
                _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN ")
            Dim l As Generic.List(Of String) = New List(Of String)
            ' Equal or reversed dates add no date filter. BETWEEN includes both ends, and the
            ' dates are written with their time part by default formatting.
            If (buyBeginDate < buyEndDate) Then l.Add(String.Format(" feeBuyCar.buyDate between '{0}' and '{1}' ", buyBeginDate, buyEndDate))
            ' Visual Basic's Trim returns an empty string for Nothing, so a Nothing argument acts
            ' as no filter.
            provider = Trim(provider)
            vehicleNo = Trim(vehicleNo)
            vendor = Trim(vendor)
            transType = Trim(transType)
            vehicleModule = Trim(vehicleModule)
            ' -1 means all centers.
            If (centersn <> -1) Then l.Add(String.Format(" _Grouping.CenterSN={0} ", centersn))
            If provider.Length > 0 Then l.Add(String.Format(" feeBuyCar.provider like '%{0}%' ", Replace(provider, "'", "''")))
            If vehicleNo.Length > 0 Then l.Add(String.Format(" vehicle.VehicleNO like '%{0}%' ", Replace(vehicleNo, "'", "''")))
            If vendor.Length > 0 Then l.Add(String.Format(" vehicle.vendor like '%{0}%' ", Replace(vendor, "'", "''")))
            If transType.Length > 0 Then l.Add(String.Format(" vehicle.transType like '%{0}%' ", Replace(transType, "'", "''")))
            ' The enum is copied to an Integer first; formatting the enum itself would write the
            ' member name instead of the number.
            Dim yStatus As Integer = yingYunStatus
            If yingYunStatus <> EnumYingYunStatus.所有 Then l.Add(String.Format(" vehicle.yingYunStatus={0} ", yStatus))
            Dim vType As Integer = vehicleType
            If vehicleType <> ModuleEnum.EnumCarTypeCn.所有 Then l.Add(String.Format(" vehicle.VehicleType={0} ", vType))
            If vehicleModule.Length > 0 Then l.Add(String.Format(" vehicle.vehicleModule like '%{0}%' ", Replace(vehicleModule, "'", "''")))
            Dim sqlwhere As String = String.Join(" and ", l)
            ' With no filters, every fee row that has both a vehicle and a grouping row is
            ' returned.
            If sqlwhere.Length > 0 Then sqlCmd = String.Format("{0} where {1}", sqlCmd, sqlwhere)
            Dim ll As New List(Of ClassFeeBuyCar)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlCmd, "ClassFeeBuyCarManager_ GetListBy")
                While r.Read
                    Dim o As ClassFeeBuyCar = GetClassFromReader(r)
                    If o IsNot Nothing Then
                        o.vehicleNo = r("vehicleNo")
                        ll.Add(o)
                    End If
                End While
            End Using

            Return ll
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for a single lookup and returns Nothing if opening fails.
    ''' </summary>
    Public Function GetClassByVehicleSn(dbStr As String, vehicleSn As Integer) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByVehicleSn(sqlCon, vehicleSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetClassByVehicleSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins only Vehicle, not _Grouping, so no center filter applies. ImportFromExcel uses the
    ''' result to choose between Insert and Update. With no ORDER BY, the record returned when
    ''' several rows share a vehicle is whichever the database returns first.
    ''' </summary>
    Public Function GetClassByVehicleSn(sqlCon As IDbConnection, vehicleSn As Integer) As ClassFeeBuyCar Implements InterfaceSqlCommon(Of ClassFeeBuyCar).GetClassByFlag
        Try
            Dim sqlCmd As String = String.Format("SELECT   feeBuyCar.*, Vehicle.VehicleNO 
FROM      feeBuyCar INNER JOIN
                Vehicle ON feeBuyCar.vehicleSn = Vehicle.VehicleSN
WHERE   (feeBuyCar.vehicleSn = {0})", vehicleSn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlCmd, "ClassFeeBuyCarManager_ GetClassByVehicleSn")
                While r.Read
                    Dim o As ClassFeeBuyCar = GetClassFromReader(r)
                    If o IsNot Nothing Then o.vehicleNo = r("VehicleNO")
                    ' Returns inside the loop, so at most one row is read and the Using block
                    ' disposes the reader. No row, or a row GetClassFromReader cannot map, gives
                    ' Nothing.
                    Return o
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeBuyCarManager_ GetClassByVehicleSn")
        End Try
        Return Nothing
    End Function
End Class
