' Keeps the vehicleDenied table's rows as ClassVehicleDenied objects and can hold an in-memory
' copy keyed by vehicle number, which IsDenied uses to decide whether a vehicle's ban is in force
' right now. Each database operation has two overloads: the one taking a connection string opens a
' connection, disposes it afterwards and delegates to the one taking an already-open
' IDbConnection. Rows become objects only through GetClassFromReader. Every failure is logged and
' turned into -1 or Nothing rather than thrown. The cache is filled once in the constructor, and
' Insert, Update and Delete write to the database only.
Imports NetLibrary.ModuleSql
Imports System.Data.SqlClient
Imports System.Globalization
Imports CommonDll

Public Class ClassVehicleDeniedManager
    Implements InterfaceSqlCommon(Of WindowsControlLibrary.ClassVehicleDenied)
    ''' <summary>
    ''' Set only when the cache is enabled; no other member shown reads it.
    ''' </summary>
    Dim _dbStr As String = ""
    ''' <summary>
    ''' The initializer gives the field a helper even when caching is off, so IsDenied can call it
    ''' without a null check.
    ''' </summary>
    Dim deniedHash As New ClassHashtableHelper(Of ClassVehicleDenied)()

    Public Sub New(isEnableCache As Boolean, dbStr As String)
        If isEnableCache = True Then
            _dbStr = dbStr
            deniedHash = New ClassHashtableHelper(Of ClassVehicleDenied)()
            ' An empty pattern builds "like '%%'", which loads every row with a non-null
            ' vehicleNo. If the load fails it returns Nothing and the cache stays empty.
            Dim ddict = GetListByVehicleNoLike(_dbStr, "")
            If ddict IsNot Nothing Then
                For Each aClass As ClassVehicleDenied In ddict
                    deniedHash.Add(aClass.vehicleNo, aClass, 0)
                Next

            End If
        End If
    End Sub
    ''' <summary>
    ''' Answers from the cache only, never the database. The ban window is inclusive at both ends:
    ''' with beginDate 08:00 and endDate 18:00 on the same day, 12:00 or exactly 18:00 gives True,
    ''' while 07:59 or 18:01 gives False.
    ''' </summary>
    Public Function IsDenied(vehicleNo As String) As Boolean
        Dim b1 = deniedHash.GetValue(vehicleNo)
        If b1 IsNot Nothing Then
            If Now > b1.endDate Then
                Return False
            ElseIf Now < b1.beginDate Then
                Return False
            Else
                Return True
            End If
        Else
            ' No cached entry means not denied, including when the cache was never enabled.
            Return False
        End If

    End Function
    Public Function Delete(dbStr As String, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Delete
        Try
            ' The connection is opened here and disposed when the Using block ends, even when the
            ' inner call returns early.
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Expects sqlCon to be open already, since it is not opened here. Only t.sn is used to pick
    ''' the row. The result is whatever SqlExecuteNonQuery returns, or -1 after a logged exception.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Delete
        Try
            Dim aClass = t
            Dim sqlStr As String = String.Format("delete from  vehicleDenied  where sn={0} ",
                                            aClass.sn)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)


        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Interface entry point for deleting by key; sn goes straight to DeleteBySn, so the log tag
    ''' names DeleteBySn.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer
        Try
            ' sn is an Integer, so formatting it into the SQL text can only produce digits and a
            ' sign.
            Dim sqlStr As String = String.Format("delete from  vehicleDenied  where sn={0} ",
                                            sn)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)


        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Private Function InterfaceSqlCommon_DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function

    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassVehicleDenied Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Expects an open connection. It returns the first matching row, or Nothing when no row
    ''' matches, the query fails, or GetClassFromReader cannot convert the row.
    ''' </summary>
    Public Function GetClassBySn(sqlCon As IDbConnection, sn As Integer) As ClassVehicleDenied
        Try
            Dim sqlStr As String = String.Format("select * from  vehicleDenied  where sn={0}",
                                            sn)

            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassVehicleDeniedManager_ GetClassBySn")
                ' The Return inside the loop leaves after the first row; the Using still disposes
                ' the reader.
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassVehicleDenied Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function

    Public Function GetClassByVehicleNo(dbStr As String, vehicleNo As String) As ClassVehicleDenied
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByVehicleNo(sqlCon, vehicleNo)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetClassByVehicleNo")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(dbStr As String, vehicleNo As String) As ClassVehicleDenied Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetClassByFlag
        Return GetClassByVehicleNo(dbStr, vehicleNo)
    End Function
    Public Function GetClassByVehicleNo(sqlCon As IDbConnection, vehicleNo As String) As ClassVehicleDenied
        Try
            ' Trims the number and doubles single quotes so it can sit inside the quoted literal.
            ' The match is exact and only the first row is returned.
            Dim sqlStr As String = String.Format("select * from  vehicleDenied  where vehicleNo='{0}' ",
                                                Replace(Trim(vehicleNo), "'", "''"))

            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassVehicleDeniedManager_ GetClassByVehicleNo")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetClassByVehicleNo")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlCon As IDbConnection, vehicleNo As String) As ClassVehicleDenied Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetClassByFlag
        Return GetClassByVehicleNo(sqlCon, vehicleNo)
    End Function

    ''' <summary>
    ''' Reads columns by name, so column order in "select *" does not matter. A DBNull in any of
    ''' these columns makes CDate or CStr throw; the exception is logged and Nothing is returned
    ''' instead of a partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassVehicleDenied Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetClassFromReader
        Try
            Dim aClass As New ClassVehicleDenied

            aClass.beginDate = CDate(r("beginDate"))
            aClass.createDate = CDate(r("createDate"))
            aClass.denyReason = CStr(r("denyReason"))
            aClass.endDate = CDate(r("endDate"))
            aClass.oprUser = CStr(r("oprUser"))
            aClass.sn = CInt(r("sn"))
            aClass.vehicleNo = CStr(r("vehicleNo"))

            Return aClass
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassVehicleDenied) Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassVehicleDenied)
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, flag As Integer) As List(Of ClassVehicleDenied) Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function

    Public Function GetListByVehicleNoLike(dbStr As String, vehicleNo As String) As List(Of ClassVehicleDenied)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVehicleNoLike(sqlCon, vehicleNo)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetListByVehicleNoLike")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(dbStr As String, vehicleNo As String) As List(Of ClassVehicleDenied) Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetListByFlag
        Return GetListByVehicleNoLike(dbStr, vehicleNo)
    End Function
    ''' <summary>
    ''' Same escaping as GetClassByVehicleNo, but the value is wrapped in % so it matches anywhere:
    ''' "12" finds "A1234" and "X812". An empty string matches every non-null vehicleNo.
    ''' </summary>
    Public Function GetListByVehicleNoLike(sqlCon As IDbConnection, vehicleNo As String) As List(Of ClassVehicleDenied)
        Try
            Dim sqlStr As String = String.Format("select * from  vehicleDenied  where vehicleNo like '%{0}%' ",
                                                Replace(Trim(vehicleNo), "'", "''"))

            Dim retList As New List(Of ClassVehicleDenied)

            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassVehicleDeniedManager_ GetListByVehicleNoLike")
                While r.Read()
                    Dim bClass = GetClassFromReader(r)
                    ' Rows that GetClassFromReader could not convert are skipped, so the list can
                    ' be shorter than the result set.
                    If bClass IsNot Nothing Then
                        retList.Add(bClass)
                    End If
                End While
            End Using

            ' A query that matches nothing returns an empty list; only an exception leads to
            ' Nothing.
            Return retList
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ GetListByVehicleNoLike")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(sqlCon As IDbConnection, vehicleNo As String) As List(Of ClassVehicleDenied) Implements InterfaceSqlCommon(Of ClassVehicleDenied).GetListByFlag
        Return GetListByVehicleNoLike(sqlCon, vehicleNo)
    End Function

    Public Function Insert(dbStr As String, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Insert
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(sqlCon As IDbConnection, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Insert
        Try
            Dim aClass = t
            ' sn and t.createDate are not written; createDate is set to Now. Dates are formatted
            ' as ISO 8601 text in the invariant culture, and oprUser is not trimmed.
            Dim sqlStr As String = String.Format(CultureInfo.InvariantCulture, "INSERT INTO vehicleDenied  (vehicleNo, beginDate, endDate, denyReason, oprUser, createDate)  " &
                                            " VALUES ('{0}','{1:yyyy-MM-ddTHH:mm:ss}','{2:yyyy-MM-ddTHH:mm:ss}','{3}','{4}','{5:yyyy-MM-ddTHH:mm:ss}')",
                                            Replace(Trim(aClass.vehicleNo), "'", "''"), aClass.beginDate, aClass.endDate, Replace(Trim(aClass.denyReason), "'", "''"), Replace(aClass.oprUser, "'", "''"), Now)

            ' Returns the affected row count from SqlExecuteNonQuery; the new row's sn is not read
            ' back into t.
            Return SqlExecuteNonQuery(sqlCon, sqlStr)


        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Update(dbStr As String, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(sqlCon As IDbConnection, t As ClassVehicleDenied) As Integer Implements InterfaceSqlCommon(Of ClassVehicleDenied).Update
        Try
            Dim aClass = t
            ' Rows are matched by sn, and vehicleNo is never changed. createDate is overwritten
            ' with the current time, not t.createDate. Invariant-culture formatting writes a 2:05
            ' PM time as T14:05:00 after the date, whatever the machine's locale.
            Dim sqlStr As String = String.Format(CultureInfo.InvariantCulture, "UPDATE vehicleDenied  SET beginDate ='{0:yyyy-MM-ddTHH:mm:ss}', endDate ='{1:yyyy-MM-ddTHH:mm:ss}', denyReason ='{2}', oprUser ='{3}', createDate ='{4:yyyy-MM-ddTHH:mm:ss}' where sn={5}",
                                            aClass.beginDate, aClass.endDate, Replace(Trim(aClass.denyReason), "'", "''"), Replace(aClass.oprUser, "'", "''"), Now, aClass.sn)

            Return SqlExecuteNonQuery(sqlCon, sqlStr)


        Catch ex As System.Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVehicleDeniedManager_ Update")
        End Try
        Return -1
    End Function


End Class


''' <summary>
''' A plain data holder for one vehicleDenied row. Each Date property defaults to the moment of
''' construction, so an untouched instance has a zero-length ban window starting now.
''' </summary>
Public Class ClassVehicleDenied
    Public Property createDate As Date = Now
    Public Property oprUser As String = ""
    Public Property denyReason As String = ""
    Public Property endDate As Date = Now
    Public Property beginDate As Date = Now
    Public Property vehicleNo As String = ""
    ''' <summary>
    ''' Starts at -1. Insert never sends sn, so a new instance can be inserted without setting it.
    ''' Update and Delete match rows by this value.
    ''' </summary>
    Public Property sn As Integer = -1
End Class
