' Stores and reads permission entries in the userRight table. Each row's belongTo holds its
' parent's rightID, and -1 marks a top-level entry, so the rows form a tree. Most public methods
' come in pairs: a connection-string overload opens a connection, calls the IDbConnection
' overload, logs any exception and returns Nothing, -1 or an empty string. Excel import reads a
' sheet in which the column of each row's text gives its depth, builds an in-memory tree from it,
' then InsertUR writes that tree depth-first, reading each new rightID back from the newest row.
' Export rebuilds the tree with GetUserRightListTree and writes one name per row, indented one
' column per level.
Imports ClosedXML.Excel
Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleMem
Imports System.Text
Imports System.IO
Imports NetLibrary
Imports NetLibrary.ModuleSql

''' <summary>
''' Implements the shared CRUD contract for ClassUserRight; the interface's overloaded GetListByFlag
''' and GetClassByFlag are each met by one public and one private method below.
''' </summary>
Public Class ClassUserRightManager
    Implements InterfaceSqlCommonNew(Of ClassUserRight)
#Region "userRight相关"

    ''' <summary>
    ''' Opening inside Using closes the connection even though the result is returned from within
    ''' the block; on any exception the error is logged and Nothing is returned, so callers test for
    ''' Nothing instead of catching. The other connection-string overloads follow the same pattern
    ''' with their own sentinel.
    ''' </summary>
    Public Function GetUserRightsListByUserName(dbStr As String, userName As String) As List(Of ClassUserRight)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetUserRightsListByUserName(sqlCon, userName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ GetUserRightsListByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetUserRightsListByUserName(sqlCon As IDbConnection, userName As String) As List(Of ClassUserRight)
        ' Goes from user name to UserInfo, then by center serial number to userRoleRelate, role to
        ' userRoleRightRelate and on to userRight, so the result is every right of every role
        ' linked to the user's center; with no DISTINCT, a right reached through two roles appears
        ' twice. The name is quote-doubled before it goes into the literal.
        Dim cmdTxt = "SELECT     userRight.*  " _
                  & "FROM         userRoleRightRelate INNER JOIN  userRole ON userRoleRightRelate.roleID = userRole.roleID " _
                  & "INNER JOIN  userRoleRelate INNER JOIN  UserInfo ON userRoleRelate.centerSn = UserInfo.Centersn ON userRole.roleID = userRoleRelate.roleID INNER JOIN  userRight ON userRoleRightRelate.rightID = userRight.rightID " _
                  & " WHERE     (UserInfo.userName = '" & EscapeSql(userName) & "')"
        Return Me.GetListFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetUserRightsListByUserName")
    End Function

    Public Function GetUserRightsListByCentersnList(dbStr As String, centersnList As String) As List(Of ClassUserRight)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetUserRightsListByCentersnList(sqlCon, centersnList)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUserRightsListByCentersnList")
        End Try
        Return Nothing
    End Function

    Public Function GetUserRightsListByCentersnList(sqlCon As IDbConnection, centersnList As String) As List(Of ClassUserRight)
        ' Adds the Centersn column so each returned right carries the center it was found for.
        ' ToIntegerList rebuilds the IN list from parsed integers; a non-numeric item throws, and
        ' the connection-string overload then logs it and returns Nothing.
        Dim cmdTxt = "SELECT     userRight.*,userRoleRelate.Centersn  " _
                   & "FROM         userRight INNER JOIN   userRoleRightRelate ON userRight.rightID = userRoleRightRelate.rightID INNER JOIN  userRoleRelate ON userRoleRightRelate.roleID = userRoleRelate.roleID " _
                   & " WHERE     userRoleRelate.Centersn in (" & ToIntegerList(centersnList) & ")"
        Return Me.GetListFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetUserRightsListByCentersn")
    End Function
    Public Function GetUserRightsListByCentersn(dbStr As String, centersn As Integer) As List(Of ClassUserRight)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetUserRightsListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUserRightsListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetUserRightsListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassUserRight)
        ' Same joins as the list version but for one center; the integer is concatenated as its
        ' decimal text, so it needs no quoting.
        Dim cmdTxt = "SELECT     userRight.*  " _
                   & "FROM         userRight INNER JOIN   userRoleRightRelate ON userRight.rightID = userRoleRightRelate.rightID INNER JOIN  userRoleRelate ON userRoleRightRelate.roleID = userRoleRelate.roleID " _
                   & " WHERE     (userRoleRelate.Centersn = " & centersn & ")"
        Return Me.GetListFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetUserRightsListByCentersn")
    End Function

    ''' <summary>
    ''' Returns an empty string when nothing was collected in the message buffer; otherwise the
    ''' collected messages behind the error prefix, or only the exception text if the workbook
    ''' itself cannot be opened. Each worksheet gets its own synthetic root and is inserted before
    ''' the next sheet is parsed.
    ''' </summary>
    Public Function ImportFromExcel(sr As MemoryStream, sqlCon As IDbConnection, centersn As Integer) As String
        Try
            Dim sb As New StringBuilder
            Dim wb As New XLWorkbook(sr)

            Dim items As New List(Of ClassUserRight)
            For Each ws As IXLWorksheet In wb.Worksheets
                ' The sheet's cell count serves as the upper bound when scanning a row for its
                ' first non-empty column.
                Dim cols As Integer = ws.Cells.Count()
                Dim rows As Integer = ws.Rows.Count()

                ' Rows are read from 1; GetCellValue advances this index by reference, so one call
                ' can consume many rows.
                Dim currentRowIndex = 1
                Dim currentColIndex = 0
                Try
                    ' The synthetic root is never written to the table; it only collects the
                    ' top-level entries.
                    Dim root As New ClassUserRight With {.centersn = centersn, .createDate = Now, .rightNameCn = "root", .rightNameEn = "root"}
                    ' Each pass starts a chain at column 0 under the root; the chain stops at a
                    ' blank row, and the increment below steps past that row before the next chain
                    ' begins.
                    Do While currentRowIndex < rows
                        GetCellValue(ws, currentRowIndex, currentColIndex, centersn, root, cols, rows, False, root, sb)
                        currentRowIndex += 1
                    Loop
                    ' Passing -1 makes the root's children go in as top-level rights with belongTo
                    ' -1.
                    InsertUR(root, sqlCon, centersn, -1)
                Catch ex As Exception
                    WriteException(ex, TraceEventType.Critical, "ClassChannelInfoManager_ ImportFromExcel")
                    sb.AppendFormat("第{0}行,{1}", rows, ex.Message)
                End Try
            Next
            Dim errMsg = sb.ToString
            If errMsg.Length > 0 Then
                errMsg = "存在错误：" & errMsg
            End If
            Return errMsg
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Sub BatchRightsImport(centersn As Integer, fileName As String, sqlConn As IDbConnection)
        Using sr As New MemoryStream(FileIO.FileSystem.ReadAllBytes(fileName))
            Try
                Dim sb As New StringBuilder
                Dim wb As New XLWorkbook(sr)


            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes ur's children depth-first. Each child is inserted, its new rightID is read back, and
    ''' that id is passed down when recursing into the child's own children. The belongTo argument
    ''' is only compared with -1: below the top level, the stored parent id comes from GetLast by
    ''' the parent's rightNameEn, and a child is skipped when that lookup finds nothing. The column
    ''' index kept in rightID during parsing never reaches the table because Insert does not write
    ''' rightID.
    ''' </summary>
    Sub InsertUR(ur As ClassUserRight, sqlConn As IDbConnection, centersn As Integer, belongTo As Integer)
        Dim tmpur As ClassUserRight
        If ur.children.Count > 0 Then
            For Each c In ur.children
                tmpur = New ClassUserRight
                If belongTo <> -1 Then
                    tmpur = GetLast(sqlConn, centersn, ur.rightNameEn)
                    If tmpur Is Nothing Then
                        Console.WriteLine("tmpur is nothing")
                        Continue For
                    Else
                        c.belongTo = tmpur.rightID
                    End If
                Else
                    c.belongTo = -1
                End If

                ' A non-negative result from Insert counts as success; on failure the child's
                ' whole subtree is left out.
                If Me.Insert(sqlConn, c) >= 0 Then
                    WriteEntry(String.Format("插入成功{0}", ConvertClassToString(c)))
                    ' Takes the newest row of the table by createDate as the one just inserted, to
                    ' learn its rightID.
                    tmpur = GetLast(sqlConn, centersn)
                    If tmpur IsNot Nothing Then
                        InsertUR(c, sqlConn, centersn, tmpur.rightID)
                    Else
                        Console.WriteLine("tmpur is nothing")
                    End If

                Else
                    WriteEntry(String.Format("插入失败{0}", ConvertClassToString(c)))
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Prints one line per leaf with the path of Chinese names joined by '-'; root is passed by
    ''' value, so each branch extends its own prefix. Example: with root "x", a node A whose only
    ''' child B is a leaf prints "x-A-B".
    ''' </summary>
    Sub DisplayUR(ur As ClassUserRight, root As String)
        root = String.Format("{0}-{1}", root, ur.rightNameCn)
        If ur.children.Count > 0 Then
            For Each c In ur.children
                DisplayUR(c, root)
            Next
        Else
            Console.WriteLine(root)
            root = ""
        End If
    End Sub
    ''' <summary>
    ''' Places the row at rowIndex in the tree by comparing its first non-empty column with
    ''' colIndex, the previous row's column, then recurses on the next row with the parent the
    ''' following row must be compared against. rowIndex is ByRef so the caller sees how far the
    ''' chain read. rightID temporarily holds the column index so GetRightsByCol can find nodes by
    ''' column.
    ''' </summary>
    Sub GetCellValue(ws As IXLWorksheet, ByRef rowIndex As Integer, ByVal colIndex As Integer, centerSn As Integer, parentUr As ClassUserRight, maxCol As Integer, maxRow As Integer, isNextLevel As Boolean, rootUr As ClassUserRight, sb As StringBuilder)
        Try

            Dim value As String = ""
            Dim valueColIdx As Integer = GetCellValueColIndex(ws, rowIndex, maxCol, value)
            ' A row with nothing in the scanned columns ends the chain and returns control to
            ' ImportFromExcel's loop.
            If valueColIdx = -1 Then
                Exit Sub
            End If

            ' Example, starting at colIndex 0 under root: A in column 0 becomes a root child; B in
            ' column 1 goes under A; C in column 1 is a second child of A; D in column 0 fits
            ' neither of the first two cases, finds no node in column -1, and is added to the
            ' root.
            Select Case True
                ' Same column as the previous row: a sibling, added to the current parent, which
                ' stays the parent for the next row.
                Case valueColIdx = colIndex


                    Dim ur As New ClassUserRight With {.centersn = centerSn, .createDate = Now, .rightNameCn = value, .rightNameEn = value, .rightID = valueColIdx}
                    parentUr.children.Add(ur)
                    rowIndex += 1
                    colIndex = valueColIdx
                    GetCellValue(ws, rowIndex, colIndex, centerSn, parentUr, maxCol, maxRow, isNextLevel, rootUr, sb)

                ' One column deeper: the row belongs under the previous row's node, the parent's
                ' last child, which becomes the next parent.
                Case valueColIdx = colIndex + 1
                    Dim ur As New ClassUserRight With {
                    .centersn = centerSn,
                    .createDate = Now,
                    .rightNameCn = value,
                    .rightNameEn = value,
                    .rightID = valueColIdx
                }

                    rowIndex += 1
                    colIndex = valueColIdx
                    ' The parent is still empty only at the start of a chain, as when a sheet's
                    ' first row is in column 1; the row is then added to the parent itself.
                    If parentUr.children.Count = 0 Then
                        parentUr.children.Add(ur)
                        GetCellValue(ws, rowIndex, colIndex, centerSn, parentUr, maxCol, maxRow, isNextLevel, rootUr, sb)
                    Else
                        parentUr.children(parentUr.children.Count - 1).children.Add(ur)
                        GetCellValue(ws, rowIndex, colIndex, centerSn, parentUr.children(parentUr.children.Count - 1), maxCol, maxRow, isNextLevel, rootUr, sb)
                    End If

                ' Any other jump, back to a shallower column or more than one column deeper,
                ' attaches the row under the most recent node one column to its left. If there is
                ' no such node, it goes under the root. The node it was attached to is then passed
                ' as the parent for the next row.
                Case Else

                    Dim ur As New ClassUserRight With {
                    .centersn = centerSn,
                    .createDate = Now,
                    .rightNameCn = value,
                    .rightNameEn = value,
                    .rightID = valueColIdx
                }

                    ' The search covers the whole tree from rootUr, not just the current parent,
                    ' so after a blank row a deeper row can still attach to a node from an earlier
                    ' block.
                    Dim tmpur = GetRightsByCol(rootUr, valueColIdx - 1)
                    If tmpur IsNot Nothing Then
                        rowIndex += 1
                        colIndex = valueColIdx
                        tmpur.children.Add(ur)
                        GetCellValue(ws, rowIndex, colIndex, centerSn, tmpur, maxCol, maxRow, isNextLevel, rootUr, sb)
                    Else
                        rowIndex += 1
                        colIndex = valueColIdx
                        rootUr.children.Add(ur)
                        GetCellValue(ws, rowIndex, colIndex, centerSn, rootUr, maxCol, maxRow, isNextLevel, rootUr, sb)
                    End If
            End Select
        Catch ex As Exception
            ' An error ends the chain at the failing row; the message goes into sb for the import
            ' result, and the outer loop resumes after the current rowIndex.
            WriteException(ex, "GetCellValue")
            sb.AppendLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a node whose rightID equals col, searching the newest branches first: children are
    ''' checked from last to first, and each child is tested before its own subtree. Example: root
    ''' children A (column 0, with child B in column 1) and C (column 0), col 1: C and its empty
    ''' subtree are checked, then A, then B matches. Returns Nothing when no node has that column,
    ''' which is always the case for col -1.
    ''' </summary>
    Private Function GetRightsByCol(ur As ClassUserRight, col As Integer) As ClassUserRight
        For cIdx As Integer = ur.children.Count - 1 To 0 Step -1
            Dim c = ur.children(cIdx)
            If c.rightID = col Then
                Return c
            Else
                Dim tmpur = GetRightsByCol(c, col)
                If tmpur IsNot Nothing Then Return tmpur
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first column index from 0 to maxCol-1 whose cell text is non-empty and passes
    ''' that text out through value; -1 means none was found and value is left as it was.
    ''' </summary>
    Private Function GetCellValueColIndex(ws As IXLWorksheet, rowIndex As Integer, maxCol As Integer, ByRef value As String) As Integer
        For colIdx As Integer = 0 To maxCol - 1
            Dim v As String = ws.Rows(CStr(rowIndex)).Cells(colIdx).Value
            If v.Length > 0 Then
                value = v
                Return colIdx
            End If
        Next
        Return -1
    End Function

#End Region

    ''' <summary>
    ''' Returns the saved path, or an empty string if opening the connection or exporting fails.
    ''' </summary>
    Function ExportToExcel(dbStr As String, pageHeader As String, dirSaveTo As String, fileName As String) As String
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return ExportToExcel(sqlCon, pageHeader, dirSaveTo, fileName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes the whole rights tree to a new workbook with one sheet named pageHeader, saves it as
    ''' dirSaveTo, a backslash, then fileName, and returns that path; any failure is logged and
    ''' gives an empty string.
    ''' </summary>
    Function ExportToExcel(sqlCon As IDbConnection, pageHeader As String, dirSaveTo As String, fileName As String) As String
        Try
            Dim now = DateAndTime.Now
            Dim ec As New XLWorkbook()
            With ec
                Dim esheet As IXLWorksheet = .Worksheets.Add(pageHeader)
                esheet.Name = pageHeader

                Dim rowIndex As Integer = 1
                Dim colIndex As Integer = 1

                ' Columns 1 to 6 are set to width 20, one column per tree level.
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1
                esheet.Columns(colIndex, colIndex).Width = 20
                colIndex += 1

                Dim rollStatisticVals = GetUserRightListTree(sqlCon)
                If rollStatisticVals IsNot Nothing Then
                    ' The synthetic root holds the top-level rights, so BatchExcelDisplayUR starts
                    ' them in column 1 without writing the root itself.
                    Dim root As New ClassUserRight With {.children = rollStatisticVals, .belongTo = -1, .rightNameCn = "root"}
                    BatchExcelDisplayUR(root, rowIndex, esheet, 1)
                End If

                ' RangeUsed is Nothing on an empty sheet, so borders are applied only when at
                ' least one name was written.
                If esheet.RangeUsed IsNot Nothing Then
                    esheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
                    esheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
                End If

                Dim fullName = dirSaveTo & "\" & fileName
                .SaveAs(fullName)
                Return fullName
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ ExportToExcel")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Writes each descendant of ur in pre-order, one per row, in the column equal to its depth
    ''' counted from colIndex; rIndex is ByRef so row numbers keep advancing across the recursion.
    ''' Example: children A (with child B) and C, from row 1 column 1, give A at (1,1), B at (2,2),
    ''' C at (3,1).
    ''' </summary>
    Sub BatchExcelDisplayUR(ur As ClassUserRight, ByRef rIndex As Integer, esheet As IXLWorksheet, colIndex As Integer)
        If ur.children.Count > 0 Then

            For Each c In ur.children
                esheet.Cell(rIndex, colIndex).Value = c.rightNameCn
                rIndex += 1
                BatchExcelDisplayUR(c, rIndex, esheet, colIndex + 1)
            Next
        End If
    End Sub

    Public Function TruncateTable(dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.TruncateTable(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ TruncateTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Empties the whole table; returns the statement's result, or -1 after logging an error.
    ''' </summary>
    Public Function TruncateTable(sqlCon As IDbConnection) As Integer

        Try
            Dim sqlStr As String = "truncate table userRight"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ TruncateTable")
        End Try
        Return -1
    End Function
    Public Function Delete(dbStr As String, t As ClassUserRight) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by id through DeleteByFlag, with the id given directly instead of inside a
    ''' ClassUserRight.
    ''' </summary>
    Public Function DeleteByrightID(dbStr As String, rightID As Integer) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.DeleteByFlag(sqlCon, rightID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ DeleteByrightID")
        End Try
        Return -1
    End Function

    Public Function GetClassByrightID(dbStr As String, rightID As Integer) As ClassUserRight
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetClassByrightID(sqlCon, rightID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ GetClassByrightID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByRightNameBelongTo(dbStr As String, RightNameEn As String, belongTo As Integer) As ClassUserRight
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetClassByRightNameBelongTo(sqlCon, RightNameEn, belongTo)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ GetClassByRightNameBelongTo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the rights linked to roleID in userRoleRightRelate, through the integer
    ''' GetListByFlag.
    ''' </summary>
    Public Function GetListByUserRoleID(dbStr As String, roleID As Integer) As List(Of ClassUserRight)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListByFlag(sqlCon, roleID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ GetListByUserRoleID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByRightNameCnLike(dbStr As String, rightNameCn As String) As List(Of ClassUserRight)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetListByRightNameCnLike(sqlCon, rightNameCn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ GetListByRightNameCnLike")
        End Try
        Return Nothing
    End Function

    Public Function Insert(dbStr As String, t As ClassUserRight) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassUserRight) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassUserRightManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Every row-returning query in this class ends here or in GetClassFromReader, which map result
    ''' rows to ClassUserRight through the shared generic helpers.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As List(Of ClassUserRight) Implements InterfaceSqlCommonNew(Of ClassUserRight).GetListFromReader

        Return GetListFromDataReader(Of ClassUserRight)(sqlConn, cmdTxt, tag)
    End Function

    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String, tag As String) As ClassUserRight Implements InterfaceSqlCommonNew(Of ClassUserRight).GetClassFromReader
        Return GetClassFromDataReader(Of ClassUserRight)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Builds one ClassUserRight from a reader the caller supplies.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassUserRight Implements InterfaceSqlCommonNew(Of ClassUserRight).GetClassFromReader
        Return GetClassFromDataReader(Of ClassUserRight)(r, "ClassUserRightManager_ GetClassFromReader")
    End Function

    ''' <summary>
    ''' Writes only the two names, createDate and belongTo; rightID is not supplied, so InsertUR
    ''' reads the new id back with GetLast. Names are trimmed and quote-doubled, and createDate is
    ''' the current time in invariant yyyy-MM-dd HH:mm:ss form, so the text does not depend on the
    ''' machine's culture.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassUserRight) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRight).Insert
        Dim sqlStr = String.Format("INSERT INTO userRight  (rightNameCn, rightNameEn, createDate,belongTo) " & vbCrLf _
                                   & "VALUES('{0}' ,'{1}' ,'{2}',{3} ) ", EscapeSql(Trim(t.rightNameCn)), EscapeSql(Trim(t.rightNameEn)), Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), t.belongTo)

        Return SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function

    ''' <summary>
    ''' Rewrites every column of the row with t.rightID and resets createDate to now, which moves
    ''' the row to the front of GetLast's ordering.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassUserRight) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRight).Update
        Dim sqlStr = String.Format("UPDATE    userRight  SET  rightNameCn ='{0}', " & vbCrLf _
                                   & "rightNameEn ='{1}', createDate ='{2}',belongTo={3} where rightID={4}", EscapeSql(Trim(t.rightNameCn)), EscapeSql(Trim(t.rightNameEn)), Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), t.belongTo, t.rightID)

        Return SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function
    ''' <summary>
    ''' Removes only the row with t.rightID; rows whose belongTo points at it are not changed by
    ''' this statement.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassUserRight) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRight).Delete
        Dim sqlStr = "delete from userRight where rightID=" & t.rightID
        Return SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function
    Public Function DeleteByFlag(sqlCon As IDbConnection, rightID As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassUserRight).DeleteByFlag
        Dim sqlStr = "delete from userRight where rightID=" & rightID
        Return SqlExecuteNonQuery(sqlCon, sqlStr)
    End Function
    ''' <summary>
    ''' Fulfils the interface's integer GetListByFlag as the list of rights granted to a role.
    ''' </summary>
    Public Function GetListByFlag(sqlCon As IDbConnection, roleID As Integer) As List(Of ClassUserRight) Implements InterfaceSqlCommonNew(Of ClassUserRight).GetListByFlag
        Dim cmdTxt = "SELECT     userRight.*  " _
                  & "FROM    userRoleRightRelate INNER JOIN  userRight ON userRoleRightRelate.rightID = userRight.rightID " _
                & " where userRoleRightRelate.roleID=" & roleID
        Return GetListFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetListByUserRoleID")
    End Function
    ''' <summary>
    ''' Direct children only; -1 gives the top-level rights.
    ''' </summary>
    Public Function GetListByBelongTo(sqlCon As IDbConnection, belongTo As Integer) As List(Of ClassUserRight)
        Dim sqlStr = String.Format("select * from userRight where belongTo={0}", belongTo)
        Return GetListFromReader(sqlCon, sqlStr, "ClassUserRightManager_ GetList")
    End Function

    Public Function GetList(sqlCon As IDbConnection) As List(Of ClassUserRight)
        Dim sqlStr = "select * from userRight"
        Return GetListFromReader(sqlCon, sqlStr, "ClassUserRightManager_ GetList")
    End Function

    Public Function GetListByRightNameCnLikeWithBelongToName(sqlCon As IDbConnection, rightNameCn As String) As List(Of ClassUserRight)
        Dim items = New List(Of ClassUserRight)

        ' The self-join adds the parent's rightNameEn as upName to each matching right; being an
        ' inner join, it drops top-level rights, which have no parent row, so the second query
        ' appends all rights with belongTo -1 whether or not their names match. A query returning
        ' Nothing adds no rows.
        Dim sqlStr = "Select userRight.*, 
                        userRight_1.rightNameEn AS upName 
        From userRight INNER Join
                   userRight As userRight_1 On userRight.belongTo = userRight_1.rightID where userRight.rightNameCn like '%" & EscapeSql(Trim(rightNameCn)) & "%'"

        Dim listChild = GetListFromReader(sqlCon, sqlStr, "ClassUserRightManager_ GetListByRightNameCnLike")
        If listChild IsNot Nothing Then items.AddRange(listChild)

        sqlStr = "Select * From userright Where belongto = -1"
        listChild = GetListFromReader(sqlCon, sqlStr, "ClassUserRightManager_ GetListByRightNameCnLike")
        If listChild IsNot Nothing Then items.AddRange(listChild)

        Return items
    End Function

    Public Function GetListByRightNameCnLike(sqlCon As IDbConnection, rightNameCn As String) As List(Of ClassUserRight)
        Dim cmdTxt = "select * from userRight where rightNameCn like '%" & EscapeSql(Trim(rightNameCn)) & "%'"
        Return GetListFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetListByRightNameCnLike")
    End Function

    ''' <summary>
    ''' Fulfils the interface's string GetListByFlag as a substring search on rightNameCn.
    ''' </summary>
    Private Function GetListByFlag1(sqlCon As IDbConnection, rightNameCn As String) As List(Of ClassUserRight) Implements InterfaceSqlCommonNew(Of ClassUserRight).GetListByFlag
        Return GetListByRightNameCnLike(sqlCon, rightNameCn)
    End Function

    Function GetClassByFlag(sqlCon As IDbConnection, RightNameEn As String) As ClassUserRight Implements InterfaceSqlCommonNew(Of ClassUserRight).GetClassByFlag
        ' Exact match on the trimmed English name, across all parents.
        Dim cmdTxt = "select * from userRight where RightNameEn='" & EscapeSql(Trim(RightNameEn)) & "'"
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetClassByRightNameEn")
    End Function

    Function GetClassByRightNameBelongTo(sqlCon As IDbConnection, RightNameEn As String, belongTo As Integer) As ClassUserRight
        ' Limits the name lookup to one parent, because the query does not assume an English name
        ' is unique across the table.
        Dim cmdTxt = String.Format("select * from userRight where RightNameEn='{0}' and belongTo={1}", EscapeSql(Trim(RightNameEn)), belongTo)
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetClassByRightNameEn")
    End Function
    Function GetClassByrightID(sqlCon As IDbConnection, rightID As Integer) As ClassUserRight
        Dim cmdTxt = "select * from userRight where rightID=" & rightID
        Return GetClassFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetClassByrightID")
    End Function

    ''' <summary>
    ''' Fulfils the interface's integer GetClassByFlag as a lookup by rightID.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, rightID As Integer) As ClassUserRight Implements InterfaceSqlCommonNew(Of ClassUserRight).GetClassByFlag
        Return GetClassByrightID(sqlCon, rightID)
    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer) As ClassUserRight Implements InterfaceSqlCommonNew(Of ClassUserRight).GetLast
        ' Returns the row with the latest createDate in the whole table.
        Dim cmdTxt = "select top 1 * from userRight order by createDate desc"
        Return Me.GetClassFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetLast")
    End Function

    Public Function GetLast(sqlCon As IDbConnection, centersn As Integer, rightNameEn As String) As ClassUserRight
        ' Newest row with this English name; InsertUR uses it to find the id of a parent written
        ' just before.
        Dim cmdTxt = String.Format("select top 1 * from userRight where rightNameEn='{0}' order by createDate desc", EscapeSql(rightNameEn))
        Return Me.GetClassFromReader(sqlCon, cmdTxt, "ClassUserRightManager_ GetLast")
    End Function


    ''' <summary>
    ''' Loads the table once and builds the tree in memory: rows with belongTo -1 are roots, and
    ''' GetChildren fills every level below them. Rows whose belongTo matches no rightID are
    ''' unreachable from a root and are left out.
    ''' </summary>
    Public Function GetUserRightListTree(sqlConn As IDbConnection) As List(Of ClassUserRight)
        Dim rightsList = Me.GetList(sqlConn)
        If rightsList Is Nothing Then Return Nothing
        Dim rightsTree = New List(Of ClassUserRight)
        rightsTree = (From r In rightsList Select r Where r.belongTo = -1).ToList()

        For Each ur As ClassUserRight In rightsTree
            GetChildren(ur, rightsList)
        Next
        Return rightsTree
    End Function

    ''' <summary>
    ''' Replaces ur.children with the rows whose belongTo equals ur.rightID, then recurses into
    ''' each; every call scans the full list, so the cost grows with rows times nodes.
    ''' </summary>
    Private Sub GetChildren(ur As ClassUserRight, rightsList As List(Of ClassUserRight))
        ur.children = (From r In rightsList Select r Where r.belongTo = ur.rightID).ToList()
        For Each c In ur.children
            GetChildren(c, rightsList)
        Next
    End Sub

    ''' <summary>
    ''' Builds the same tree as GetUserRightListTree, but first sets isVisible to True on each right
    ''' linked to roleId; other rights keep the isVisible they were loaded with.
    ''' </summary>
    Public Function GetUserRightListTreeByRoleId(sqlConn As IDbConnection, roleId As Integer) As List(Of ClassUserRight)
        Dim rightsList = Me.GetList(sqlConn)
        If rightsList Is Nothing Then Return Nothing

        '包含的用户权利
        Dim userRights = Me.GetListByFlag(sqlConn, roleId)

        For Each r In rightsList
            For Each ur In userRights
                ' Stops scanning the role's rights once this right has been matched.
                If ur.rightID = r.rightID Then
                    r.isVisible = True
                    Exit For
                End If
            Next
        Next

        Dim rightsTree = New List(Of ClassUserRight)
        rightsTree = (From r In rightsList Select r Where r.belongTo = -1).ToList()

        For Each ur As ClassUserRight In rightsTree
            GetChildren(ur, rightsList)
        Next
        Return rightsTree
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value stays inside a SQL string literal, e.g. it's becomes
    ''' it''s; Nothing is returned as Nothing.
    ''' </summary>
    Private Shared Function EscapeSql(value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses each comma-separated item as an integer after trimming spaces and single quotes, then
    ''' rejoins them, so only integer text reaches the IN clause. Example: " 4,'5' " gives "4,5"; an
    ''' empty item, as in "4,,5", throws FormatException.
    ''' </summary>
    Private Shared Function ToIntegerList(values As String) As String
        If values Is Nothing Then Return values
        Return String.Join(",", values.Split(","c).Select(Function(v) Integer.Parse(v.Trim().Trim("'"c).Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

End Class
