' Reads and writes rows of the TangCiLog table and maps each row onto a ClassTangCiLog object.
' Most operations come as a pair. The overload taking a connection string opens a connection,
' passes it to the overload taking an IDbConnection, and disposes it after the result comes back.
' The IDbConnection overload builds the SQL text, runs it through SqlGetReader or
' SqlExecuteNonQuery, and maps rows with GetClassFromReader. Every failure is passed to
' WriteException at Critical level and reported as Nothing for queries or -1 for writes, so
' callers cannot tell an error from a missing row by any other means.
Imports System.Data
Imports NetLibrary.ModuleSql
Imports CommonDll.ClassMyLog

''' <summary>
''' Some InterfaceSqlCommon members are implemented by Private functions, which are reachable only
''' through the interface and forward to the public, descriptively named methods below.
''' </summary>
Public Class ClassTangCiLogManager
    Implements InterfaceSqlCommon(Of ClassTangCiLog)

    ''' <summary>
    ''' Callers who already hold an open connection should use the IDbConnection overload, so that
    ''' no second connection is opened for the same work.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The Return runs before End Using, so the connection is disposed only after the
                ' inner overload has finished reading and has built its complete list.
                Return GetTransOrdersByDate(sqlCon, st, et, orderSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        ' This is reached only after an exception. A query that matches nothing returns an empty
        ' list from the inner overload, not Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the rows for one orderSn whose createdate falls strictly between st and et, oldest
    ''' first.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            ' Both bounds are exclusive, so a row stamped exactly at st or et is left out. st and
            ' et enter the text through VB's default Date-to-string conversion under the current
            ' culture, unlike Insert and Update, which write a fixed invariant yyyy-MM-dd HH:mm:ss
            ' form.
            Dim mysqlString As String = "select * from tangcilog where (createdate>'" & st & "' and createdate<'" & et & "') and orderSn=" & orderSn & " order by createdate asc"
            Dim alist As New List(Of ClassTangCiLog)
            Using sqlReader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetTransOrdersByDate")
                Do While sqlReader.Read
                    ' GetClassFromReader returns Nothing for a row it cannot map, and that row is
                    ' skipped rather than ending the whole read.
                    Dim aT As ClassTangCiLog = GetClassFromReader(sqlReader)
                    If aT IsNot Nothing Then
                        alist.Add(aT)
                    End If

                Loop
                ' An empty list here means the query succeeded with no matching rows.
                Return alist
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    Public Function GetTransOrdersByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetTransOrdersByDate(sqlCon, st, et)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the complete history, from every date, of each tcname that logged at least one row
    ''' inside the window.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal sqlCon As IDbConnection, ByVal st As Date, ByVal et As Date) As List(Of ClassTangCiLog)
        Try
            ' Example: if tcname A has rows at 09:00 and 13:00 and the window is 12:00 to 14:00,
            ' the subquery selects A and both rows are returned, because the outer query applies
            ' no date filter.
            Dim mysqlString As String = "select * from tangcilog where tcname in  (select distinct tcname from tangcilog where createdate>'" & st & "' and createdate<'" & et & "') order by createdate asc"
            Dim alist As New List(Of ClassTangCiLog)
            Using sqlReader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetTransOrdersByDate")
                Do While sqlReader.Read
                    Dim aT As ClassTangCiLog = GetClassFromReader(sqlReader)
                    If aT IsNot Nothing Then
                        alist.Add(aT)
                    End If

                Loop
                Return alist
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This overload is chosen when the second argument is an Integer. A String argument selects
    ''' the tcName overload instead.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal dbStr As String, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUnFinishTransOrders(sqlCon, orderSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every log row whose tcname is linked in TangCiSet to the given order, oldest first.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal sqlCon As IDbConnection, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            ' The order is filtered on TangCiSet.ordersn, not on the log's own orderSn column. If
            ' TangCiSet holds several rows with the same tcname for this order, each matching log
            ' row appears once per such row.
            Dim mysqlString As String = "SELECT TangCiLog.*  FROM TangCiLog INNER JOIN  TangCiSet ON TangCiLog.tcname = TangCiSet.tcname where tangciset.ordersn=" & orderSn & " order by TangCiLog.createdate asc"
            Dim alist As New List(Of ClassTangCiLog)
            Using sqlReader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetUnFinishTransOrders")
                Do While sqlReader.Read
                    Dim aT As ClassTangCiLog = GetClassFromReader(sqlReader)
                    If aT IsNot Nothing Then
                        alist.Add(aT)
                    End If
                Loop
                Return alist
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    Public Function GetUnFinishTransOrders(ByVal dbStr As String, ByVal tcName As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetUnFinishTransOrders(sqlCon, tcName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every log row for one tcName, oldest first, with no date or order filter.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal sqlCon As IDbConnection, ByVal tcName As String) As List(Of ClassTangCiLog)
        Try
            ' The name is trimmed and each single quote is doubled before it is embedded. For
            ' example, " a'b " becomes the literal 'a''b'.
            Dim mysqlString As String = "SELECT TangCiLog.*  FROM TangCiLog  where tcName='" & Replace(Trim(tcName), "'", "''") & "' order by TangCiLog.createdate asc"
            Dim alist As New List(Of ClassTangCiLog)
            Using sqlReader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetUnFinishTransOrders")
                Do While sqlReader.Read
                    Dim aT As ClassTangCiLog = GetClassFromReader(sqlReader)
                    If aT IsNot Nothing Then
                        alist.Add(aT)
                    End If
                Loop
                Return alist
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Only t.logSn is used to choose the row. The result is whatever SqlExecuteNonQuery returns,
    ''' or -1 on an exception.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Delete
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(sqlCon As IDbConnection, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Delete
        Try
            ' Reading t.logSn when t is Nothing raises an exception, which is logged and turned
            ' into -1.
            Dim mysqlString As String = "delete  from TangCiLog where logSn=" & t.logSn
            Return SqlExecuteNonQuery(sqlCon, mysqlString)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_Delete ")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Interface entry that deletes by key. It forwards to DeleteBylogSn on a freshly opened
    ''' connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, logSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBylogSn(sqlCon, logSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_DeleteBylogSn ")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Shares its SQL with Delete(sqlCon, t) but takes the key directly, so no ClassTangCiLog
    ''' object is needed.
    ''' </summary>
    Public Function DeleteBylogSn(sqlCon As IDbConnection, logSn As Integer) As Integer
        Try
            Dim mysqlString As String = "delete  from TangCiLog where logSn=" & logSn
            Return SqlExecuteNonQuery(sqlCon, mysqlString)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ DeleteBylogSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Interface overload for an existing connection. It adds no error handling of its own, because
    ''' DeleteBylogSn already catches and logs.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, logSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).DeleteByFlag
        Return DeleteBylogSn(sqlCon, logSn)
    End Function
    ''' <summary>
    ''' Interface lookup by key that delegates to GetClassBylogSn, so it returns the first matching
    ''' row or Nothing.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, logSn As Integer) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBylogSn(sqlCon, logSn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassBylogSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns only the first row with this zoneName, or Nothing when there is none or an error
    ''' occurs.
    ''' </summary>
    Public Function GetClassByzoneNameNotUse(dbStr As String, zoneName As String) As ClassTangCiLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByzoneNameNotUse(sqlCon, zoneName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassByzoneNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' GetClassByFlag keyed by a String resolves to the zoneName lookup, while the Integer form
    ''' resolves to the logSn lookup.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, zoneName As String) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassByzoneNameNotUse(dbStr, zoneName)
    End Function
    ''' <summary>
    ''' The query has no ORDER BY, so when several rows share a zoneName, which one comes back
    ''' depends on the database.
    ''' </summary>
    Public Function GetClassByzoneNameNotUse(sqlCon As IDbConnection, zoneName As String) As ClassTangCiLog
        Try
            Dim mysqlString As String = "select * from TangCiLog where zoneName='" & Replace(Trim(zoneName), "'", "''") & "'"
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetClassByzoneNameNotUse")
                Do While sqlreader.Read
                    ' Returning inside the loop stops after the first Read. The Using block still
                    ' disposes the reader on the way out.
                    Return GetClassFromReader(sqlreader)
                Loop
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassByzoneNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface overload for an existing connection, forwarding to the zoneName lookup.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, zoneName As String) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassByzoneNameNotUse(sqlCon, zoneName)
    End Function

    ''' <summary>
    ''' Returns all rows whose orderName matches after trimming and quote doubling, in no fixed
    ''' order.
    ''' </summary>
    Public Function GetClassListByOrderName(ByVal dbStr As String, ByVal orderName As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassListByOrderName(sqlCon, orderName)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassListByOrderName")
        End Try
        Return Nothing
    End Function
    Public Function GetClassListByOrderName(ByVal sqlCon As IDbConnection, ByVal orderName As String) As List(Of ClassTangCiLog)
        Try
            Dim mysqlString As String = "select * from TangCiLog where orderName='" & Replace(Trim(orderName), "'", "''") & "'"
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetClassListByOrderName")
                Dim myList As New List(Of ClassTangCiLog)
                Do While sqlreader.Read
                    Dim aT As ClassTangCiLog = GetClassFromReader(sqlreader)
                    If aT IsNot Nothing Then
                        myList.Add(aT)
                    End If
                Loop
                ' An empty list means no matching row. Nothing means an exception was logged.
                Return myList
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassListByOrderName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the row with this logSn, or Nothing when no row matches or the read fails.
    ''' </summary>
    Public Function GetClassBylogSn(ByVal sqlCon As IDbConnection, ByVal logSn As Integer) As ClassTangCiLog
        Try
            Dim mysqlString As String = "select * from TangCiLog where logSn=" & logSn
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetClassBylogSn")
                ' Only the first row is mapped, and the loop never advances past it.
                Do While sqlreader.Read
                    Return GetClassFromReader(sqlreader)
                Loop
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_GetClassBylogSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface overload mapping the Integer key to GetClassBylogSn.
    ''' </summary>
    Private Function GetClassByFlag(sqlCon As IDbConnection, logSn As Integer) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassBylogSn(sqlCon, logSn)
    End Function
    ''' <summary>
    ''' Maps the reader's current row by column name. Every column listed must exist in the result
    ''' set, so queries feeding this method select whole TangCiLog rows.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassFromReader
        Try
            ' A missing column, or a value that cannot be converted to its target property, throws
            ' here. The method then logs and returns Nothing, and the list builders drop that row.
            ' The text columns zoneName, OrderName and tcName are trimmed on the way in.
            Dim a = New ClassTangCiLog() With {
            .createDate = r("createDate"),
            .logSn = r("logSn"),
            .mile = r("mile"),
            .oil = r("oil"),
            .temp = r("temp"),
            .vehiclesn = r("vehiclesn"),
            .voltage = r("voltage"),
            .zoneName = Trim(r("zoneName")),
            .zoneSn = r("zoneSn"),
            .zoneState = r("zoneState"),
            .OrderName = Trim(r("OrderName")),
            .orderSn = r("orderSn"),
            .isValid = r("isValid"),
            .lng = r("lng"),
            .lat = r("lat"),
            .tcName = Trim(r("tcName")),
            .tcState = r("tcState")
        }
            Return a
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface list lookup by centersn, delegating to GetListBycentersnNotUse on a new
    ''' connection.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBycentersnNotUse(sqlCon, centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListBycentersnNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters on the centersn column, which GetClassFromReader never maps onto the returned
    ''' objects.
    ''' </summary>
    Public Function GetListBycentersnNotUse(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTangCiLog)
        Try
            Dim mysqlString As String = "select * from TangCiLog where centersn=" & centersn
            Dim aResultList As New List(Of ClassTangCiLog)
            Using sqlreader As IDataReader = SqlGetReader(sqlCon, mysqlString, "GetListBycentersnNotUse")
                Do While sqlreader.Read
                    Dim [myClass] As ClassTangCiLog = GetClassFromReader(sqlreader)
                    If [myClass] IsNot Nothing Then
                        aResultList.Add([myClass])
                    End If
                Loop
                Return aResultList
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListBycentersnNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListBycentersnNotUse(sqlCon, centersn)
    End Function
    ''' <summary>
    ''' Opens and then disposes a connection but runs no query, so it returns Nothing on every path.
    ''' </summary>
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface overload keyed by a String flag, forwarding to GetListByFlagNotUse, which yields
    ''' Nothing.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function
    ''' <summary>
    ''' The Try block holds no statements, so this overload always returns Nothing.
    ''' </summary>
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassTangCiLog)
        Try
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface overload for an existing connection, with the same Nothing result as its target.
    ''' </summary>
    Private Function GetListByFlag(sqlCon As IDbConnection, flag As String) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    ''' <summary>
    ''' Returns whatever SqlExecuteNonQuery reports for the INSERT, or -1 if opening the connection
    ''' or the insert fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes every mapped field except logSn, so the database must supply that key.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Insert
        Try
            With t
                ' CByte rounds and range-checks the value. A zoneState or tcState outside 0 to 255
                ' throws OverflowException, which makes Insert log and return -1 without touching
                ' the table.
                Dim zonestate = CByte(.zoneState)
                Dim tcstate = CByte(.tcState)
                ' createDate is always set to Now and never taken from t. logSn is not written.
                ' zoneName is stored untrimmed, while OrderName and tcName are trimmed. Numbers
                ' become text under the current culture, so a culture with a comma
                ' decimal separator changes the statement text.
                Dim mysqlstring As String = "INSERT INTO TangCiLog  (vehiclesn, createDate, zoneName, zoneState, zoneSn, mile, oil, temp, voltage,orderName, orderSn,  tcName, lng, lat, isValid, tcState)  VALUES   (" & .vehiclesn & ",'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "','" & Replace(.zoneName, "'", "''") & "'," & zonestate & "," & .zoneSn & "," & .mile & "," & .oil & "," & .temp & "," & .voltage & ",'" & Replace(Trim(.OrderName), "'", "''") & "'," & .orderSn & ",'" & Replace(Trim(.tcName), "'", "''") & "'," & .lng & "," & .lat & "," & .isValid & ", " & tcstate & ") "
                Return SqlExecuteNonQuery(sqlCon, mysqlstring)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection for a single Update and returns its result, or -1 on failure.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Update
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every mapped column of the row chosen by t.logSn. A logSn that matches no row
    ''' changes nothing.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Update
        Try
            With t
                ' The implicit conversion to Byte applies the same 0 to 255 range check as CByte
                ' in Insert. tcState gets no such conversion and is written as it stands.
                Dim zonestate As Byte = .zoneState
                ' createDate is reset to the current time on every update, so the stored timestamp
                ' records the last write, not the original event. zoneName is written untrimmed,
                ' while orderName and tcName are trimmed.
                Dim mysqlstring As String = "UPDATE    TangCiLog  SET   vehiclesn =" & .vehiclesn & ", createDate ='" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', zoneName ='" & Replace(.zoneName, "'", "''") & "', zoneState =" & zonestate & ", zoneSn =" & .zoneSn & ", mile =" & .mile & ", oil =" & .oil & ", temp =" & .temp & ", voltage =" & .voltage & ", orderName='" & Replace(Trim(.OrderName), "'", "''") & "', orderSn= " & .orderSn & ",isValid= " & .isValid & " ,tcName= '" & Replace(Trim(.tcName), "'", "''") & "', lng= " & .lng & ", lat= " & .lat & " ,tcState= " & .tcState & " where logSn=" & .logSn
                Return SqlExecuteNonQuery(sqlCon, mysqlstring)
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Update")
        End Try
        Return -1
    End Function
End Class
