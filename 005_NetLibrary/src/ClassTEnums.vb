' Reads and writes rows of the tenums table, where each row pairs a display label and an internal
' name with their values, an enum type and a center number. ClassTEnumsManager provides most
' operations twice. The overload taking a connection string opens a connection and delegates to
' the overload taking an open IDbConnection. It then turns exceptions into a failure value,
' usually after logging them. Excel export writes six columns in the order label, labelValue,
' name, nameValue, enumType, sn, and import reads the same order back, so an exported sheet can be
' edited and imported again. Import inserts rows whose sn cell is empty and updates rows whose sn
' already exists for the importing center.
Option Strict Off
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports ClosedXML
Imports ClosedXML.Excel
Imports CommonDll

Public Class ClassTEnumsManager
    Implements InterfaceSqlCommonNew(Of ClassTEnums)

    ''' <summary>
    ''' An empty return means success. Any other return is error text: either the exception message
    ''' from opening the connection, or the error summary built by the inner overload.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, dbStr As String, centersn As Integer) As String
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return ImportFromExcel(sr, cn, centersn)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. First, every row of every worksheet is parsed into ClassTEnums objects
    ''' while per-row parse errors are collected. Then each parsed object is saved through Insert or
    ''' Update on the same open connection. A bad row does not stop the others from being saved, and
    ''' each save runs on its own, so rows saved before a later failure stay saved.
    ''' </summary>
    Public Function ImportFromExcel(sr As IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim sbErr As New StringBuilder
            Dim MyBook As New ClosedXML.Excel.XLWorkbook(sr)
            Dim ts As List(Of ClassTEnums) = New List(Of ClassTEnums)
            'Sheet  
            For Each MySheet As IXLWorksheet In MyBook.Worksheets
                Dim icol As Integer = MySheet.ColumnCount   '得到总列数
                ' i counts rows within the current sheet and restarts at 1 for each sheet, so the
                ' first row of every sheet is skipped as the title row.
                Dim i As Integer = 1
                For Each row As IXLRow In MySheet.Rows
                    Dim icount As Integer = 1
                    '第一行是名称
                    If i > 1 Then
                        Try
                            Dim b As New ClassTEnums
                            With b
                                ' Column order matches ExportToExcel: 1 label, 2 labelValue, 3
                                ' name, 4 nameValue, 5 enumType, 6 sn. icount advances one column
                                ' before each later read.
                                .label = Trim(row.Cell(icount).Value)
                                If .label.Length = 0 Then
                                    ' Continue For skips the i = i + 1 at the end of the loop, so
                                    ' the counter is advanced here to keep it in step. Rows with
                                    ' an empty first column, such as the blank row ExportToExcel
                                    ' leaves before its notes, are dropped without an error entry.
                                    i = i + 1
                                    Continue For
                                End If

                                icount += 1
                                .labelValue = Trim(row.Cell(icount).Value)
                                icount += 1
                                .name = Trim(row.Cell(icount).Value)

                                ' A row with an empty name is also dropped silently. The note rows
                                ' written by ExportToExcel have text only in the first column, so
                                ' they end up here even if left in the sheet.
                                If .name.Length = 0 Then
                                    i = i + 1
                                    Continue For
                                End If

                                icount += 1
                                .nameValue = Trim(row.Cell(icount).Value)
                                icount += 1
                                ' Under Option Strict Off the cell text is converted implicitly to
                                ' TenumsType. Text that cannot be converted throws, and the row's
                                ' Catch records an error entry with the counter i.
                                .enumType = Trim(row.Cell(icount).Value)

                                icount += 1
                                Dim sn_str As String = Trim(row.Cell(icount).Value)
                                ' An empty sn cell marks a new entry, and -1 is the value the save
                                ' pass checks to choose Insert. For example, a row with sn "" is
                                ' inserted, while a row with sn "12" is treated as an update of
                                ' record 12.
                                If sn_str.Length = 0 Then
                                    .sn = -1
                                Else
                                    ' Non-numeric sn text fails the implicit conversion to Integer
                                    ' and throws, so that row is reported and not saved.
                                    .sn = Trim(row.Cell(icount).Value)
                                End If
                                ' The center comes from the caller and never from the sheet, so
                                ' every imported row carries the importing center.
                                b.centersn = centersn
                            End With
                            ts.Add(b)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ ImportFromExcel")
                            sbErr.AppendFormat("第{0}行,{1}", i, ex.Message)
                        End Try
                    End If
                    i = i + 1
                Next
            Next
            If Not ts Is Nothing AndAlso ts.Count > 0 Then
                For Each t As ClassTEnums In ts
                    If t.sn = -1 Then
                        If Insert(sqlCon, t) = -1 Then sbErr.AppendFormat("{0},保存失败;", t.label)
                    Else
                        ' For an existing sn, the stored row is loaded first so its center can be
                        ' compared. Example: when importing as center 5, a row with sn 12 whose
                        ' stored centersn is 3 is skipped with no error entry. A row whose sn is
                        ' not found in the table is skipped the same way.
                        Dim tDest As ClassTEnums = Me.GetClassBySn(sqlCon, t.sn)
                        If Not tDest Is Nothing Then
                            If tDest.centersn = centersn Then
                                If Update(sqlCon, t) = -1 Then sbErr.AppendFormat("{0},保存失败;", t.label)
                            End If
                        End If
                    End If
                Next
            End If
            ' Rows that failed to parse, and rows whose Insert or Update returned -1, are
            ' reported.
            Dim stotal As String = sbErr.ToString
            If stotal.Length > 0 Then stotal = "存在错误：" & stotal
            Return stotal
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the saved file path. It returns an empty string when opening the connection or the
    ''' export fails, and both cases are logged.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, enumType As TenumsType) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, centersn, enumType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds a new workbook with one sheet named pageHeader. It writes a header row, then one data
    ''' row per matching entry starting at row 2, then a blank row and two note rows. It saves the
    ''' workbook to dirSaveTo plus fileName and returns that path; on any exception it logs and
    ''' returns an empty string.
    ''' </summary>
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String, centersn As Integer, enumType As TenumsType) As String
        Try
            Dim dNow As Date = Now()
            Using MyBook As New ClosedXML.Excel.XLWorkbook  '新建WorkBook

            Dim ws As IXLWorksheet = MyBook.Worksheets.Add(pageHeader) '新建ws 表 新建时表名为 pageHeader
            Dim iRow As Integer = 0
            Dim icol As Integer = 0
            ws.Name = pageHeader
            iRow = 1
            icol = 1

            '合并一个单元格  样式的设置 
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "显示名称", 10, True, "")
            icol = icol + 1
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "显示名称值", 10, True, "")
            icol = icol + 1
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "内部名称", 10, True, "")
            icol = icol + 1
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "内部名称值", 10, True, "")
            icol = icol + 1
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "枚举类型", 10, True, "")
            icol = icol + 1
            ExcelMergeESheet(ws, iRow, icol, iRow, icol, "内部索引", 10, True, "")
            icol = icol + 1

            Dim jc As Integer = 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1
            ws.Columns(jc, jc).Width = 20
            jc = jc + 1

            iRow = iRow + 1
            ' This list is filtered by centersn; -1 means all centers.
            ' On import, only rows of the importing center are updated.
            Dim enumList As List(Of ClassTEnums) = Me.GetListByEnumType(sqlCon, enumType)
            ' All rows of the requested type are loaded first, for every center, and the center
            ' filter is applied in memory afterwards. Passing TenumsType.所有 loads every type.
            If Not enumList Is Nothing AndAlso centersn <> -1 Then
                enumList = enumList.FindAll(Function(x) x.centersn = centersn)
            End If
            If Not enumList Is Nothing Then
                For Each t As ClassTEnums In enumList
                    icol = 0
                    With t
                        icol = 1
                        '插入一个单元格
                        ws.Cell(iRow, icol).Value = "'" & .label
                        icol = icol + 1

                        ws.Cell(iRow, icol).Value = "'" & .labelValue
                        icol = icol + 1
                        ws.Cell(iRow, icol).Value = "'" & .name
                        icol = icol + 1
                        ws.Cell(iRow, icol).Value = "'" & .nameValue
                        icol = icol + 1
                        ws.Cell(iRow, icol).Value = "'" & .enumType
                        icol = icol + 1
                        ' sn goes in column 6, which the import reads back to choose between
                        ' Update and Insert. Keeping this cell unchanged is what makes a later
                        ' import update the same records.
                        ws.Cell(iRow, icol).Value = "'" & .sn
                        icol = icol + 1
                    End With
                    iRow = iRow + 1
                Next
            End If

            icol = 1
            ' Leaves one empty row between the data and the notes. The import drops it because its
            ' first column is empty.
            iRow = iRow + 1
            ws.Cell(iRow, icol).Value = "此表必须是先导出再导入，内部索引不可重复。当重复时，只更新，不添加；当添加时，不要写内容；导入时删除此行"
            iRow = iRow + 1
            ' The second note lists type names with their numbers in a single cell, separated by
            ' line breaks, as a guide for filling column 5.
            ws.Cell(iRow, icol).Value = "车辆品牌=1" & vbCrLf &
            "车辆供货商=2" & vbCrLf &
             "燃料类型=3" & vbCrLf &
            "车型=4" & vbCrLf &
            "设备类型=5" & vbCrLf &
            "排气量=6" & vbCrLf &
            "车辆颜色=7" & vbCrLf &
            "保险公司=8" & vbCrLf &
            "年检单位=9" & vbCrLf &
            "驾驶证类别=10" & vbCrLf &
            "准驾车型=11" & vbCrLf &
            "违章类型=12" & vbCrLf &
            "维修类型=13" & vbCrLf &
            "保养类型=14" & vbCrLf &
            " 缴费站 = 15" & vbCrLf &
            "    加油站 = 16" & vbCrLf &
                    "    停车点 = 17" & vbCrLf &
                    "    维修点 = 18" & vbCrLf &
                    "    保养点 = 19" & vbCrLf &
                    "    回收企业 = 20" & vbCrLf &
                    "    产品 = 21" & vbCrLf &
                    "    方案 = 22" & vbCrLf &
                    "    案例 = 23" & vbCrLf &
                    "导入时删除此行" & vbCrLf
            ' RangeUsed at this point covers the header, data and note cells, so the borders wrap
            ' all of them.
            ws.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            ws.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ExcelSetCellBackGroundESheet(ws, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The path is formed by adding a backslash and fileName to dirSaveTo, so dirSaveTo is
            ' expected without a trailing separator.
            Dim FilePath As String = dirSaveTo & "\" & fileName
            MyBook.SaveAs(FilePath)
            Return FilePath
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ ExportToExcel")
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Opens a connection for the duration of the call and delegates. It returns -1 after logging
    ''' if opening or deleting throws.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTEnums) As Integer
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Delete(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is removed only when both sn and centersn match, so a row belonging to another
    ''' center is left in place. The result is whatever SqlExecuteNonQuery returns.
    ''' </summary>
    Public Function DeleteByCentersnSn(ByVal sqlConn As IDbConnection, ByVal sn As Integer, centersn As Integer) As Integer
        Dim sqlDel As String = String.Format("delete from tenums where centersn={0} and sn={1}", centersn, sn)
        Return SqlExecuteNonQuery(sqlConn, sqlDel)
    End Function
    Public Function DeleteBySn(dbStr As String, sn As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Delegates to DeleteByFlag, which deletes by sn alone, whatever the row's center
                ' is.
                Return DeleteByFlag(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassTEnums
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassTEnums Implements InterfaceSqlCommonNew(Of ClassTEnums).GetClassFromReader
        Return GetClassFromDataReader(Of ClassTEnums)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' With centersn -1 the center condition is left out, and rows of every center for that type
    ''' are returned.
    ''' </summary>
    Public Function GetListByCenterSnEnumType(sqlConn As IDbConnection, centersn As Integer, ByVal et As Integer) As List(Of ClassTEnums)
        Dim sqlTxt As String = String.Format("select * from tenums where enumType={0}", et)
        If centersn <> -1 Then
            sqlTxt = String.Format("select * from tenums where enumType={0} and centersn={1}", et, centersn)
        End If
        Return GetListFromReader(sqlConn, sqlTxt, "GetListByCenterSnEnumType")
    End Function

    Public Function GetListByEnumType(dbStr As String, enumType As Integer) As List(Of ClassTEnums)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByEnumType(sqlCon, enumType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetListByEnumType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper: it opens, delegates on that connection, and returns -1 after
    ''' logging if anything throws, matching the inner overload's failure value.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassTEnums) As Integer
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassTEnums) As Integer
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Update(cn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Update")
        End Try
        Return -1
    End Function

    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassTEnums) Implements InterfaceSqlCommonNew(Of ClassTEnums).GetListFromReader
        Return GetListFromDataReader(Of ClassTEnums)(sqlConn, cmdTxt, tag)
    End Function

    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassTEnums).DeleteByFlag
        Dim sqlDel As String = String.Format("delete from tenums where sn={0}", sn)
        Return SqlExecuteNonQuery(sqlCon, sqlDel)
    End Function

    Public Function GetListByEnumType(sqlCon As IDbConnection, enumType As Integer) As List(Of ClassTEnums)

        Dim sqlTxt As String = String.Format("SELECT * FROM tenums where enumType={0}", enumType)
        ' TenumsType.所有 drops the type filter and returns every row in the table.
        If enumType = TenumsType.所有 Then
            sqlTxt = "SELECT * FROM tenums "
        End If
        Return GetListFromReader(sqlCon, sqlTxt, "ClassTEnumsManager_ GetListByEnumType")
    End Function

    ''' <summary>
    ''' Satisfies the interface's integer GetListByFlag privately by routing to GetListByEnumType,
    ''' so callers using the interface get a list filtered by enum type.
    ''' </summary>
    Private Function GetListByFlag1(sqlCon As IDbConnection, enumType As Integer) As List(Of ClassTEnums) Implements InterfaceSqlCommonNew(Of ClassTEnums).GetListByFlag
        Return Me.GetListByEnumType(sqlCon, enumType)
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTEnums) Implements InterfaceSqlCommonNew(Of ClassTEnums).GetListByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlCon As IDbConnection, flag As String) As ClassTEnums Implements InterfaceSqlCommonNew(Of ClassTEnums).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassTEnums
        Dim sqlTxt As String = String.Format("select * from tenums where sn={0}", sn)
        Return GetClassFromReader(sqlCon, sqlTxt, "ClassTEnumsManager__ GetClassBySn")
    End Function
    ''' <summary>
    ''' Satisfies the interface's integer GetClassByFlag privately by looking the row up by sn.
    ''' </summary>
    Private Function GetClassByFlag1(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassTEnums Implements InterfaceSqlCommonNew(Of ClassTEnums).GetClassByFlag
        GetClassByFlag1 = GetClassBySn(sqlCon, sn)
    End Function

    Public Function GetLast(ByVal sqlCon As IDbConnection, centersn As Integer) As ClassTEnums Implements InterfaceSqlCommonNew(Of ClassTEnums).GetLast
        ' Returns the newest row of a center by createDate. Insert and Update both set createDate
        ' to the current time, so the row saved most recently comes back.
        Dim sqlTxt As String = String.Format("select top 1 * from tenums where centersn={0} order by createDate desc", centersn)
        Return GetClassFromReader(sqlCon, sqlTxt, "ClassTEnumsManager__ GetLast")
    End Function


    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTEnums Implements InterfaceSqlCommonNew(Of ClassTEnums).GetClassFromReader
        Return GetClassFromDataReader(Of ClassTEnums)(r, "ClassTEnums_ GetClassFromReader")
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommonNew(Of ClassTEnums).Insert
        With t
            Dim etype As Integer = t.enumType
            Dim sqlAdd As String = String.Format("INSERT INTO tEnums  (label, labelValue, name, nameValue, selected, enumType, createDate,centersn) " & vbCrLf &
            "VALUES (@p0,@p1,@p2,@p3,@p4,{0},@p5,{1})", etype, .centersn)
            ' selected is passed as its string form and the time as Now.ToString, so the database
            ' receives both as text.
            Return ExecuteNonQueryWithParameters(sqlCon, sqlAdd, Trim(.label), .labelValue, Trim(.name), .nameValue, .selected.ToString, Now.ToString)
        End With
    End Function

    ''' <summary>
    ''' Rewrites every column of row t.sn, including createDate, which is reset to the current time.
    ''' It returns the affected-row count, so an sn that matches no row gives 0, not the -1 that
    ''' ImportFromExcel reports as a failure.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTEnums) As Integer Implements InterfaceSqlCommonNew(Of ClassTEnums).Update
        With t
            Dim etype As Integer = t.enumType
            Dim sqlUp As String = String.Format("UPDATE    tEnums " & vbCrLf &
                                                "SET  label =@p0, labelValue =@p1, name =@p2, nameValue =@p3, selected =@p4, " & vbCrLf &
                                                "enumType ={0}, createDate =@p5,centersn={1} where sn={2}", etype, .centersn, t.sn)
            Return ExecuteNonQueryWithParameters(sqlCon, sqlUp, Trim(.label), .labelValue, Trim(.name), .nameValue, .selected.ToString, Now.ToString)
        End With

    End Function

    Private Function ExecuteNonQueryWithParameters(sqlCon As IDbConnection, sqlTxt As String, ParamArray values() As String) As Integer
        Try
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlTxt
                For i As Integer = 0 To values.Length - 1
                    Dim p As IDbDataParameter = cmd.CreateParameter()
                    p.ParameterName = "@p" & i
                    p.Value = If(values(i), "")
                    cmd.Parameters.Add(p)
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ ExecuteNonQueryWithParameters")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.sn only; every other field of t is ignored.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommonNew(Of ClassTEnums).Delete
        Dim sqlDel As String = String.Format("delete from tenums where sn={0}", t.sn)
        Return SqlExecuteNonQuery(sqlCon, sqlDel)
    End Function

End Class
''' <summary>
''' The constructor sets createDate to the current time and sets label and name to empty strings, so
''' the Length checks in ImportFromExcel can run on a fresh object.
''' </summary>
Public Class ClassTEnums
    Public Sub New()
        createDate = Now
        label = ""
        name = ""
    End Sub
    ''' <summary>
    ''' Defaults to -1, the same value the list queries use to mean all centers. ImportFromExcel
    ''' overwrites it with the importing center.
    ''' </summary>
    Public Property centersn As Integer = -1
    Dim createDateValue As Date
    ''' <summary>
    ''' Shares storage with createDate: the getter returns it. The setter converts the date to text
    ''' under Option Strict Off, parses it back with Date.TryParse and stores the result in
    ''' createDate.
    ''' </summary>
    Public Property createDateStr As Date
        Get
            Return createDate
        End Get
        Set(value As Date)
            Dim st As String = value
            Dim dt As Date = createDate
            Date.TryParse(st, dt)
            createDate = dt
        End Set
    End Property
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property
    Dim enumTypeValue As TenumsType
    Public Property enumType As TenumsType
        Get
            Return enumTypeValue
        End Get
        Set(value As TenumsType)
            enumTypeValue = value
        End Set
    End Property
    Dim selectedValue As Boolean
    Public Property selected As Boolean
        Get
            Return selectedValue
        End Get
        Set(value As Boolean)
            selectedValue = value
        End Set
    End Property
    Public Property nameValue As String = ""
    Public Property name As String
    Public Property labelValue As String = ""
    Public Property label As String
    ''' <summary>
    ''' Defaults to 0. ImportFromExcel sets it to -1 for rows with an empty sn cell to mark them for
    ''' Insert.
    ''' </summary>
    Public Property sn As Integer
End Class
