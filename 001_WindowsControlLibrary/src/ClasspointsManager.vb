' Reads and writes map point records in the points table, and reads and empties the pointsTmp
' table. Each Cmd operation has an overload taking a connection string. That overload opens a
' connection in a Using block and passes it to the overload taking an IDbConnection, so a caller
' holding an open connection can run several operations on it. SQL text is built by concatenation,
' with text values passed through SqlText. Rows are mapped by the two reader functions at the end,
' into either Mapx.MMLine or MMapPoint objects. Exceptions are logged and never rethrown: commands
' return -1 and queries return Nothing.
Imports CommonDll
Imports NetLibrary

Public Class ClasspointsManager
    ''' <summary>
    ''' Doubles every single quote so the value stays inside a quoted SQL literal, for example
    ''' "O'Neil" becomes "O''Neil".
    ''' </summary>
    Private Shared Function SqlText(s As String) As String
        Return Replace(s, "'", "''")
    End Function
    ''' <summary>
    ''' Converts the line object with Mapx.FromMML and then runs the same update as the point
    ''' overloads, so both shapes share one SQL path.
    ''' </summary>
    Public Function CmdUpdatePtOld(csn As Integer, mml As Mapx.MMLine, dbStr As String) As Integer
        Try
            ' The connection is disposed when the Using block exits, including on the Return
            ' inside it, so nothing returned here depends on it staying open.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim mpt As New NetLibrary.Mapx.MMapPoint
                mpt = Mapx.FromMML(mml)
                Return CmdUpdatePtOld(csn, mpt, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        ' Reached only after an exception has been caught and logged.
        Return -1
    End Function
    Public Function CmdUpdatePtOld(csn As Integer, pt As NetLibrary.Mapx.MMapPoint, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdUpdatePtOld(csn, pt, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Expects an already open connection and does not close it. Returns -1 for a blank name or an
    ''' exception, and -2 when no row matches. Otherwise it returns whatever SqlExecuteNonQuery
    ''' reports.
    ''' </summary>
    Public Function CmdUpdatePtOld(csn As Integer, pt As NetLibrary.Mapx.MMapPoint, sqlCon As IDbConnection) As Integer
        Try
            ' Trim turns a Nothing name into an empty string, so both a missing name and a
            ' whitespace-only name are rejected before any SQL runs.
            If Trim(pt.PtName).Length = 0 Then
                Return -1
            End If
            Dim sql As String = "SELECT ptName FROM points "
            ' The row is identified by the point's LineSn (the ptsn column) together with the
            ' class number csn. A point whose ptsn belongs to another csn is treated as missing.
            sql &= " WHERE (ptsn = " & pt.LineSn & ") AND (csn = " & csn & ")"
            ' CStr of a missing scalar gives Nothing, so this branch runs only when a matching row
            ' exists. That lets callers tell "not found" (-2) apart from a failed update.
            If CStr(ModuleSql.SqlGetExecuteScalar(sqlCon, sql)) IsNot Nothing Then
                ' Boolean properties are concatenated as their string form and quoted. The colour
                ' is written from LineColorInt here, while the insert uses LineColor.ToArgb.
                sql = "update points set lng=" & pt.X & " , lat=" & pt.Y & " , ptName='" & SqlText(pt.PtName) & "' , isVisible='" & pt.IsVisible
                sql &= "' ,lineWidth=" & pt.LineWidth & " ,lineColor=" & pt.LineColorInt & " ,lineType=" & pt.PointType
                sql &= " ,isShowAll='" & pt.IsShowAll & "' , displayContent='" & SqlText(pt.DisplayContent) & "'"
                sql &= "where (ptsn = " & pt.LineSn & ") AND (csn = " & csn & ")"
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
            Else
                Return -2
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1
    End Function
    Public Function CmdSavePtOld(csn As Integer, pt As NetLibrary.Mapx.MMapPoint, dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdSavePtOld(csn, pt, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a new point only if no point with the same name already exists in the same csn. A
    ''' duplicate returns -2, and a blank name or an exception returns -1.
    ''' </summary>
    Public Function CmdSavePtOld(csn As Integer, pt As NetLibrary.Mapx.MMapPoint, sqlCon As IDbConnection) As Integer
        Try
            If Trim(pt.PtName).Length = 0 Then
                Return -1
            End If
            Dim sql As String = "SELECT ptName FROM points "
            ' Uniqueness is checked by name within one csn only, so the same name may exist under
            ' different csn values.
            sql &= " WHERE (ptName = '" & SqlText(pt.PtName) & "') AND (csn = " & csn & ")"
            If CStr(ModuleSql.SqlGetExecuteScalar(sqlCon, sql)) IsNot Nothing Then
                Return -2
            End If

            ' The ptsn column is not listed, so the insert never sets the key that the update and
            ' single-point reads use.
            sql = "INSERT INTO points ( lng , lat , ptName , csn ,isVisible ,lineWidth ,lineColor ,lineType , isShowAll ,displayContent ) "
            sql &= "  VALUES  ( " & pt.X & "," & pt.Y & ",'" & SqlText(pt.PtName) & "'," & csn & ",'" & pt.IsVisible & "',"
            sql &= pt.LineWidth & "," & pt.LineColor.ToArgb & "," & pt.PointType & ",'" & pt.IsShowAll & "','" & SqlText(pt.DisplayContent) & "' )"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")
        End Try
        Return -1
    End Function
    Public Function CmdDeletePtListOldFromPointTmp(dbStr As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdDeletePtListOldFromPointTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")
        End Try
        Return -1
    End Function
    Public Function CmdDeletePtListOldFromPointTmp(sqlCon As IDbConnection) As Integer
        Try
            ' Truncate removes every row of pointsTmp, with no filter by csn.
            Dim sql As String = "truncate table pointsTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")
        End Try
        Return -1
    End Function
    Public Function CmdGetAll(dbStr As String) As List(Of Mapx.MMLine)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetAll(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetAll")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing when the reader cannot be obtained or an exception occurs, and an empty list
    ''' when the table has no rows. Rows that fail to map are logged by the mapper and skipped
    ''' rather than aborting the list.
    ''' </summary>
    Public Function CmdGetAll(sqlCon As IDbConnection) As List(Of Mapx.MMLine)
        Try
            Dim sql As String = "select * FROM points"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetAll")
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim ptArr As New List(Of Mapx.MMLine)
                Do While r.Read
                    Dim pt As Mapx.MMLine = GetMMapPointFromReaderAsMMLine(r, "CmdGetAll")
                    If pt IsNot Nothing Then
                        ptArr.Add(pt)
                    End If
                Loop
                Return ptArr
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetAll")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtListOldFromPointTmp(dbStr As String) As List(Of Mapx.MMLine)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtListOldFromPointTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works like the plain list read but on pointsTmp. Each mapped row also gets the operation
    ''' state stored with it.
    ''' </summary>
    Public Function CmdGetPtListOldFromPointTmp(sqlCon As IDbConnection) As List(Of Mapx.MMLine)
        Try
            Dim sql As String = "select * FROM pointsTmp"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtListOldFromPointTmp")
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim ptArr As New List(Of Mapx.MMLine)
                Do While r.Read
                    Dim pt As Mapx.MMLine = GetMMapPointFromReaderAsMMLine(r, "CmdGetPtListOldFromPointTmp")
                    If pt IsNot Nothing Then
                        ' The oprState column is read as a byte and cast to EnumDatabaseOprState.
                        ' A DBNull or out-of-range value throws here, which ends the whole read
                        ' with Nothing rather than skipping that row.
                        pt.DbOprState = CType(CByte(r("oprState")), EnumDatabaseOprState)
                        ptArr.Add(pt)
                    End If
                Loop
                Return ptArr
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtListOldAsMMLine(csn As Integer, dbStr As String, Optional ptName As String = Nothing) As List(Of Mapx.MMLine)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtListOldAsMMLine(csn, sqlCon, ptName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' csn -1 means "any class". A given ptName narrows the result to that exact name.
    ''' </summary>
    Public Function CmdGetPtListOldAsMMLine(csn As Integer, sqlCon As IDbConnection, Optional ptName As String = Nothing) As List(Of Mapx.MMLine)
        Try
            Dim sql As String = ""
            ' Chooses among four queries. For example, csn=5 with no name returns the points of
            ' class 5 plus every point with isshowall=1. csn=5 with name "A" returns only class 5
            ' points named "A", without the isshowall ones.
            If csn = -1 Then
                If ptName Is Nothing Then
                    sql = "select * FROM points  "
                Else
                    sql = "select * FROM points  WHERE   ptName='" & SqlText(ptName) & "'"
                End If
            Else
                If ptName Is Nothing Then
                    sql = "select * FROM points  WHERE  (csn = " & csn & " or isshowall=1)"
                Else
                    sql = "select * FROM points  WHERE  (csn = " & csn & ") and ptName='" & SqlText(ptName) & "'"
                End If
            End If
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtListOldAsMMLine")
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim ptArr As New List(Of Mapx.MMLine)
                Do While r.Read
                    Dim pt As Mapx.MMLine = GetMMapPointFromReaderAsMMLine(r, "CmdGetPtListOldAsMMLine")
                    If pt IsNot Nothing Then
                        ptArr.Add(pt)
                    End If
                Loop
                Return ptArr
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtOldAsMMLine(dbStr As String, ptSn As Integer) As Mapx.MMLine
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtOldAsMMLine(sqlCon, ptSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks a point up by ptSn alone, whatever its csn. Only the first row is mapped, and no row
    ''' gives Nothing.
    ''' </summary>
    Public Function CmdGetPtOldAsMMLine(sqlCon As IDbConnection, ptSn As Integer) As Mapx.MMLine
        Try
            Dim sql As String = "select * FROM points  WHERE   ptSn=" & ptSn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtOldAsMMLine")
                If r Is Nothing Then
                    Return Nothing
                End If
                ' When Read returns False, the Using block ends and control falls through to the
                ' final Return Nothing.
                If r.Read() Then
                    Return GetMMapPointFromReaderAsMMLine(r, "CmdGetPtOldAsMMLine")
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtOldAsMMLine(csn As Integer, dbStr As String, ptSn As Integer) As Mapx.MMLine
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtOldAsMMLine(csn, sqlCon, ptSn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup but also requires the csn to match, so a point from another class yields Nothing
    ''' instead of the record.
    ''' </summary>
    Public Function CmdGetPtOldAsMMLine(csn As Integer, sqlCon As IDbConnection, ptSn As Integer) As Mapx.MMLine
        Try
            Dim sql As String = "select * FROM points  WHERE  (csn = " & csn & ") and ptSn=" & ptSn
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtOldAsMMLine")
                If r Is Nothing Then
                    Return Nothing
                End If
                If r.Read() Then
                    Return GetMMapPointFromReaderAsMMLine(r, "CmdGetPtOldAsMMLine")
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetPtListOld(csn As Integer, dbStr As String, Optional ptName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtListOld(csn, sqlCon, ptName, isShowAll)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns MMapPoint objects rather than MMLine. The isShowAll flag adds points marked
    ''' isShowAll='true' from any class, but only when no name is given.
    ''' </summary>
    Public Function CmdGetPtListOld(csn As Integer, sqlCon As IDbConnection, Optional ptName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            Dim sql As String = ""
            If ptName Is Nothing Then
                sql = "select * FROM points  WHERE  (csn = " & csn & ")"
                ' The second query replaces the first rather than extending it. For example, csn=3
                ' with isShowAll=True selects rows where csn is 3 or isShowAll is 'true'.
                If isShowAll = True Then
                    sql = "select * FROM points  WHERE  (csn = " & csn & ") or isShowAll='true'"
                End If
            Else
                sql = "select * FROM points  WHERE  (csn = " & csn & ") and ptName='" & SqlText(ptName) & "'"
            End If
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtListOld")
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim ptArr As New List(Of NetLibrary.Mapx.MMapPoint)
                Do While r.Read
                    Dim pt As NetLibrary.Mapx.MMapPoint = GetMMapPointFromReader(r, "CmdGetPtListOld")
                    If pt IsNot Nothing Then
                        ptArr.Add(pt)
                    End If
                Loop
                Return ptArr
            End Using
        Catch ex As Exception
            ' Errors from this method are logged under the label CmdPtSqlOld, not the method's own
            ' name.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdPtSqlOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtListOld(dbStr As String) As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return CmdGetPtListOld(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtListOld(sqlCon As IDbConnection) As List(Of NetLibrary.Mapx.MMapPoint)
        Try
            Dim sql As String = "select * FROM points  "
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sql, "CmdGetPtListOld")
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim ptArr As New List(Of NetLibrary.Mapx.MMapPoint)
                Do While r.Read
                    Dim pt As NetLibrary.Mapx.MMapPoint = GetMMapPointFromReader(r, "CmdGetPtListOld")
                    If pt IsNot Nothing Then
                        ptArr.Add(pt)
                    End If
                Loop
                Return ptArr
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdPtSqlOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the current reader row into an MMLine tagged as a point. Any cast failure is logged
    ''' together with the calling method's src label, and Nothing is returned so list callers can
    ''' skip the row.
    ''' </summary>
    Public Function GetMMapPointFromReaderAsMMLine(r As IDataReader, src As String) As Mapx.MMLine
        Try
            ' isVisible, lineColor, lineWidth and lineType are read through the DBNull helper
            ' functions. csn, ptsn, ptName, lng, lat, DisplayContent and IsShowAll are cast
            ' directly, so a DBNull in any of those throws and the row maps to Nothing.
            Dim ptLine As New Mapx.MMLine With {
                .csn = CInt(r("csn")),
                .isVisible = ModuleIsDBNull.isBooleanDbNull(r, "isVisible"),
                .lineColor = Color.FromArgb(ModuleIsDBNull.isIntDbNull(r, "lineColor")),
                .sn = CInt(r("ptsn")),
                .lineWidth = ModuleIsDBNull.isIntDbNull(r, "lineWidth"),
                .lineType = ModuleIsDBNull.isIntDbNull(r, "lineType"),
                .infoName = Trim(CStr(r("ptName"))),
                .points = CStr(r("lng") & "//" & r("lat")),
                .infoType = Mapx.EnumMapxObjectType.Point,
                .DisplayContent = CStr(r("DisplayContent")),
                .IsShowAll = CBool(r("IsShowAll"))
                }
            Return ptLine
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReaderAsMMLine,src:" & src)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same column mapping as the MMLine version, but longitude and latitude go into separate
    ''' Decimal X and Y values instead of a combined string. The ptsn column lands in LineSn, which
    ''' the update uses as its key.
    ''' </summary>
    Public Function GetMMapPointFromReader(r As IDataReader, src As String) As NetLibrary.Mapx.MMapPoint
        Try
            Dim pt As New NetLibrary.Mapx.MMapPoint With {
                .csn = CInt(r("csn")),
                .IsVisible = ModuleIsDBNull.isBooleanDbNull(r, "isVisible"),
                .LineColor = Color.FromArgb(ModuleIsDBNull.isIntDbNull(r, "lineColor")),
                .LineSn = CInt(r("ptsn")),
                .LineWidth = ModuleIsDBNull.isIntDbNull(r, "lineWidth"),
                .PointType = ModuleIsDBNull.isIntDbNull(r, "lineType"),
                .PtName = Trim(CStr(r("ptName"))),
                .X = CDec(r("lng")),
                .Y = CDec(r("lat")),
                .IsShowAll = CBool(r("IsShowAll")),
                .DisplayContent = CStr(r("DisplayContent"))
            }
            Return pt
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReader,src:" & src)
        End Try
        Return Nothing
    End Function
End Class
