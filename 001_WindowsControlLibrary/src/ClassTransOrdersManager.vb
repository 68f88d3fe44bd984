' Reads and writes transport order rows in the transOrders table and a transOrdersTemp staging
' table, and serves the generic SQL interface for ClassTransOrders. Most operations come in pairs:
' the overload taking a connection string opens a connection in a Using block and delegates to the
' overload taking an open IDbConnection. That overload builds SQL text and runs it through
' SqlGetReader or SqlExecuteNonQuery. Rows are mapped by GetClassFromReader, and list readers drop
' rows it fails on. Errors are logged with WriteException and turned into Nothing or -1, except in
' Insert on a connection, which rethrows.
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports CommonDll.ClassMyLog

Public Class ClassTransOrdersManager
    Implements InterfaceSqlCommon(Of ClassTransOrders)

    Function Delete(ByVal dbStr As String, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Delete

    End Function
    Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Delete

    End Function

    Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).DeleteByFlag

    End Function

    Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).DeleteByFlag

    End Function

    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag

    End Function

    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened or the query fails, so callers must
    ''' tell Nothing apart from an empty list meaning the temp table has no rows.
    ''' </summary>
    Public Function GetListFromTemp(dbStr As String) As List(Of ClassTransOrders)
        Try
            ' Using closes the connection when the delegated call returns, whether it succeeds or
            ' throws.
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetListFromTemp(cn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetListFromTemp")
        End Try
        Return Nothing
    End Function

    Public Function GetListFromTemp(sqlCon As IDbConnection) As List(Of ClassTransOrders)
        Try
            Dim sqlStr As String = "select * from transOrdersTemp"
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetListFromTemp")
                Dim list As New List(Of ClassTransOrders)
                While reader.Read
                    Dim t As ClassTransOrders = Me.GetClassFromReader(reader)
                    If Not t Is Nothing Then
                        ' The temp table carries an oprState column that GetClassFromReader does
                        ' not map, so it is copied here; the Object value is converted implicitly
                        ' to the enum.
                        t.oprState = reader.Item("oprState")
                        list.Add(t)
                    End If
                End While
                ' Returned inside the Using block; the reader is disposed before the caller
                ' receives the list.
                Return list
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetListFromTemp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Empties transOrdersTemp and returns the count SqlExecuteNonQuery reports, or -1 after
    ''' logging any exception.
    ''' </summary>
    Public Function TruncateTmp(ByVal sqlCon As IDbConnection) As Integer

        Try
            Dim sqlStr As String = "truncate table transOrdersTemp"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "TruncateTmp")
        End Try
        Return -1
    End Function

    Public Function TruncateTmp(ByVal dbStr As String) As Integer

        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return TruncateTmp(cn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "TruncateTmp")
        End Try
        Return -1
    End Function
    Public Function GetClassByOrderNo(ByVal dbStr As String, ByVal orderNo As String) As ClassTransOrders
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetClassByOrderNo(cn, orderNo)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByOrderNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Private, yet reachable through the interface: a GetClassByFlag call with a string flag is
    ''' treated as an order number lookup.
    ''' </summary>
    Private Function GetClassByFlag(ByVal dbStr As String, ByVal orderNo As String) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return GetClassByOrderNo(dbStr, orderNo)
    End Function

    Public Function GetClassByOrderNo(ByVal sqlCon As IDbConnection, ByVal orderNo As String) As ClassTransOrders

        Try
            ' The order number is trimmed and each single quote doubled before being placed in the
            ' literal, so "  A'1 " becomes 'A''1'.
            Dim sqlStr As String = "select * from transOrders where orderNo='" & Replace(Trim(orderNo), "'", "''") & "'"
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetClassByOrderNo")
                ' The loop returns on its first row, so the result is the first matching order, or
                ' Nothing when none matches; the Using block still disposes the reader on that
                ' early return.
                While reader.Read
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetClassByOrderNo")
        End Try

        Return Nothing
    End Function

    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal orderNo As String) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag
        Return GetClassByOrderNo(sqlCon, orderNo)
    End Function
    ''' <summary>
    ''' Opens its own connection and returns Nothing if that fails or no order exists for the
    ''' vehicle.
    ''' </summary>
    Public Function GetLastTransOrdersByVehicleno(ByVal dbStr As String, ByVal vehicleNo As String) As ClassTransOrders
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetLastTransOrdersByVehicleno(cn, vehicleNo)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetLastTransOrdersByVehicleno")
        End Try
        Return Nothing
    End Function


    Public Function GetLastTransOrdersByVehicleno(ByVal sqlCon As IDbConnection, ByVal vehicleNo As String) As ClassTransOrders

        Try
            ' top 1 with order by createDate desc picks the vehicle's newest order; with no match
            ' the loop never runs and Nothing is returned.
            Dim sqlStr As String = "select top 1 * from transOrders where vehicleNo='" & Replace(Trim(vehicleNo), "'", "''") & "' order by createDate desc"
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetLastTransOrdersByVehicleno")
                While reader.Read
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetLastTransOrdersByVehicleno")
        End Try

        Return Nothing
    End Function
    Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassByFlag

    End Function

    ''' <summary>
    ''' Maps columns by name, leaving oprState at its default. Any missing column or failed
    ''' conversion is logged and yields Nothing, which the list readers skip instead of adding.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTransOrders Implements InterfaceSqlCommon(Of ClassTransOrders).GetClassFromReader
        Try
            Dim t As New ClassTransOrders
            t.createDate = r.Item("createDate")
            t.departAddr = r.Item("departAddr")
            t.destAddr = r.Item("destAddr")
            t.orderNo = r.Item("orderNo")
            t.sn = r.Item("sn")
            t.vehicleNo = r.Item("vehicleNo")
            Return t
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassTransOrders)
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetListByVsn(cn, vsn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Private interface implementation that treats an integer flag as a vehicle serial number.
    ''' </summary>
    Private Function GetListByFlag(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag
        Return GetListByVsn(dbStr, vsn)
    End Function

    Public Function GetListByVsn(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As List(Of ClassTransOrders)

        Try
            ' vsn is an Integer, so it is concatenated without quoting; the join on vehicle number
            ' returns every order of the vehicle whose VehicleSN equals vsn.
            Dim sqlStr As String = "SELECT     transOrders.*  FROM         transOrders INNER JOIN  Vehicle ON transOrders.vehicleNo = Vehicle.VehicleNO  where Vehicle.VehicleSN=" & vsn
            Dim list As New List(Of ClassTransOrders)
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "")
                While reader.Read
                    Dim t As ClassTransOrders = Me.GetClassFromReader(reader)
                    If Not t Is Nothing Then
                        list.Add(t)
                    End If
                End While
            End Using
            ' An empty list means no orders matched; Nothing is returned only after an exception.
            Return list
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetListByVsn")
        End Try
        Return Nothing
    End Function


    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal vsn As Integer) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag
        Return GetListByVsn(sqlCon, vsn)
    End Function

    Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag

    End Function

    Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassTransOrders) Implements InterfaceSqlCommon(Of ClassTransOrders).GetListByFlag

    End Function

    ''' <summary>
    ''' Exceptions rethrown by the connection overload are caught and logged again here, so this
    ''' overload returns -1 instead of throwing.
    ''' </summary>
    Function Insert(ByVal dbStr As String, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Insert
        Try
            Using cn As IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ Insert")
        End Try
        Return -1
    End Function


    Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Insert
        Try
            With t
                ' sn and t.createDate are not written: the row gets the current local time
                ' formatted with the invariant culture, so the date literal does not vary with the
                ' thread's culture settings. Text fields are trimmed and have single quotes
                ' doubled.
                Dim sqlStr As String = _
               "INSERT INTO transOrders  " & _
            "(vehicleNo, departAddr, destAddr, orderNo, createDate)  " & _
            " VALUES     " & _
            "('" & Replace(Trim(.vehicleNo), "'", "''") & "'," & _
               "'" & Replace(Trim(.departAddr), "'", "''") & "'," & _
               "'" & Replace(Trim(.destAddr), "'", "''") & "'," & _
               "'" & Replace(Trim(.orderNo), "'", "''") & "'," & _
           "'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "')"
                ' Returns the affected row count reported by SqlExecuteNonQuery.
                Return SqlExecuteNonQuery(sqlCon, sqlStr)

            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTransOrdersManager_ Insert")
            ' Unlike the other methods, failures propagate to the caller after logging.
            Throw ex
        End Try
    End Function

    Function Update(ByVal dbStr As String, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Update

    End Function


    Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTransOrders) As Integer Implements InterfaceSqlCommon(Of ClassTransOrders).Update

    End Function
End Class
