' Moves camera records between a cameraInfo database table, Excel workbooks and an in-memory
' cache. ImportFromExcel parses every worksheet into ClassCameraInfo objects first, then inserts
' or updates each one by its sn. ExportToExcel writes a header row, the filtered rows and a
' trailing note row, using the same sixteen-column order that the import reads back. InitHash
' loads the whole table into a list and two lookup hashes (by camera name and by terminal ID); the
' cache-based GetClassByCameraName and GetClassByTerminalID return Nothing until InitHash has run
' successfully. Most database methods come in pairs: the dbStr overload opens a connection and
' calls the IDbConnection overload, and both log exceptions and return -1 or Nothing instead of
' throwing.
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleConvert
Imports ClosedXML.Excel
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleExcel
Imports NetLibrary.ModulePublicFunction
Imports System.Text
Public Class ClassCameraInfoManager
    Implements InterfaceSqlCommon(Of ClassCameraInfo)

    ''' <summary>
    ''' Used by Delete, GetListBy and the single-row queries. Insert and Update write the table name
    ''' into their SQL directly, so renaming the table means changing this field and those two
    ''' statements.
    ''' </summary>
    Dim tableName As String = "cameraInfo"
    ''' <summary>
    ''' Cache filled only by InitHash and read by the one-argument GetClassByCameraName. The key is
    ''' the camera name exactly as stored, with the default Hashtable comparison.
    ''' </summary>
    Dim cameraInfoHashByCameraName As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Terminal ID counterpart of the camera-name hash. It is filled by the same InitHash pass and
    ''' read by the one-argument GetClassByTerminalID.
    ''' </summary>
    Dim cameraInfoHashByTerminalID As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Holds every row from the last successful InitHash, across all centers, because GetList
    ''' applies no centersn filter.
    ''' </summary>
    Dim cameraInfoList As New List(Of ClassCameraInfo)

    ''' <summary>
    ''' Returns the field itself, not a copy. After a later InitHash the caller still holds the
    ''' previous list.
    ''' </summary>
    Public Function GetCameraInfoList() As List(Of ClassCameraInfo)
        Return cameraInfoList
    End Function

    ''' <summary>
    ''' Expects each sheet's first row to be a header, followed by data rows in the column order
    ''' ExportToExcel writes: sn, three group levels, camera name, IP, port, user name, password,
    ''' install position, longitude, latitude, memo, terminal ID, and the two yes/no flags. Returns
    ''' an empty string on full success or an error text otherwise. The caller owns sqlCon, which
    ''' must already be open.
    ''' </summary>
    Public Function ImportFromExcel(sr As System.IO.MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim sbret As New StringBuilder

            Dim myWb As XLWorkbook = New XLWorkbook(sr)
            Dim lst As New List(Of ClassCameraInfo)
            ' Every worksheet in the workbook is read with the same layout. Rows from all sheets
            ' go into one list before anything is saved.
            For Each myWs As IXLWorksheet In myWb.Worksheets
                Dim nColumnCount = myWs.ColumnCount()
                ' Restarts at 1 on each sheet, so a message's row number refers to the row within
                ' its own sheet. The rowIndex > 1 test below skips the header row.
                Dim rowIndex As Integer = 1
                For Each myRow As IXLRow In myWs.Rows()
                    Dim columnIndex As Integer = 1
                    If rowIndex > 1 Then
                        Try

                            Dim t As New ClassCameraInfo
                            With t
                                Dim ts As String
                                ' The sn cell passes through GetIntFromInput. The result is stored
                                ' via a string, then compared with -1 in the save loop to choose
                                ' between Insert and lookup.
                                ts = GetIntFromInput(Trim(myRow.Cell(columnIndex).Value))
                                .sn = ts
                                columnIndex = columnIndex + 1
                                .groupNameL1 = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .groupNameL2 = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .groupNameL3 = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .cameraName = Trim(myRow.Cell(columnIndex).Value)
                                ' A row with an empty camera name is reported and not added.
                                ' rowIndex is advanced here because Continue For skips the
                                ' increment at the end of the loop. Without it, every later
                                ' message on the sheet would show a row number one too low.
                                If .cameraName.Length = 0 Then
                                    sbret.AppendFormat("第{0}行,{1}", rowIndex, .cameraName & "不能为空")
                                    rowIndex = rowIndex + 1
                                    Continue For
                                End If

                                columnIndex = columnIndex + 1
                                .cameraIp = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                ' Port goes through GetIntFromInput, and longitude and latitude go
                                ' through GetDecimalFromInput. A cell those helpers reject throws
                                ' into the row's Catch, and that row is dropped with its message.
                                .cameraPort = GetIntFromInput(Trim(myRow.Cell(columnIndex).Value))
                                columnIndex = columnIndex + 1
                                .userName = Trim(myRow.Cell(columnIndex).Value)

                                columnIndex = columnIndex + 1
                                .pass = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .installPos = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .lng = GetDecimalFromInput(Trim(myRow.Cell(columnIndex).Value))
                                columnIndex = columnIndex + 1
                                .lat = GetDecimalFromInput(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .memo = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                .terminalID = Trim(myRow.Cell(columnIndex).Value)
                                columnIndex = columnIndex + 1
                                ' The yes/no text is converted with ConvertYesNoToBoolean, the
                                ' inverse of the ConvertBooleanToYesNo used by the export. An
                                ' exported sheet therefore round-trips these two columns.
                                .canPhoto = ConvertYesNoToBoolean(Trim(myRow.Cell(columnIndex).Value))
                                columnIndex = columnIndex + 1
                                .canCut = ConvertYesNoToBoolean(Trim(myRow.Cell(columnIndex).Value))
                                columnIndex = columnIndex + 1
                            End With
                            lst.Add(t)
                        Catch ex As Exception
                            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_  ImportFromExcel")
                            sbret.AppendFormat("第{0}行,{1}", rowIndex, ex.Message)
                        End Try
                    End If
                    rowIndex = rowIndex + 1
                Next

            Next

            ' Database writes start only after every sheet has been parsed. Each row is its own
            ' Insert or Update call, so a later failure does not undo earlier rows. The returned
            ' text lists read errors and rows whose Insert or Update returned -1.
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                For Each t In lst
                    ' centersn comes from the argument, not from the sheet. Every imported row is
                    ' saved under the caller's center, and an Update moves an existing row to that
                    ' center.
                    t.centersn = centersn
                    Dim nRet As Integer
                    ' For example, a row with sn 42 causes a lookup of sn 42. If no row has that
                    ' sn it is inserted, and Insert does not write sn, so the value read from the
                    ' sheet is not kept. If the row exists, all its columns are overwritten.
                    If t.sn = -1 Then
                        nRet = Insert(sqlCon, t)
                    Else
                        Dim ts As ClassCameraInfo = GetClassBySn(sqlCon, t.sn)
                        If ts Is Nothing Then
                            nRet = Insert(sqlCon, t)
                        Else
                            nRet = Update(sqlCon, t)
                        End If
                    End If
                    ' Only a result of exactly -1 counts as a failure. An Update that matches no
                    ' row still returns whatever SqlExecuteNonQuery reports and is not listed
                    ' here.
                    If nRet = -1 Then
                        sbret.AppendFormat("{0},{1}", t.cameraName, "保存失败")
                    End If

                Next
            End If


            ' An empty string means every row was read and saved. Otherwise the text starts with "存在错误："
            ' followed by the row messages.
            Dim sRet As String = sbret.ToString
            If sRet.Length > 0 Then
                sRet = "存在错误：" & sRet
            End If
            Return sRet
        Catch ex As Exception
            ' Reached when the workbook cannot be opened, or on any other failure outside the
            ' per-row handler. Rows already written by this call stay in the database, and the raw
            ' exception message is returned without the error prefix.
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the IDbConnection overload. Returns the saved
    ''' file path, or an empty string after logging if the connection fails.
    ''' </summary>
    Public Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String,
                                  cameraName As String, cameraIp As String, installPos As String, memo As String, centersn As Integer) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName, cameraName, cameraIp, installPos, memo, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    Public Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String,
                                  cameraName As String, cameraIp As String, installPos As String, memo As String, centersn As Integer) As String
        Try
            Dim dtNow As Date = Now
            ' The workbook is built fully in memory and written to disk only by the SaveAs at the
            ' end. An exception anywhere before that leaves no file and returns an empty string.
            Dim myExcelWb As XLWorkbook = New XLWorkbook
            Dim myExcelWs As IXLWorksheet = myExcelWb.Worksheets.Add(pageHeader)
            myExcelWs.Name = pageHeader
            Dim rowIndex As Integer = 0
            Dim columnIndex As Integer = 0
            rowIndex = 1 '第1行开始
            columnIndex = 1
            ' Row 1 receives sixteen titles in columns 1 to 16. Each ExcelMergeESheet call passes
            ' the same cell as start and end. The order must stay in step with the column reads in
            ' ImportFromExcel.
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "序号", 10, True, "")
            columnIndex = columnIndex + 1  '第2列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "一级分组", 10, True, "")
            columnIndex = columnIndex + 1  '第3列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "二级分组", 10, True, "")
            columnIndex = columnIndex + 1  '第4列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "三级分组", 10, True, "")
            columnIndex = columnIndex + 1  '第5列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "摄像机名称", 10, True, "")
            columnIndex = columnIndex + 1  '第6列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "IP", 10, True, "")
            columnIndex = columnIndex + 1  '第7列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "port", 10, True, "")
            columnIndex = columnIndex + 1  '第8列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "用户名", 10, True, "")
            columnIndex = columnIndex + 1  '第9列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "密码", 10, True, "")
            columnIndex = columnIndex + 1  '第10列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "安装位置", 10, True, "")
            columnIndex = columnIndex + 1  '第11列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "经度", 10, True, "")
            columnIndex = columnIndex + 1  '第12列开始

            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "纬度", 10, True, "")
            columnIndex = columnIndex + 1  '第13列开始


            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "备注", 10, True, "")
            columnIndex = columnIndex + 1  '第14列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "终端号", 10, True, "")
            columnIndex = columnIndex + 1  '第15列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "是否支持摄像头", 10, True, "")
            columnIndex = columnIndex + 1  '第16列开始
            ExcelMergeESheet(myExcelWs, rowIndex, columnIndex, rowIndex, columnIndex, "是否支持断电", 10, True, "")
            columnIndex = columnIndex + 1  '第17列开始



            ' Sets widths for the sixteen columns in the header order. For example, the fourth
            ' call sets column 4, the third group level, to 20.
            Dim iC As Integer = 1

            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 30 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 10 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1
            myExcelWs.Columns(iC, iC).Width = 20 : iC = iC + 1


            ' Data rows start at row 2, directly under the header.
            rowIndex = rowIndex + 1

            ' If the query fails, lst is Nothing and "" is returned without saving a file.
            Dim lst As List(Of ClassCameraInfo) = GetListBy(sqlCon, cameraName, cameraIp, installPos, memo, centersn)
            If lst Is Nothing Then Return ""

            If lst IsNot Nothing Then
                For Each t As ClassCameraInfo In lst
                    columnIndex = 1
                    ' Cells are written in the same sixteen-column order as the header, starting
                    ' again at column 1 for each camera.
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.sn)
                    columnIndex = columnIndex + 1

                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.groupNameL1)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.groupNameL2)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.groupNameL3)
                    columnIndex = columnIndex + 1


                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.cameraName)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.cameraIp)
                    columnIndex = columnIndex + 1
                    ' The port, password, longitude, latitude and terminal ID cells get a leading
                    ' apostrophe prefix before their text.
                    myExcelWs.Cell(rowIndex, columnIndex).Value = "'" & Trim(t.cameraPort)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.userName)
                    columnIndex = columnIndex + 1


                    myExcelWs.Cell(rowIndex, columnIndex).Value = "'" & Trim(t.pass)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.installPos)
                    columnIndex = columnIndex + 1
                    ' The "f5" format fixes five decimals, so a longitude of 116.4 is written as
                    ' 116.40000.
                    myExcelWs.Cell(rowIndex, columnIndex).Value = "'" & Trim(t.lng.ToString("f5"))
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = "'" & Trim(t.lat.ToString("f5"))
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = Trim(t.memo)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = "'" & Trim(t.terminalID)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = ConvertBooleanToYesNo(t.canPhoto)
                    columnIndex = columnIndex + 1
                    myExcelWs.Cell(rowIndex, columnIndex).Value = ConvertBooleanToYesNo(t.canCut)
                    columnIndex = columnIndex + 1
                    rowIndex = rowIndex + 1
                Next
            End If
            ' The note goes in column 1 of the row after the last camera, or in row 2 when the
            ' filter matched nothing. Its text tells users to keep existing sns, leave sn empty
            ' for new cameras and delete this row before importing. If it is left in, the import
            ' reports it as an error row and does not save it, because its camera name column is
            ' empty or its sn cell fails conversion.
            myExcelWs.Cell(rowIndex, 1).Value = "注意：存储序号不可以随意改动；当修改时，需要保留原有存储序号；当增加时，此处留空;导入时删除此行"
            ' RangeUsed spans from the header through the note row, so the thick outer border also
            ' encloses the note.
            myExcelWs.RangeUsed().Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            myExcelWs.RangeUsed().Style.Border.InsideBorder = XLBorderStyleValues.Thin

            ExcelSetCellBackGroundESheet(myExcelWs, 1, 1, 1, 2, XLColor.Periwinkle)

            ' The path is joined with a literal backslash. dirSaveTo is expected without a
            ' trailing separator, and fileName should include the extension.
            Dim FileSave = dirSaveTo & "\" & fileName
            myExcelWb.SaveAs(FileSave)
            Return FileSave

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_  ExportToExcel")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Rebuilds the cache from the whole table. The cache-based lookups return nothing useful until
    ''' this has run at least once.
    ''' </summary>
    Public Sub InitHash(dbStr As String)

        Try
            ' GetList returns Nothing when its query fails; the old list and hashes are then kept.
            ' The field is replaced, not refilled, so a list taken earlier from GetCameraInfoList
            ' keeps the old rows.
            Dim newList As List(Of ClassCameraInfo) = GetList(dbStr)
            If newList Is Nothing Then Return
            ' New hashes are filled aside and swapped in at the end, so a lookup made while
            ' InitHash runs sees either the old or the new entries.
            Dim byName As Hashtable = Hashtable.Synchronized(New Hashtable)
            Dim byTerminal As Hashtable = Hashtable.Synchronized(New Hashtable)
            For Each t As ClassCameraInfo In newList
                ' Empty names and terminal IDs are not indexed. When two rows share a key, the
                ' first row returned by the query wins and later ones are ignored. A row whose
                ' cameraName or terminalID is Nothing throws here, and the catch then leaves the
                ' previous cache in place.
                If t.cameraName.Length > 0 Then
                    If Not byName.ContainsKey(t.cameraName) Then
                        byName.Add(t.cameraName, t)
                    End If
                End If
                If t.terminalID.Length > 0 Then
                    If Not byTerminal.ContainsKey(t.terminalID) Then
                        byTerminal.Add(t.terminalID, t)
                    End If
                End If

            Next
            ' These three assignments run only after the whole loop has succeeded.
            cameraInfoList = newList
            cameraInfoHashByCameraName = byName
            cameraInfoHashByTerminalID = byTerminal
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InitHash")
        End Try

    End Sub


    ''' <summary>
    ''' Reads only the cache built by InitHash, with no database access. A name that is missing, or
    ''' that was skipped as a duplicate, returns Nothing. A Nothing key makes the Hashtable indexer
    ''' throw.
    ''' </summary>
    Public Function GetClassByCameraName(cn As String) As ClassCameraInfo
        Return cameraInfoHashByCameraName(cn)
    End Function
    ''' <summary>
    ''' Cache lookup by terminal ID, with the same rules as the camera-name lookup above.
    ''' </summary>
    Public Function GetClassByTerminalID(cn As String) As ClassCameraInfo
        Return cameraInfoHashByTerminalID(cn)
    End Function

    '从一个DataReader读取实例
    Public Function GetClassFromReader(r As IDataReader) As ClassCameraInfo Implements InterfaceSqlCommon(Of ClassCameraInfo).GetClassFromReader
        Try

            ' Column-to-property mapping is delegated to the generic GetClassFromDataReader. Any
            ' exception is logged and turned into Nothing, and the list readers skip Nothing
            ' results.
            Return GetClassFromDataReader(Of ClassCameraInfo)(r, "ClassCameraInfoManager_ GetClassFromReader")
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    '插入一个新的对象
    Public Function Insert(sqlCon As IDbConnection, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Insert
        Try
            With t
                ' sn is not in the column list, so t.sn has no effect on an insert. The flags
                ' appear as the quoted text of the Boolean values. Text fields are trimmed and
                ' have their single quotes doubled, while lat, lng, cameraPort and centersn are
                ' written unquoted. groupName is written from t, although the import never sets
                ' it.
                Dim sqlInsertTmp As String = String.Format("INSERT INTO cameraInfo 
                (canCut, canPhoto, memo, lat, lng, 
 installPos, pass, userName, cameraPort, cameraIp, 
 cameraName,  terminalID, groupName, groupNameL1, groupNameL2, 
 groupNameL3, centersn) 
VALUES   ('{0}','{1}','{2}',{3},{4},
'{5}','{6}','{7}',{8},'{9}',
'{10}','{11}','{12}','{13}','{14}',
'{15}',{16})", .canCut, .canPhoto, EscapeSqlText(Trim(.memo)), .lat, .lng,
                EscapeSqlText(Trim(.installPos)), EscapeSqlText(Trim(.pass)), EscapeSqlText(Trim(.userName)), .cameraPort, EscapeSqlText(Trim(.cameraIp)),
                 EscapeSqlText(Trim(.cameraName)), EscapeSqlText(Trim(.terminalID)), EscapeSqlText(Trim(.groupName)), EscapeSqlText(Trim(.groupNameL1)), EscapeSqlText(Trim(.groupNameL2)),
                 EscapeSqlText(Trim(.groupNameL3)), .centersn)
                ' Passes on whatever SqlExecuteNonQuery returns. The -1 below is reached only when
                ' an exception is caught.
                Return SqlExecuteNonQuery(sqlCon, sqlInsertTmp)

            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens and disposes a connection around the IDbConnection Insert and returns its result. A
    ''' connection failure also returns -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Insert

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Insert")
        End Try

        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Update

        Try
            With t
                ' Overwrites every column except sn for the row whose sn equals t.sn, including
                ' centersn and groupName. The same trimming and quote doubling as Insert are
                ' applied.
                Dim sqlInsertTmp As String = String.Format("UPDATE  cameraInfo 
SET         canCut ='{0}', canPhoto ='{1}', memo ='{2}', lat ={3}, lng ={4}, 
 installPos ='{5}', pass ='{6}',  userName ='{7}', cameraPort ={8}, cameraIp ='{9}', 
 cameraName ='{10}',terminalID ='{11}', groupName ='{12}', groupNameL1 ='{13}', groupNameL2 ='{14}', 
 groupNameL3 ='{15}', centersn ={16} WHERE   (sn = {17})", .canCut, .canPhoto, EscapeSqlText(Trim(.memo)), .lat, .lng,
                 EscapeSqlText(Trim(.installPos)), EscapeSqlText(Trim(.pass)), EscapeSqlText(Trim(.userName)), .cameraPort, EscapeSqlText(Trim(.cameraIp)),
                 EscapeSqlText(Trim(.cameraName)), EscapeSqlText(Trim(.terminalID)), EscapeSqlText(Trim(.groupName)), EscapeSqlText(Trim(.groupNameL1)), EscapeSqlText(Trim(.groupNameL2)),
                 EscapeSqlText(Trim(.groupNameL3)), .centersn, .sn)

                ' A t.sn that matches no row is not treated as an error here. The result is passed
                ' on as returned.
                Return SqlExecuteNonQuery(sqlCon, sqlInsertTmp)

            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Update")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Connection-owning wrapper for Update. Failures to connect are logged and reported as -1.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Update")
        End Try

        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Delete
        Try
            ' Only t.sn is used to pick the row, and the other fields of t are ignored.
            Dim sqlDeleteData = String.Format("delete from {0} where sn={1}", tableName, t.sn)
            Return SqlExecuteNonQuery(sqlCon, sqlDeleteData)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for the Delete above and returns its result, or -1 when opening fails.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassCameraInfo) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).Delete

        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Connection-owning wrapper for the filtered query. Returns Nothing rather than an empty list
    ''' when the connection fails.
    ''' </summary>
    Public Function GetListBy(dbStr As String, cameraName As String, cameraIp As String, installPos As String, memo As String, centersn As Integer) As List(Of ClassCameraInfo)

        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetListBy(sqlConn, cameraName, cameraIp, installPos, memo, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetListBy")
        End Try

        Return Nothing
    End Function

    Public Function GetListBy(sqlConn As IDbConnection, cameraName As String, cameraIp As String, installPos As String, memo As String, centersn As Integer) As List(Of ClassCameraInfo)

        Try

            ' Nothing becomes an empty string and each filter is trimmed. A filter that ends up
            ' empty adds no condition.
            If cameraName Is Nothing Then cameraName = ""
            cameraName = Trim(cameraName)
            If cameraIp Is Nothing Then cameraIp = ""
            cameraIp = Trim(cameraIp)

            If installPos Is Nothing Then installPos = ""
            installPos = Trim(installPos)

            If memo Is Nothing Then memo = ""
            memo = Trim(memo)

            Dim wh As New List(Of String)
            ' Rows are always limited to the given centersn, even when every text filter is empty.
            Dim sqlStr As String = String.Format("select * from {0} where centersn={1} ", tableName, centersn)

            If cameraName.Length > 0 Then
                wh.Add(String.Format(" cameraName like '%{0}%' ", EscapeSqlText(cameraName)))
            End If
            If cameraIp.Length > 0 Then
                wh.Add(String.Format(" cameraIp like '%{0}%' ", EscapeSqlText(cameraIp)))
            End If
            If installPos.Length > 0 Then
                wh.Add(String.Format(" installPos like '%{0}%' ", EscapeSqlText(installPos)))
            End If
            If memo.Length > 0 Then
                wh.Add(String.Format(" memo like '%{0}%' ", EscapeSqlText(memo)))
            End If

            ' For example, cameraName "gate" with the other filters empty and centersn 3 produces
            ' select * from cameraInfo where centersn=3 and cameraName like '%gate%'. Several
            ' filters are joined with " and ", so a row must contain every given substring.
            Dim sWhere As String = IIf(wh.Count > 0, String.Join(" and ", wh), "")
            If sWhere.Length > 0 Then
                sqlStr = String.Format(" {0} and {1} ", sqlStr, sWhere)
            End If
            Dim tsList As New List(Of ClassCameraInfo)
            ' Rows that GetClassFromReader cannot map are skipped, so the list can be shorter than
            ' the query result. No matches gives an empty list, not Nothing.
            Using r As IDataReader = SqlGetReader(sqlConn, sqlStr, "ClassCameraInfoManager_ GetList")
                While r.Read
                    Dim t As ClassCameraInfo = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        tsList.Add(t)
                    End If
                End While
            End Using
            Return tsList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetListBy")
        End Try

        Return Nothing
    End Function
    '删除一个指定ID的实例
    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).DeleteByFlag
        ' The interface DeleteByFlag members return -1 without touching the database.
        Return -1
    End Function

    Public Function DeleteByFlag(sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCameraInfo).DeleteByFlag
        Return -1
    End Function
    ''' <summary>
    ''' All four GetListByFlag overloads return Nothing without querying.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassCameraInfo) Implements InterfaceSqlCommon(Of ClassCameraInfo).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassCameraInfo) Implements InterfaceSqlCommon(Of ClassCameraInfo).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassCameraInfo) Implements InterfaceSqlCommon(Of ClassCameraInfo).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassCameraInfo) Implements InterfaceSqlCommon(Of ClassCameraInfo).GetListByFlag
        Return Nothing
    End Function

    ' 获取一个实例
    Public Function GetClassByFlag(dbStr As String, CameraName As String) As ClassCameraInfo Implements InterfaceSqlCommon(Of ClassCameraInfo).GetClassByFlag
        Try
            ' Opens a connection for the database lookup by camera name. Unlike the one-argument
            ' overload, this does not consult the cache.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByCameraName(sqlCon, CameraName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByCameraName")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByCameraName(sqlCon As IDbConnection, CameraName As String) As ClassCameraInfo Implements InterfaceSqlCommon(Of ClassCameraInfo).GetClassByFlag
        Try
            ' Exact, case as stored by the database comparison, match on CameraName.
            Dim sqlStr As String = String.Format("select * from {0} where CameraName='{1}'", tableName, EscapeSqlText(CameraName))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassCameraInfoManager_ GetClassByCameraName")
                ' Returns from inside the loop, so only the first matching row is mapped. If
                ' several rows share the name, the database's row order decides which one comes
                ' back. No match returns Nothing.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByCameraName")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByTerminalID(sqlCon As IDbConnection, terminalID As String) As ClassCameraInfo
        Try
            ' Exact match on terminalID. Only the first row found is returned, and no match or an
            ' error returns Nothing.
            Dim sqlStr As String = String.Format("select * from {0} where terminalID='{1}'", tableName, EscapeSqlText(terminalID))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassCameraInfoManager_ GetClassByTerminalID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-owning wrapper for the terminal ID query. Failures are logged and return Nothing.
    ''' </summary>
    Public Function GetClassByTerminalID(dbStr As String, terminalID As String) As ClassCameraInfo
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTerminalID(sqlCon, terminalID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByTerminalID")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByIp(sqlCon As IDbConnection, ip As String) As ClassCameraInfo
        Try
            ' Exact match on cameraIp, with the same first-row-only rule as the other single-row
            ' lookups.
            Dim sqlStr As String = String.Format("select * from {0} where cameraIp='{1}'", tableName, EscapeSqlText(ip))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassCameraInfoManager_ GetClassByIp")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByIp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens and disposes a connection around GetClassByIp. Returns Nothing when the connection or
    ''' the query fails.
    ''' </summary>
    Public Function GetClassByIp(dbStr As String, ip As String) As ClassCameraInfo
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByIp(sqlCon, ip)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassByIp")
        End Try
        Return Nothing
    End Function


    '获得一个实例
    Public Function GetClassBySn(dbStr As String, sn As Integer) As ClassCameraInfo Implements InterfaceSqlCommon(Of ClassCameraInfo).GetClassByFlag
        Try
            ' Connection-owning wrapper for the sn lookup. A failure to connect gives Nothing, the
            ' same result as a missing sn.
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    '获得一个实例
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassCameraInfo Implements InterfaceSqlCommon(Of ClassCameraInfo).GetClassByFlag
        Try
            ' ImportFromExcel uses this to decide between Insert and Update. A query error also
            ' returns Nothing, and the import then chooses Insert.
            Dim sqlStr As String = String.Format("select * from {0} where sn={1}", tableName, sn)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassCameraInfoManager_ GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns Nothing, not an empty list, when the connection or query fails. InitHash relies on
    ''' this to keep its old cache.
    ''' </summary>
    Public Function GetList(dbStr As String) As List(Of ClassCameraInfo)
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetList")
        End Try

        Return Nothing
    End Function

    Public Function GetList(sqlCon As IDbConnection) As List(Of ClassCameraInfo)

        Try
            ' No WHERE clause, so rows from every centersn are returned. GetListBy is the
            ' center-filtered alternative.
            Dim sqlStr As String = String.Format("select * from {0} ", tableName)
            Dim tsList As New List(Of ClassCameraInfo)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlStr, "ClassCameraInfoManager_ GetList")
                While r.Read
                    Dim t As ClassCameraInfo = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        tsList.Add(t)
                    End If
                End While
            End Using
            Return tsList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassCameraInfoManager_ GetList")
        End Try

        Return Nothing
    End Function

    '单引号转义，用于SQL字符串常量
    Private Shared Function EscapeSqlText(s As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
        ' it's becomes it''s. Nothing is returned unchanged.
        If s Is Nothing Then Return s
        Return s.Replace("'", "''")
    End Function

End Class
