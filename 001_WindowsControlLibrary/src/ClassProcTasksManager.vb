' Imports NPOI Excel reading and SQL helpers for storing task records in the procTasks table.
' ImportFromExcelForZhuJi is the import entry point and uses the file name to pick a branch. A
' front sheet is parsed into fields, built into a ClassProcTasks, and inserted or updated by
' taskNo. A back sheet is matched to the stored front record by file name, and that record's crew
' list is updated. Most SQL methods come in pairs: the dbStr overload opens its own connection and
' delegates to the IDbConnection overload, which builds SQL text with quotes doubled by SqlText.
' Database errors are logged and returned as -1 or Nothing, while import failures come back as
' message text.
Imports System.Data.SqlClient
Imports CommonDll 'CommonDll.dll
Imports System.Data
Imports NetLibrary.ModuleSql
Imports NetLibrary.ModuleString
Imports NetLibrary
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO
Public Class ClassProcTasksManager
    Implements InterfaceSqlCommon(Of ClassProcTasks)
    ''' <summary>
    ''' Cache keyed by taskNo, filled only by GetTasksByTaskNo. No method here refreshes or removes
    ''' an entry, so a cached task keeps the values from its first read even after Update or Delete.
    ''' </summary>
    Dim tasksHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' The import branch is chosen by which of these two markers the file name contains. A
    ''' back-sheet name finds its front record by swapping the back marker for the front one.
    ''' </summary>
    Dim zhengMian As String = "(正面)"
    Dim beiMian As String = "(背面)"

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal, for example O'Neil
    ''' becomes O''Neil. No other character is changed.
    ''' </summary>
    Private Shared Function SqlText(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

    ''' <summary>
    ''' Checks the cache first, because the Hashtable indexer returns Nothing for a missing key. A
    ''' miss reads the database through the dbStr overload. A Nothing result, whether the task is
    ''' not found or an error was logged, is not cached, so each later call queries again. The key
    ''' is the raw taskNo while the query trims it, so " A1" and "A1" are cached separately.
    ''' </summary>
    Public Function GetTasksByTaskNo(ByVal dbStr As String, ByVal taskNo As String) As ClassProcTasks
        Dim t As ClassProcTasks = tasksHash(taskNo)
        If t Is Nothing Then
            t = Me.GetClassByTaskNo(dbStr, taskNo)
            If t IsNot Nothing Then
                tasksHash(taskNo) = t
            End If
            Return t
        Else
            Return t
        End If
    End Function
    ''' <summary>
    ''' Reads the first sheet of the front file and fills the ByRef outputs by finding label cells
    ''' and reading the cell a fixed offset to their right. Any exception ends the parse and is rethrown,
    ''' and outputs not yet reached keep the values the caller passed in.
    ''' </summary>
    Public Sub ImportFromExcelZhengMian(memStream As System.IO.MemoryStream, ByVal sqlCon As IDbConnection, ByRef taskName As String, ByRef personCount As Integer, ByRef taskNo As String, ByRef manager As String, ByRef planTime As String, ByRef resource As String)
        Try
            ' HSSFWorkbook reads the binary .xls format. Only the first sheet is examined.
            Dim workBook As HSSFWorkbook = New HSSFWorkbook(memStream)
            Dim sheet As HSSFSheet = workBook.GetSheetAt(0)
            ' Carries the cell found five cells right of 日计划号 from the first pass into the second
            ' pass.
            Dim sRow As String = ""
            Dim sol As System.Collections.IEnumerator
            ' The first pass checks every cell against each label in turn. If a label appears more
            ' than once, the last match overwrites the earlier values.
            sol = sheet.GetRowEnumerator()
            Do While sol.MoveNext
                Dim row As HSSFRow = DirectCast(sol.Current, HSSFRow)
                Dim columnIndex As Integer = 0
                ' row.Cells lists only the cells that exist, so columnIndex and the offsets below
                ' count existing cells rather than sheet columns. An offset past the end of the
                ' row throws and ends the parse.
                While columnIndex < row.Cells.Count
                    Dim nowCell As HSSFCell = DirectCast(row.Cells(columnIndex), HSSFCell)
                    Dim s = GetCellContent(nowCell)
                    If (s Is Nothing) Then
                        columnIndex = columnIndex + 1
                        Continue While
                    End If
                    If s.Contains("作业派工单") Then
                        taskName = s
                    End If
                    If s.Contains("作业人数") Then
                        ' The text is converted implicitly to Integer, so "5" gives 5 and
                        ' non-numeric text throws.
                        personCount = row.Cells(columnIndex + 3).StringCellValue
                    End If
                    If s.Contains("日计划号") Then
                        ' The task number joins the cell two to the right with the cell five to
                        ' the right. For example, "A" and "03" give "A03", and "03" alone is kept
                        ' in sRow.
                        sRow = row.Cells(columnIndex + 5).StringCellValue
                        taskNo = row.Cells(columnIndex + 2).StringCellValue & sRow
                    End If
                    If s.Contains("作业负责人") Then
                        manager = row.Cells(columnIndex + 2).StringCellValue
                    End If
                    If s.Contains("计划时间") Then
                        planTime = row.Cells(columnIndex + 1).StringCellValue
                    End If
                    columnIndex = columnIndex + 1
                End While
            Loop
            ' A second full scan is needed because sRow is only known once the first pass has
            ' finished. This pass looks for a cell whose content equals sRow exactly.
            sol = sheet.GetRowEnumerator()
            Do While sol.MoveNext
                Dim row As HSSFRow = DirectCast(sol.Current, HSSFRow)
                Dim columnIndex As Integer = 0
                While columnIndex < row.Cells.Count
                    Dim nowCell As HSSFCell = DirectCast(row.Cells(columnIndex), HSSFCell)
                    Dim s = GetCellContent(nowCell)
                    If (s Is Nothing) Then
                        columnIndex = columnIndex + 1
                        Continue While
                    End If
                    If (s = sRow) Then
                        ' Takes the cells one and three to the right of the match and adds the
                        ' person count from the first pass. For example, "X", "Y" and 5 give
                        ' "作业地点:X,作业项目:Y,人员:5人".
                        resource = String.Format("作业地点:{0},作业项目:{1},人员:{2}人", row.Cells(columnIndex + 1).StringCellValue, row.Cells(columnIndex + 3).StringCellValue, personCount)
                        ' Stops at the first match, so later rows holding the same value are
                        ' ignored. If nothing matches, resource keeps the value the caller passed
                        ' in.
                        Exit Sub
                    End If
                    columnIndex = columnIndex + 1
                End While
            Loop

        Catch ex As Exception
            ' Throw rethrows with the stack trace kept. ImportFromExcelForZhuJi catches it and
            ' returns its message.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Converts a cell to text by its type. Numbers use the implicit culture-aware conversion, so
    ''' 2.5 gives "2.5", and dates stored as numbers come out as their serial number. Booleans give
    ''' "True" or "False", error cells give their error code as digits, and formula cells give the
    ''' formula text, such as "A1+B1", not the computed value.
    ''' </summary>
    Public Function GetCellContent(cell As HSSFCell) As String
        Dim s As String = ""
        ' The cell must not be Nothing, since reading CellType from Nothing throws.
        Select Case cell.CellType
            Case CellType.Blank
                s = ""
            Case CellType.Boolean
                s = cell.BooleanCellValue
            Case CellType.Error
                s = cell.ErrorCellValue
            Case CellType.Formula
                s = cell.CellFormula
            Case CellType.Numeric
                s = cell.NumericCellValue
            Case CellType.String
                s = cell.StringCellValue
            Case CellType.Unknown
                s = cell.StringCellValue
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Collects the crew from the back sheet. It reads the third existing cell of every row after
    ''' the row whose first cell contains 序号, and stops at the row whose first cell contains 签认.
    ''' Neither of those two rows is included. The names are comma-joined, so rows naming A and B
    ''' give "A,B". Any exception, such as a data row with fewer than three cells, is rethrown to
    ''' the caller.
    ''' </summary>
    Public Function ImportFromExcelBeiMian(memStream As System.IO.MemoryStream) As String
        Try
            Dim workBook As HSSFWorkbook = New HSSFWorkbook(memStream)
            Dim sheet As HSSFSheet = workBook.GetSheetAt(0)
            Dim row = sheet.GetRowEnumerator
            Dim personSplitlist As New List(Of String)
            Dim ifStart = False
            While row.MoveNext
                Dim nowrow = DirectCast(row.Current, HSSFRow)
                ' Rows with no cells are skipped, so they neither start nor stop the collection.
                If nowrow.Cells.Count > 0 Then
                    Dim nowCell As HSSFCell = nowrow.Cells(0)
                    Dim wholeS = GetCellContent(nowCell)
                    ' Rows before the header are ignored because ifStart is still False. The
                    ' header row itself is never collected because the 序号 check comes first.
                    If wholeS.Contains("序号") Then
                        ifStart = True
                    ElseIf wholeS.Contains("签认") Then
                        Exit While
                    ElseIf ifStart Then
                        ' A numeric name cell is turned into number text by GetCellContent.
                        Dim person = GetCellContent(nowrow.Cells(2))
                        personSplitlist.Add(person)
                    End If
                End If

            End While
            ' If no data row lies between the two markers, the result is "".
            Return String.Join(",", personSplitlist)
        Catch ex As Exception
            Throw
        End Try

        Return ""
    End Function


    ''' <summary>
    ''' Returns "" on success or a message string on any failure. The front marker is tested first,
    ''' so a name that contains both markers is treated as a front sheet. sqlCon is used as given
    ''' and is not opened here.
    ''' </summary>
    Public Function ImportFromExcelForZhuJi(ByVal sr As MemoryStream, sqlCon As System.Data.IDbConnection, orgCode As String, userInfo As ClassUserInfo, fileName As String) As String
        Try
            If fileName.Contains(zhengMian) Then
                Dim taskName As String = ""
                Dim personCount As Integer = 0
                Dim taskNo As String = ""
                Dim manager As String = ""
                Dim planTime As String = ""
                Dim resource As String = ""
                ' The outputs start at "" and 0, which is what they keep if their label is missing
                ' from the sheet.
                Me.ImportFromExcelZhengMian(sr, sqlCon, taskName, personCount, taskNo, manager, planTime, resource)
                Dim dateS = ModulePublicFunction.GetDateFromCnStr(taskName)
                ' Both dates start at Now, which is what they keep if the helper leaves them
                ' unchanged.
                Dim beginDate = Now, endDate = Now
                ModulePublicFunction.GetDateTimeIn24Hour(dateS, planTime, beginDate, endDate)
                Dim t As New ClassProcTasks
                ' The planned and actual ranges both take the same parsed begin and end values.
                t.actBeginDate = beginDate
                t.actEndDate = endDate
                t.beiMianFileName = ""
                t.belongTo = ""
                t.createDate = Now
                t.createMan = userInfo.UserName
                t.currentState = EnumHumanActFlowNode.未知
                ' The same helper and delimiters are applied to the crew string in the back-sheet
                ' branch.
                t.manager = ModuleString.GetStringOutSpliter(manager, "(", ")")
                t.orgCode = orgCode
                t.pc = 0
                t.pcDesc = ""
                t.personCount = personCount
                t.personList = ""
                t.resources = resource
                t.taskBeginDate = beginDate
                t.taskDesc = ""
                t.taskEndDate = endDate
                t.taskIndex = 0
                t.taskName = taskName
                t.taskNo = taskNo
                t.zhengMianFileName = fileName
                ' Uses the same connection to decide between insert and update by taskNo.
                Dim existTask = Me.GetClassByTaskNo(sqlCon, taskNo)
                If existTask Is Nothing Then
                    ' Insert returns the affected row count or -1, so only a positive count counts
                    ' as success.
                    If Me.Insert(sqlCon, t) > 0 Then
                        Return ""
                    Else
                        Return "插入失败"
                    End If
                Else
                    ' A re-import of the front sheet keeps the crew list already stored.
                    ' beiMianFileName is still written as "" by the Update below.
                    t.personList = existTask.personList
                    If Me.Update(sqlCon, t) > 0 Then
                        Return ""
                    Else
                        Return "更新失败"
                    End If
                End If
            ElseIf fileName.Contains(beiMian) Then
                ' Finds the front task by replacing the back marker in the name with the front
                ' marker and taking the first row whose zhengMianFileName contains the result.
                Dim task = Me.GetClassByZhengMianFileName(sqlCon, fileName.Replace(beiMian, zhengMian))
                ' Nothing also results when the lookup fails and logs an error, and that case
                ' gives the same message.
                If task Is Nothing Then
                    Return "需要先导入正面"
                Else
                    ' Only personList and beiMianFileName change on the stored record. personCount
                    ' is not recalculated from the names.
                    Dim persons = Me.ImportFromExcelBeiMian(sr)
                    task.personList = ModuleString.GetStringOutSpliter(persons, "(", ")")
                    task.beiMianFileName = fileName
                    If Me.Update(sqlCon, task) > 0 Then
                        Return ""
                    Else
                        Return "更新失败"
                    End If
                End If
            Else
                Return "文件名格式错误，需要包含(正面)或(背面)"
            End If

        Catch ex As Exception
            ' Every exception, including a parse error rethrown from the import subs, reaches the
            ' caller as its message text.
            Return ex.Message
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Every dbStr overload below follows this pattern. It opens a connection owned by the Using
    ''' block, delegates, and returns -1 or Nothing if opening or the inner call throws.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row whose taskNo equals the trimmed value. The result is the row count
    ''' reported by SqlExecuteNonQuery, 0 when no row matched, or -1 after a logged exception.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Delete
        Try
            Dim sqlstr = String.Format("delete from procTasks where taskNo='{0}'", SqlText(Trim(t.taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns -1 without touching the database, the same value other methods use for failure.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).DeleteByFlag
        Return -1
    End Function
    ''' <summary>
    ''' Returns -1 without touching the database.
    ''' </summary>
    Public Function DeleteByFlagNotUse(ByVal sqlCon As IDbConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).DeleteByFlag
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, flag As Integer) As ClassProcTasks Implements InterfaceSqlCommon(Of ClassProcTasks).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByZhengMianFileName(ByVal dbStr As String, fileName As String) As ClassProcTasks
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetClassByZhengMianFileName(sqlCon, fileName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetClassByZhengMianFileName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' LIKE '%name%' matches any stored name that contains the argument. Because SqlText only
    ''' doubles quotes, % and _ in the name still act as wildcards.
    ''' </summary>
    Public Function GetClassByZhengMianFileName(ByVal sqlCon As IDbConnection, fileName As String) As ClassProcTasks
        Try
            Dim sqlstr = String.Format("select * from procTasks where zhengMianFileName like '%{0}%'", SqlText(Trim(fileName)))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassProcTasksManager_ GetClassByZhengMianFileName")
                ' Return inside the loop yields only the first row, and with no ORDER BY clause
                ' which row comes first is not fixed. The Using block disposes the reader on
                ' return.
                While r.Read
                    Return Me.GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetClassByZhengMianFileName")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByTaskNo(ByVal dbStr As String, taskNo As String) As ClassProcTasks Implements InterfaceSqlCommon(Of ClassProcTasks).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetClassByTaskNo(sqlCon, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function

    '根据taskNo获取对象
    Public Function GetClassByTaskNo(ByVal sqlCon As IDbConnection, taskNo As String) As ClassProcTasks Implements InterfaceSqlCommon(Of ClassProcTasks).GetClassByFlag
        Try
            ' Matches the trimmed taskNo exactly and returns only the first row read.
            Dim sqlstr = String.Format("select * from procTasks where taskNo='{0}'", SqlText(Trim(taskNo)))
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassProcTasksManager_ GetClassByTaskNo")
                While r.Read
                    Return Me.GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetClassByTaskNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, flag As Integer) As ClassProcTasks Implements InterfaceSqlCommon(Of ClassProcTasks).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps columns by name using implicit conversions. A NULL column cannot become a String or
    ''' Date, so the cast throws, the row is logged, and Nothing is returned. currentState is
    ''' converted from its stored number to the enum.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassProcTasks Implements InterfaceSqlCommon(Of ClassProcTasks).GetClassFromReader
        Try


            Dim t As ClassProcTasks = New ClassProcTasks()
            t.belongTo = r("belongTo")
            t.createDate = r("createDate")
            t.createMan = r("createMan")

            t.orgCode = r("orgCode")
            t.pc = r("pc")
            t.pcDesc = r("pcDesc")
            t.resources = r("resources")

            t.taskBeginDate = r("taskBeginDate")
            t.taskDesc = r("taskDesc")
            t.taskEndDate = r("taskEndDate")
            t.taskName = r("taskName")
            t.taskNo = r("taskNo")
            t.taskIndex = r("taskIndex")
            t.actBeginDate = r("actBeginDate")
            t.actEndDate = r("actEndDate")
            t.manager = r("manager")
            t.personList = r("personList")
            t.personCount = r("personCount")
            t.currentState = r("currentState")
            t.zhengMianFileName = r("zhengMianFileName")
            t.beiMianFileName = r("beiMianFileName")
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, flag As Integer) As List(Of ClassProcTasks) Implements InterfaceSqlCommon(Of ClassProcTasks).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, flag As Integer) As List(Of ClassProcTasks) Implements InterfaceSqlCommon(Of ClassProcTasks).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal dbStr As String, orgCode As String) As List(Of ClassProcTasks) Implements InterfaceSqlCommon(Of ClassProcTasks).GetListByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives an empty list when no row has the trimmed orgCode, and Nothing after a logged
    ''' exception.
    ''' </summary>
    Public Function GetListByOrgCode(ByVal sqlCon As IDbConnection, orgCode As String) As List(Of ClassProcTasks) Implements InterfaceSqlCommon(Of ClassProcTasks).GetListByFlag
        Try
            Dim sqlstr = String.Format("select * from procTasks where orgCode='{0}'", SqlText(Trim(orgCode)))
            Dim ls As List(Of ClassProcTasks) = New List(Of ClassProcTasks)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassProcTasksManager_ GetListByOrgCode")
                While r.Read
                    Dim t As ClassProcTasks = Me.GetClassFromReader(r)
                    ' Rows that fail to map are skipped, so the list can be shorter than the
                    ' number of rows read.
                    If t IsNot Nothing Then
                        ls.Add(t)
                    End If
                End While
            End Using
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function


    Public Function GetListBy(ByVal dbStr As String, orgCode As String, taskNo As String, taskName As String, taskBeginDate As Date, taskEndDate As Date, createMan As String, manager As String, currentState As EnumHumanActFlowNode) As List(Of ClassProcTasks)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListBy(sqlCon, orgCode, taskNo, taskName, taskBeginDate, taskEndDate, createMan, manager, currentState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetListBy")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Empty filters are ignored. orgCode, createMan, the date range and the state are filtered in
    ''' SQL, while taskName, taskNo and manager are filtered in memory after loading. Results are
    ''' ordered by createDate.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, orgCode As String, taskNo As String, taskName As String, taskBeginDate As Date, taskEndDate As Date, createMan As String, manager As String, currentState As EnumHumanActFlowNode) As List(Of ClassProcTasks)
        Try

            Dim sqlstr = String.Format("select * from procTasks ")
            orgCode = Trim(orgCode)
            taskName = Trim(taskName)
            taskNo = Trim(taskNo)
            createMan = Trim(createMan)
            Dim sqlArray = New List(Of String)
            If orgCode.Length > 0 Then
                sqlArray.Add(String.Format(" orgCode='{0}' ", SqlText(orgCode)))
            End If

            If createMan.Length > 0 Then
                sqlArray.Add(String.Format(" createMan='{0}' ", SqlText(createMan)))
            End If
            ' Both bounds are inclusive and apply to taskBeginDate only. Equal begin and end dates
            ' mean no date filter. The dates are formatted with the default culture-aware
            ' ToString.
            If taskBeginDate <> taskEndDate Then
                sqlArray.Add(String.Format(" taskBeginDate>='{0}' and taskBeginDate<='{1}' ", taskBeginDate, taskEndDate))
            End If
            ' CByte throws OverflowException for an enum value above 255. The exception is logged
            ' and the method returns Nothing.
            Dim state = CByte(currentState)
            Select Case currentState
                ' 所有状态 adds no condition, 未结束状态 keeps states up to 99, and any other value must
                ' match exactly.
                Case EnumHumanActFlowNode.所有状态

                Case EnumHumanActFlowNode.未结束状态
                    sqlArray.Add(String.Format(" currentState<=99 "))
                Case Else
                    sqlArray.Add(String.Format(" currentState={0} ", state))
            End Select

            If sqlArray.Count > 0 Then
                ' For example, orgCode "A", 所有状态 and equal dates give " select * from procTasks
                ' where  orgCode='A'   order by createDate ".
                sqlstr = String.Format(" {0} where {1} ", sqlstr, String.Join(" and ", sqlArray))
            End If

            sqlstr = sqlstr & " order by createDate "

            Dim ls As List(Of ClassProcTasks) = New List(Of ClassProcTasks)
            Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassProcTasksManager_ GetListBy")
                While r.Read
                    Dim t As ClassProcTasks = Me.GetClassFromReader(r)
                    If t IsNot Nothing Then
                        ls.Add(t)
                    End If
                End While
            End Using
            ' Contains is a case-sensitive substring test, so "ab" keeps "xaby" but not "xAby".
            If taskName.Length > 0 Then
                ls = ls.Select(Function(pt) pt).Where(Function(pt) pt.taskName.Contains(taskName)).ToList()
            End If
            If taskNo.Length > 0 Then
                ls = ls.Select(Function(pt) pt).Where(Function(pt) pt.taskNo.Contains(taskNo)).ToList()
            End If
            ' The manager column is split on commas and each part is trimmed before an exact
            ' comparison. "Li" matches "Wang, Li" but not "Lin". ls1.Contains keeps a task from
            ' being added twice when the name repeats, and the createDate order is preserved.
            If manager.Length > 0 Then
                Dim ls1 = New List(Of ClassProcTasks)
                For Each t In ls
                    Dim managers = t.manager.Split(","c)
                    For Each m In managers
                        If Trim(m) = manager Then
                            If Not ls1.Contains(t) Then
                                ls1.Add(t)
                            End If
                        End If

                    Next
                Next
                ls = ls1
            End If
            Return ls
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets currentState to 未知 on the caller's own object, since newObj and t are the same
    ''' reference. createDate is stored as Now() instead of t.createDate. Dates go in as quoted
    ''' culture-formatted text, while pc, taskIndex, personCount and the state byte go in unquoted.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Insert
        Try
            Dim newObj = t
            t.currentState = EnumHumanActFlowNode.未知
            Dim currentState = CByte(t.currentState)
            Dim sqlstr = String.Format("INSERT INTO ProcTasks   (taskNo, taskName, taskDesc, taskBeginDate, taskEndDate, createDate, createMan, resources, belongTo, orgCode, pc, pcDesc, taskIndex, actBeginDate, actEndDate, manager,personCount,personList,currentState,zhengMianFileName,beiMianFileName)  VALUES ('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}',{10},'{11}',{12}, '{13}', '{14}', '{15}', {16}, '{17}',{18},'{19}','{20}')", SqlText(Trim(newObj.taskNo)), SqlText(Trim(newObj.taskName)), SqlText(Trim(newObj.taskDesc)), newObj.taskBeginDate, newObj.taskEndDate, Now(), SqlText(Trim(newObj.createMan)), SqlText(Trim(newObj.resources)), SqlText(Trim(newObj.belongTo)), SqlText(Trim(newObj.orgCode)), newObj.pc, SqlText(Trim(newObj.pcDesc)), newObj.taskIndex, newObj.actBeginDate, newObj.actEndDate, SqlText(Trim(newObj.manager)), newObj.personCount, SqlText(Trim(newObj.personList)), currentState, SqlText(Trim(newObj.zhengMianFileName)), SqlText(Trim(newObj.beiMianFileName)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every column except taskNo, which is placeholder {11} in the WHERE clause, and
    ''' resets createDate to Now(). It returns 0 when no row has that taskNo, which
    ''' ImportFromExcelForZhuJi reports as a failed update.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, t As ClassProcTasks) As Integer Implements InterfaceSqlCommon(Of ClassProcTasks).Update
        Try
            Dim newObj = t
            Dim currentState = CByte(t.currentState)
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET  taskName ='{0}', taskDesc ='{1}', taskBeginDate ='{2}', taskEndDate ='{3}', createDate ='{4}', createMan ='{5}', resources ='{6}', belongTo ='{7}', orgCode ='{8}', pc ={9}, pcDesc ='{10}', taskIndex={12},actBeginDate='{13}',  actEndDate='{14}',manager='{15}',personCount={16},personList='{17}',currentState={18},zhengMianFileName='{19}',beiMianFileName='{20}' where taskNo ='{11}'", SqlText(Trim(newObj.taskName)), SqlText(Trim(newObj.taskDesc)), newObj.taskBeginDate, newObj.taskEndDate, Now(), SqlText(Trim(newObj.createMan)), SqlText(Trim(newObj.resources)), SqlText(Trim(newObj.belongTo)), SqlText(Trim(newObj.orgCode)), newObj.pc, SqlText(Trim(newObj.pcDesc)), SqlText(Trim(newObj.taskNo)), newObj.taskIndex, newObj.actBeginDate, newObj.actEndDate, SqlText(Trim(newObj.manager)), newObj.personCount, SqlText(Trim(newObj.personList)), currentState, SqlText(Trim(newObj.zhengMianFileName)), SqlText(Trim(newObj.beiMianFileName)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ Update")
        End Try
        Return -1
    End Function

    Public Function UpdateActEndDateByTaskNo(ByVal dbStr As String, actEndDate As Date, taskNo As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdateActEndDateByTaskNo(sqlCon, actEndDate, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateActEndDateByTaskNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only actEndDate on the rows with the trimmed taskNo. The date is written as
    ''' culture-formatted text.
    ''' </summary>
    Public Function UpdateActEndDateByTaskNo(ByVal sqlCon As IDbConnection, actEndDate As Date, taskNo As String) As Integer
        Try
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET   actEndDate ='{0}' where taskNo ='{1}'", actEndDate, SqlText(Trim(taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateActEndDateByTaskNo")
        End Try
        Return -1
    End Function
    Public Function UpdatePersonByTaskNo(ByVal dbStr As String, personCount As Integer, personList As String, taskNo As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdatePersonByTaskNo(sqlCon, personCount, personList, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdatePersonByTaskNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only the two crew columns. personList is quoted but not trimmed, unlike the other
    ''' values.
    ''' </summary>
    Public Function UpdatePersonByTaskNo(ByVal sqlCon As IDbConnection, personCount As Integer, personList As String, taskNo As String) As Integer
        Try
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET   personCount ={0},personList='{1}' where taskNo ='{2}'", personCount, SqlText(personList), SqlText(Trim(taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdatePersonByTaskNo")
        End Try
        Return -1
    End Function
    Public Function UpdateCurrentStateByTaskNo(ByVal dbStr As String, currentState As EnumHumanActFlowNode, taskNo As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdateCurrentStateByTaskNo(sqlCon, currentState, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateCurrentStateByTaskNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The enum goes through CByte, so a value above 255 throws and returns -1 after logging.
    ''' </summary>
    Public Function UpdateCurrentStateByTaskNo(ByVal sqlCon As IDbConnection, currentState As EnumHumanActFlowNode, taskNo As String) As Integer
        Try
            Dim state = CByte(currentState)
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET   currentState ={0} where taskNo ='{1}'", state, SqlText(Trim(taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateCurrentStateByTaskNo")
        End Try
        Return -1
    End Function
    Public Function UpdateActBeginDateByTaskNo(ByVal dbStr As String, actBeginDate As Date, taskNo As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdateActBeginDateByTaskNo(sqlCon, actBeginDate, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateActBeginDateByTaskNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only actBeginDate on the rows with the trimmed taskNo. The date is formatted in the
    ''' same way as in UpdateActEndDateByTaskNo.
    ''' </summary>
    Public Function UpdateActBeginDateByTaskNo(ByVal sqlCon As IDbConnection, actBeginDate As Date, taskNo As String) As Integer
        Try
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET   actBeginDate ='{0}' where taskNo ='{1}'", actBeginDate, SqlText(Trim(taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdateActBeginDateByTaskNo")
        End Try
        Return -1
    End Function
    Public Function UpdatePCByTaskNo(ByVal dbStr As String, pc As Integer, pcDesc As String, taskNo As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.UpdatePCByTaskNo(sqlCon, pc, pcDesc, taskNo)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdatePCByTaskNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Changes only pc and the trimmed pcDesc on the rows with the trimmed taskNo.
    ''' </summary>
    Public Function UpdatePCByTaskNo(ByVal sqlCon As IDbConnection, pc As Integer, pcDesc As String, taskNo As String) As Integer
        Try
            Dim sqlstr = String.Format("UPDATE ProcTasks  SET   pc ={0}, pcDesc ='{1}' where taskNo ='{2}'", pc, SqlText(Trim(pcDesc)), SqlText(Trim(taskNo)))
            Return SqlExecuteNonQuery(sqlCon, sqlstr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassProcTasksManager_ UpdatePCByTaskNo")
        End Try
        Return -1
    End Function
End Class
