' Moves driver licence review fee records between the feeDriverCardReview table and Excel
' workbooks, and provides the data access that InterfaceSqlCommon requires. Export writes a header
' row, then one row per record returned by GetListBy, then a closing note row, and puts the stored
' sn in the last column. Import reads the same eleven-column layout back, resolves each licence
' number to a driver, and uses GetClassBySn on each row to choose between Insert and Update. Every
' query joins the driver table, and every reader row passes through GetClassFromReader before
' driverName and zhengShu are filled from the joined columns. Overloads that take a connection
' string open and dispose their own connection and forward to the overload that takes an open
' IDbConnection. Failures are logged and come back as -1, Nothing or an empty string instead of
' exceptions.
Imports System.Data.SqlClient
Imports System.Text
Imports ClosedXML.Excel
Imports System.IO
Imports NetLibrary
Imports CommonDll

Partial Public Class ClassFeeDriverCardReviewManager
    Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview)

    ''' <summary>
    ''' 特殊化：存储序号存在则更新，否则插入
    ''' </summary>
    ''' <param name="sr"></param>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        ' The result is an empty string when every row was read and saved, and otherwise a
        ' prefixed run of row messages. An exception raised while loading the workbook or walking
        ' the sheets returns only its message, and then nothing is written, because saving starts
        ' after reading ends.
        Try
            Dim classMan As New ClassDriverManager
            Dim stb As New StringBuilder
            ' The workbook is opened from the stream as it is given. Rows from all worksheets go
            ' into lst before any database call is made, so a bad row in one sheet does not stop
            ' good rows in other sheets from being saved.
            Dim workBook As New XLWorkbook(sr)
            Dim lst As New List(Of ClassFeeDriverCardReview)
            For Each ws In workBook.Worksheets
                ws.ColumnCount()
                ' index is the row number inside the current sheet and restarts at 1 for each
                ' sheet. Row 1 of every sheet is skipped as a header, and the row messages quote
                ' index.
                Dim index As Integer = 1
                For Each r In ws.Rows()
                    ' j walks the columns in the order ExportToExcel writes them: driverName,
                    ' zhengShu, reviewDate, reviewFee, dockPoints, fineFee, otherFee, reviewPhoto,
                    ' batchMan, memo, sn. Adding or moving a column means changing both methods.
                    Dim j As Integer = 1
                    If index > 1 Then
                        Try
                            Dim typePieceFee As New ClassFeeDriverCardReview
                            With typePieceFee
                                .driverName = Trim(r.Cell(j).Value)
                                ' A blank first cell rejects the row. index is advanced here
                                ' because Continue For jumps past the increment at the bottom of
                                ' the loop, and without this the row numbers in later messages
                                ' would drift by one.
                                If .driverName.Length = 0 Then
                                    stb.AppendFormat("第{0}行,{1}", index, .driverName & "不存在")
                                    index += 1
                                    Continue For
                                End If
                                j += 1
                                .zhengShu = Trim(r.Cell(j).Value)
                                ' The licence number is what links the row to a driver. The name
                                ' from the first column is kept only for messages and is never
                                ' compared with the driver that is found, so a wrong name with a
                                ' valid licence still imports under that licence's driver.
                                Dim classDr = classMan.GetDriverByDriverZhengShu(.zhengShu, sqlCon)
                                If classDr Is Nothing Then
                                    ' When no driver has this licence number, the row is skipped
                                    ' with a message and index is advanced for the same reason as
                                    ' the blank-name case.
                                    stb.AppendFormat("第{0}行,{1}", index, .zhengShu & "不存在")
                                    index += 1
                                    Continue For
                                End If
                                .driverID = classDr.DriverID
                                j += 1
                                ' Trimmed cell text is assigned directly to each property. If a
                                ' value cannot be converted to the property's type, the assignment
                                ' throws and the Catch below handles it. That Catch logs the
                                ' error, records the row number with the exception message, and
                                ' leaves the row out of lst.
                                .reviewDate = Trim(r.Cell(j).Value)
                                j += 1
                                .reviewFee = Trim(r.Cell(j).Value)
                                j += 1
                                .dockPoints = Trim(r.Cell(j).Value)
                                j += 1
                                .fineFee = Trim(r.Cell(j).Value)
                                j += 1
                                .otherFee = Trim(r.Cell(j).Value)
                                j += 1
                                .reviewPhoto = Trim(r.Cell(j).Value)
                                j += 1
                                .batchMan = Trim(r.Cell(j).Value)
                                j += 1
                                .memo = Trim(r.Cell(j).Value)
                                j += 1
                                ' The last column holds the sn written by a previous export. A
                                ' blank or non-numeric value becomes -1, so the save loop treats
                                ' the row as new unless some record actually has sn -1.
                                Dim meSn = Trim(r.Cell(j).Value)
                                If meSn.Length = 0 Then
                                    .sn = -1
                                Else
                                    If IsNumeric(meSn) Then
                                        .sn = meSn
                                    Else
                                        .sn = -1
                                    End If
                                End If
                                j += 1
                            End With
                            ' Only rows that got through every column reach lst. A row that fails
                            ' partway is dropped whole and is never half-saved.
                            lst.Add(typePieceFee)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_  ImportFromExcel")
                            stb.AppendFormat("第{0}行,{1}", index, ex.Message)
                        End Try
                    End If
                    index += 1
                Next
            Next
            ' Saving starts only after every worksheet has been read. Insert and Update return -1
            ' on failure, and such a row is named in the returned text.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                For Each item In lst
                    ' GetClassBySn also returns Nothing when its lookup fails, or when the
                    ' record's driverID has no driver row, because of its inner join. Any such row
                    ' is inserted as a new record. When Insert is used, sn is not sent, so a
                    ' record's sn is kept only through the Update path.
                    If GetClassBySn(sqlCon, item.sn) Is Nothing Then
                        If Insert(sqlCon, item) < 0 Then stb.AppendFormat("{0},{1}", item.driverName, "保存失败")
                    Else
                        If Update(sqlCon, item) < 0 Then stb.AppendFormat("{0},{1}", item.driverName, "保存失败")
                    End If
                Next
            End If
            Dim msg As String
            msg = stb.ToString()
            ' The prefix is added only when there are messages, so callers can treat an empty
            ' return as full success.
            If msg.Length > 0 Then
                msg = "存在错误：" & msg
            End If
            Return msg
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the export. It returns the full saved path, or
    ''' an empty string when opening the connection or the export fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, njBeginDate As Date, njEndDate As Date, driverName As String, orgCode As String) As String
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, njBeginDate, njEndDate, driverName, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a new single-sheet workbook, fills it with the records GetListBy selects, and saves
    ''' it under dirSaveTo. The saved path is returned, and any failure is logged and gives an empty
    ''' string.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, njBeginDate As Date, njEndDate As Date, driverName As String, orgCode As String) As String
        Try
            Dim dtNow = Now

            Dim workBook As New XLWorkbook
            ' pageHeader becomes the sheet name, so it has to follow Excel's sheet-name rules. If
            ' it does not, the library throws and the method returns an empty string.
            Dim ws As IXLWorksheet = workBook.Worksheets.Add(pageHeader)
            ws.Name = pageHeader

            Dim j As Integer = 0
            Dim i As Integer
            i = 1
            j = 1
            ' Each header call passes the same cell as both start and end, so every title fills a
            ' single cell in row 1. The column order must match what ImportFromExcel reads.
            ExcelMergeESheet(ws, i, j, i, j, "姓名", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "驾驶证", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "年审日期", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "年审费用", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "违章扣分", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "违章罚款", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "其它费用", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "年审单据", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "经办人", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "备注", 10, True, "")
            j = j + 1
            ExcelMergeESheet(ws, i, j, i, j, "存储序号", 10, True, "")
            j = j + 1

            ' j goes back to 1 because the header steps left it past the last column. All eleven
            ' columns get a width of 20.
            j = 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ws.Columns(j, j).Width = 20
            j = j + 1
            ' i moves to row 2, where the data rows begin.
            i = i + 1


            ' If GetListBy fails it returns Nothing, and the sheet is then saved with only the
            ' header and the note row.
            Dim lst = GetListBy(sqlCon, centersn, njBeginDate, njEndDate, driverName, orgCode)
            If lst IsNot Nothing Then
                For Each re In lst
                    j = 1
                    ' Each record fills one row in the header's order. i is advanced after the
                    ' row, so i ends up on the first empty row.
                    ws.Cell(i, j).Value = Trim(re.driverName)
                    j = j + 1
                    ws.Cell(i, j).Value = Trim(re.zhengShu)
                    j = j + 1
                    ws.Cell(i, j).Value = Trim(re.reviewDate)
                    j = j + 1
                    ' The fee, points and sn values are written as text that starts with an
                    ' apostrophe. This differs from the name, date and text columns, which are
                    ' written as trimmed values.
                    ws.Cell(i, j).Value = "'" & Trim(re.reviewFee)
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & Trim(re.dockPoints)
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & Trim(re.fineFee)
                    j = j + 1
                    ws.Cell(i, j).Value = "'" & Trim(re.otherFee)
                    j = j + 1
                    ws.Cell(i, j).Value = Trim(re.reviewPhoto)
                    j = j + 1
                    ws.Cell(i, j).Value = Trim(re.batchMan)
                    j = j + 1
                    ws.Cell(i, j).Value = Trim(re.memo)
                    j = j + 1
                    ' Writing sn lets a re-import of this sheet update the same records instead of
                    ' adding copies. The note row that follows asks users to keep it unchanged.
                    ws.Cell(i, j).Value = "'" & Trim(re.sn)
                    j = j + 1

                    i = i + 1
                Next
            End If

            ' The note goes in the first column of the row after the last record. ImportFromExcel
            ' treats every row after the header as data, so this row has to be deleted before
            ' re-import. Otherwise it would be read as a record, and its blank licence cell would
            ' end up as an error message.
            ws.Cell(i, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"

            ' RangeUsed covers the header, the data and the note row, so the thick outer border
            ' and the thin inner lines also frame the note.
            ws.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            ws.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ' Colours the first two header cells.
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The path is built by joining with a backslash, so dirSaveTo is expected without a
            ' trailing separator.
            Dim fileSave As String = dirSaveTo & "\" & fileName
            workBook.SaveAs(fileSave)
            Return fileSave
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_  ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 数据解析填充 
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(r As IDataReader) As ClassFeeDriverCardReview Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetClassFromReader
        ' Maps feeDriverCardReview columns by name. driverName and zhengShu are left unset because
        ' they come from the driver table, and each caller fills them from the joined row. A
        ' conversion failure, such as a DBNull in a column whose property type cannot hold it, is
        ' logged and gives Nothing, and the list methods skip that row.
        Try
            Return New ClassFeeDriverCardReview With {
                .dockPoints = r.Item("dockPoints"),
                .reviewDate = r.Item("reviewDate"),
                .memo = r.Item("memo"),
                .otherFee = r.Item("otherFee"),
                .sn = r.Item("sn"),
                .createMan = r.Item("createMan"),
                .createDate = r.Item("createDate"),
                .driverID = r.Item("driverID"),
                .batchMan = r.Item("batchMan"),
                .reviewFee = r.Item("reviewFee"),
                .reviewPhoto = r.Item("reviewPhoto"),
                .fineFee = r.Item("fineFee")
           }
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

#Region "insert"

    ''' <summary>
    ''' Inserts one record without sn, so the database assigns it. createDate is always set to the
    ''' current time, not taken from t. The method returns the affected row count, or -1 after
    ''' logging an exception.
    ''' </summary>
    Function Insert(sqlCon As IDbConnection, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Insert
        Try
            Dim tt = t
            Using cmd = sqlCon.CreateCommand()
                cmd.CommandText = "INSERT INTO feeDriverCardReview
                ( driverID, reviewDate, reviewFee, dockPoints, fineFee,
otherFee, reviewPhoto, memo, createDate, createMan, 
                batchMan) 
 VALUES   (@driverID,@reviewDate,@reviewFee,@dockPoints,@fineFee,
 @otherFee,@reviewPhoto,@memo,@createDate,@createMan,@batchMan)"
                AddParameter(cmd, "@driverID", tt.driverID)
                AddParameter(cmd, "@reviewDate", tt.reviewDate)
                AddParameter(cmd, "@reviewFee", tt.reviewFee)
                AddParameter(cmd, "@dockPoints", tt.dockPoints)
                AddParameter(cmd, "@fineFee", tt.fineFee)
                AddParameter(cmd, "@otherFee", tt.otherFee)
                ' Trim turns Nothing into an empty string, so these text columns are stored as
                ' empty strings, never NULL. Untrimmed reference values that are Nothing reach the
                ' database as DBNull through AddParameter.
                AddParameter(cmd, "@reviewPhoto", Trim(tt.reviewPhoto))
                AddParameter(cmd, "@memo", Trim(tt.memo))
                AddParameter(cmd, "@createDate", Now)
                AddParameter(cmd, "@createMan", tt.createMan)
                AddParameter(cmd, "@batchMan", Trim(tt.batchMan))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Insert")
        End Try
        Return -1
    End Function

    Function Insert(dbStr As String, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Insert
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Insert")
        End Try
        Return -1
    End Function

#End Region

#Region "update"

    ''' <summary>
    ''' Overwrites every column of the record whose sn matches. createDate is set to the current
    ''' time on each update, and createMan is taken from t as given. Rows built by ImportFromExcel
    ''' never have createMan set by the import.
    ''' </summary>
    Function Update(sqlCon As IDbConnection, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Update
        Try
            Dim tt = t
            Using cmd = sqlCon.CreateCommand()
                cmd.CommandText = "UPDATE  feeDriverCardReview
SET         driverID =@driverID, reviewDate =@reviewDate, reviewFee =@reviewFee, dockPoints =@dockPoints, fineFee =@fineFee, 
otherFee =@otherFee, reviewPhoto =@reviewPhoto, memo =@memo, createDate =@createDate,  createMan =@createMan, 
batchMan =@batchMan where sn=@sn"
                AddParameter(cmd, "@driverID", tt.driverID)
                AddParameter(cmd, "@reviewDate", tt.reviewDate)
                AddParameter(cmd, "@reviewFee", tt.reviewFee)
                ' dockPoints is trimmed here but not in Insert, so the same input can reach the
                ' two statements in different forms.
                AddParameter(cmd, "@dockPoints", Trim(tt.dockPoints))
                AddParameter(cmd, "@fineFee", tt.fineFee)
                AddParameter(cmd, "@otherFee", tt.otherFee)
                AddParameter(cmd, "@reviewPhoto", Trim(tt.reviewPhoto))
                AddParameter(cmd, "@memo", Trim(tt.memo))
                AddParameter(cmd, "@createDate", Now)
                AddParameter(cmd, "@createMan", tt.createMan)
                AddParameter(cmd, "@batchMan", Trim(tt.batchMan))
                ' If no record has this sn, nothing changes and the method returns 0, not -1.
                ' ImportFromExcel counts only negative results as failures.
                AddParameter(cmd, "@sn", tt.sn)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Shared parameter helper for Insert and Update. Parameters are created through the command so
    ''' they match the connection's provider. A Nothing value is replaced by DBNull.Value so the
    ''' column is written as NULL. Value-type arguments arrive boxed and are never Nothing.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = If(value, DBNull.Value)
        cmd.Parameters.Add(p)
    End Sub

    Function Update(dbStr As String, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Update
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Update")
        End Try
        Return -1
    End Function

#Region "delete"

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Delete(sqlCon As IDbConnection, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Delete
        Try
            ' sn is an Integer formatted into the SQL text, so only digits reach the statement.
            ' The method returns what SqlExecuteNonQuery reports, or -1 after a logged exception.
            Dim cmdstr As String = String.Format("delete from feeDriverCardReview where sn ={0}", t.sn)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Delete(dbStr As String, t As ClassFeeDriverCardReview) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).Delete
        ' Opens its own connection, deletes the record matched by t.sn, and disposes the
        ' connection. It returns -1 if opening or deleting throws.
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Interface entry that removes all records of one driver, using a connection it opens and
    ''' disposes itself.
    ''' </summary>
    Function DeleteByFlag(dbStr As String, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).DeleteByFlag
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every review record of the given driver in one statement. driverID is an Integer, so
    ''' the text added to the SQL is always a number.
    ''' </summary>
    Function DeleteBydriverID(sqlCon As IDbConnection, driverID As Integer) As Integer
        Try
            Dim cmdstr As String = String.Format("delete from feeDriverCardReview where driverID ={0}", driverID)
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, cmdstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ DeleteBydriverID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Private, so it can only be reached through InterfaceSqlCommon. It forwards to
    ''' DeleteBydriverID on the caller's open connection.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, driverID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).DeleteByFlag
        Return DeleteBydriverID(sqlCon, driverID)
    End Function

#End Region

#End Region

#Region "query"

    ''' <summary>
    ''' Opens its own connection for GetListBydriverID and returns Nothing if opening or reading
    ''' fails.
    ''' </summary>
    Function GetListBydriverID(dbStr As String, driverID As Integer) As List(Of ClassFeeDriverCardReview)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns all records of one driver in the order the database returns them. The result is an
    ''' empty list when there are none and Nothing when the query throws. The oriDriverName alias
    ''' gives a single column name for the driver's name among the columns of both joined tables.
    ''' </summary>
    Function GetListBydriverID(sqlCon As IDbConnection, driverID As Integer) As List(Of ClassFeeDriverCardReview)
        Try
            Dim cmdstr As String = String.Format("SELECT   feeDriverCardReview.*,driver.* ,driver.driverName as oriDriverName 
FROM      feeDriverCardReview INNER JOIN
                driver ON feeDriverCardReview.driverID = driver.driverID 
WHERE   (feeDriverCardReview.driverID = {0})", driverID)
            Dim ls = New List(Of ClassFeeDriverCardReview)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetListBydriverID")
                While r.Read
                    ' A row that GetClassFromReader cannot map is skipped, so the list can hold
                    ' fewer entries than the query returned.
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                        ls.Add(cls)
                    End If
                End While
            End Using
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 得到一个队所有人员年审记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassFeeDriverCardReview) Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetListByFlag
        ' Interface entry mapped to GetListByCentersn. It opens and disposes its own connection
        ' and returns Nothing on failure.
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 得到一个队所有人员年审记录
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeDriverCardReview)
        ' Returns all records whose driver belongs to the given center. Unlike GetListBy, -1 has
        ' no special meaning here and matches only a center stored as -1.
        Try
            Dim cmdstr As String = String.Format("SELECT   feeDriverCardReview.*,driver.* ,driver.driverName as oriDriverName  
FROM      feeDriverCardReview INNER JOIN
                driver ON feeDriverCardReview.driverID = driver.driverID 
WHERE   (driver.CenterSN = {0})", centersn)
            Dim ls = New List(Of ClassFeeDriverCardReview)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetListByCentersn")
                While r.Read
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                        ls.Add(cls)
                    End If
                End While
            End Using
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface overload reachable only through InterfaceSqlCommon. It forwards to
    ''' GetListByCentersn on the caller's connection.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassFeeDriverCardReview) Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function

    ''' <summary>
    ''' 获取对应队、对应负责人、对应年审时间内的 记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centersn"></param>
    ''' <param name="njBeginDate"></param>
    ''' <param name="njEndDate"></param>
    ''' <param name="driverName"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetListBy(dbStr As String, centersn As Integer, njBeginDate As Date, njEndDate As Date, driverName As String, orgCode As String) As List(Of ClassFeeDriverCardReview)
        ' Opens its own connection for the filtered query below and returns Nothing if anything
        ' throws.
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, centersn, njBeginDate, njEndDate, driverName, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取对应队、对应负责人、对应年审时间内的 记录
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centersn"></param>
    ''' <param name="njBeginDate"></param>
    ''' <param name="njEndDate"></param>
    ''' <param name="driverName"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetListBy(sqlCon As IDbConnection, centersn As Integer, njBeginDate As Date, njEndDate As Date, driverName As String, orgCode As String) As List(Of ClassFeeDriverCardReview)
        ' The orgCode condition is always applied, with quotes doubled so the value stays inside
        ' its string literal. The join through UserInfo on the center number is what limits the
        ' results to centers of that organisation code.
        Try
            Dim cmdstr As String = String.Format("SELECT   feeDriverCardReview.*,driver.* ,driver.driverName as oriDriverName  
FROM      feeDriverCardReview INNER JOIN
                driver ON feeDriverCardReview.driverID = driver.driverID  INNER JOIN
                UserInfo ON Driver.CenterSN = UserInfo.Centersn
 where UserInfo.orgCode='{0}' ", Trim(orgCode).Replace("'", "''"))

            ' Optional filters are collected and joined with " and ", then appended after the
            ' orgCode condition, so each filter narrows the result further. For example, centersn
            ' 5, driverName "Li" and dates out of order give "... orgCode='X' and
            ' driver.CenterSN=5 and driver.driverName like '%Li%'".
            Dim lsWhere As New List(Of String)
            ' The date range is used only when begin is strictly earlier than end. Equal or
            ' reversed dates drop the date filter, and between includes both ends. The dates go
            ' into the SQL as text formatted with the current culture, so the database has to read
            ' that format.
            If njBeginDate < njEndDate Then
                lsWhere.Add(String.Format(" feeDriverCardReview.reviewDate between '{0}' and '{1}' ", njBeginDate, njEndDate))
            End If
            driverName = Trim(driverName)
            If centersn <> -1 Then '-1为全部机构，此参数为否定式
                lsWhere.Add(String.Format(" driver.CenterSN={0} ", centersn))
            End If
            If driverName.Length > 0 Then
                ' Quotes in the name are doubled so the name stays inside the literal. Percent and
                ' underscore characters in the name still work as LIKE wildcards, and the match is
                ' on any part of the name.
                lsWhere.Add(String.Format(" driver.driverName like '%{0}%' ", driverName.Replace("'", "''")))
            End If
            Dim strWhere = String.Join(" and ", lsWhere)
            If strWhere.Length > 0 Then
                cmdstr = String.Format("{0} and {1}", cmdstr, strWhere)
            End If

            Dim ls = New List(Of ClassFeeDriverCardReview)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetListBy")
                While r.Read
                    ' Rows are mapped the same way as in the other list queries.
                    ' GetClassFromReader fills the record columns, and the names come from the
                    ' joined driver columns.
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                        ls.Add(cls)
                    End If
                End While
            End Using
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface overload, private to this class, that forwards to GetListByProviderNotUse.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, provider As String) As List(Of ClassFeeDriverCardReview) Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetListByFlag
        Return GetListByProviderNotUse(dbStr, provider)
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, provider As String) As List(Of ClassFeeDriverCardReview) Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetListByFlag
        Return GetListByProviderNotUse(sqlCon, provider)
    End Function

    ''' <summary>
    ''' Interface overload, private to this class, that forwards to GetClassByFlagNotUse.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassFeeDriverCardReview Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, flag)
    End Function


    ''' <summary>
    ''' 获取驾驶员最近一次年审记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="driverID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetLastBydriverID(dbStr As String, driverID As Integer) As ClassFeeDriverCardReview
        ' Opens its own connection for GetLastBydriverID and returns Nothing on failure.
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastBydriverID(sqlCon, driverID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the driver's record with the latest reviewDate, or Nothing when the driver has no
    ''' record. If two records share the latest date, top 1 takes whichever the database returns
    ''' first.
    ''' </summary>
    Function GetLastBydriverID(sqlCon As IDbConnection, driverID As Integer) As ClassFeeDriverCardReview
        Try
            Dim cmdstr As String = String.Format("SELECT top 1   feeDriverCardReview.*,driver.*,driver.driverName as oriDriverName   
FROM      feeDriverCardReview INNER JOIN
                driver ON feeDriverCardReview.driverID = driver.driverID
 WHERE   feeDriverCardReview.driverID = {0} order by feeDriverCardReview.reviewDate desc ", driverID)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetLastBydriverID")
                While r.Read
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                    End If
                    ' The method returns on the first row it reads. If that row cannot be mapped,
                    ' the result is Nothing even though a record exists.
                    Return cls
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetLastBydriverID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface overloads that read the flag as a driverID. Each returns that driver's most recent
    ''' review record.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, driverID As Integer) As ClassFeeDriverCardReview Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetClassByFlag
        Return GetLastBydriverID(dbStr, driverID)
    End Function

    Private Function GetClassByFlag(sqlCon As IDbConnection, driverID As Integer) As ClassFeeDriverCardReview Implements InterfaceSqlCommon(Of ClassFeeDriverCardReview).GetClassByFlag
        Return GetLastBydriverID(sqlCon, driverID)
    End Function

    ''' <summary>
    ''' Opens its own connection for the sn lookup below and returns Nothing on failure.
    ''' </summary>
    Function GetClassBySn(dbStr As String, sn As Integer) As ClassFeeDriverCardReview
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up one record by sn together with its driver. Because of the inner join, a record
    ''' whose driverID has no driver row is not found, and ImportFromExcel then inserts a new record
    ''' instead of updating.
    ''' </summary>
    Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassFeeDriverCardReview
        Try
            Dim cmdstr As String = String.Format("SELECT feeDriverCardReview.*,driver.*,driver.driverName as oriDriverName   
FROM      feeDriverCardReview INNER JOIN
                driver ON feeDriverCardReview.driverID = driver.driverID
 WHERE   (feeDriverCardReview.sn = {0} )", sn)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetClassBySn")
                While r.Read
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                    End If
                    Return cls
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取对应队、对应时间内的 最后一次服务 的 年审记录
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetEndServiceList(dbStr As String, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeDriverCardReview)
        Try
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetEndServiceList(sqlCon, centersn, lastMonth)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取到期前 lastMonth 个月
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetEndServiceList(sqlCon As IDbConnection, centersn As Integer, lastMonth As Integer) As List(Of ClassFeeDriverCardReview)
        ' Returns, for one center, each driver's latest review whose yearly renewal is due within
        ' lastMonth months or is already overdue. The date check happens in code after the rows
        ' are read, so every driver's latest record is read first.
        Try
            ' The correlated subquery keeps the rows whose reviewDate equals that driver's maximum
            ' reviewDate. When two records share the latest date, both are returned.
            Dim cmdstr As String = String.Format("SELECT   A.*, driver.* ,driver.driverName as oriDriverName  
 FROM      feeDriverCardReview AS A INNER JOIN
                driver ON A.driverID =  driver.driverID
 WHERE   (A.reviewDate =
                    (SELECT   MAX(reviewDate) 
                     FROM      feeDriverCardReview AS B
                     WHERE   (A.driverID = driverID)) and driver.CenterSN={0})", centersn)
            Dim ls = New List(Of ClassFeeDriverCardReview)
            Using r = ModuleSql.SqlGetReader(sqlCon, cmdstr, "ClassFeeDriverCardReviewManager_ GetEndServiceList")
                While r.Read
                    Dim cls = GetClassFromReader(r)
                    If cls IsNot Nothing Then
                        cls.driverName = r.Item("oriDriverName")
                        cls.zhengShu = r.Item("driverZhengShu")
                        '计算到期日=最后一次年审时间+1年
                        Dim dtEndFind = DateAdd(DateInterval.Year, 1, cls.reviewDate)
                        ' Example: a review made ten months ago is due in two months. With
                        ' lastMonth 3, the due date minus three months was a month ago, so the
                        ' record is listed. With lastMonth 1 that point is still a month ahead, so
                        ' it is not. Overdue records always pass because their due date is already
                        ' past.
                        If DateAdd(DateInterval.Month, -lastMonth, dtEndFind) <= Now Then
                            ls.Add(cls)
                        End If
                    End If
                End While
            End Using
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverCardReviewManager_ GetEndServiceList")
        End Try
        Return Nothing
    End Function

#End Region

End Class
