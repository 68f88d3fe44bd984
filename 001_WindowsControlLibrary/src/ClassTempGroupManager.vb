' Reads and writes temporary group records in the tempGroupinfo table, with lookups that go
' through the tempGrouping link table to centers and to vehicles. Most operations come as a pair.
' One overload takes a connection string, opens its own connection, calls the overload that takes
' an open IDbConnection, and disposes the connection when that call returns. The connection
' overloads build SQL text or a SqlCommand, run it, and map each row to a ClassGroup through
' GetClassFromReader or to a vehicle through ClassVehicleInfoManager. Failures are logged as
' critical and come back as -1 for writes and Nothing for reads, so callers must check those
' values instead of catching exceptions.
Imports NetLibrary
Imports System.Data
Imports CommonDll.ClassMyLog
Public Class ClassTempGroupManager
    Implements InterfaceSqlCommon(Of ClassGroup)

    ''' <summary>
    ''' The connection is opened for this one call, and the Using block closes it even when the
    ''' inner Delete returns early. The inner overload catches its own errors, so this Catch mainly
    ''' sees failures from creating or opening the connection.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Delete
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Delete(sqlcon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the tempGroupinfo rows whose groupID equals t.groupID and returns whatever
    ''' ModuleSql.SqlExecuteNonQuery reports. A null t throws when groupID is read, and that is
    ''' logged and yields -1.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Delete
        Try
            Dim orderby As String
            orderby = "delete from tempGroupinfo where groupID="
            ' The integer is appended to the statement text, so for groupID 42 the statement ends
            ' in "where groupID=42".
            orderby = orderby & t.groupID
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, orderby)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Meets the interface's DeleteByFlag with a numeric group id and forwards to DeleteByGroupID,
    ''' which runs the same delete statement as Delete but needs no ClassGroup instance.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal GroupID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGroup).DeleteByFlag
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return DeleteByGroupID(sqlcon, GroupID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ DeleteByGroupID")
        End Try
        Return -1
    End Function

    Public Function DeleteByGroupID(ByVal sqlCon As IDbConnection, ByVal GroupID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGroup).DeleteByFlag
        Try
            Dim orderby As String
            orderby = "delete from tempGroupinfo where groupID=" & GroupID
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, orderby)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ DeleteByGroupID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row matches and when the lookup fails, so the two cases look
    ''' the same to the caller.
    ''' </summary>
    Public Function GetClassByGroupId(ByVal dbStr As String, ByVal groupID As Integer) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetClassByGroupId(sqlcon, groupID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassByGroupId")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByGroupId(ByVal sqlCon As IDbConnection, ByVal groupID As Integer) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Try
            Dim orderby As String
            orderby = "select * from tempGroupinfo where groupID=" & groupID
            Using r = ModuleSql.SqlGetReader(sqlCon, orderby, "ClassTempGroupManager_ GetClassByGroupId")
                ' Returning inside the loop stops at the first row, so if several rows shared a
                ' groupID only the first one read is mapped. The Using still disposes the reader
                ' on that early return, and with no rows the loop is skipped and Nothing is
                ' returned.
                Do While r.Read
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassByGroupId")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current reader row to a new ClassGroup by column name. Each assignment converts the
    ''' reader's Object value implicitly, so a missing column or a value that cannot convert to the
    ''' property's type throws. The error is logged and Nothing is returned, which the list methods
    ''' treat as a row to skip.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassFromReader

        Try
            Dim gp As New ClassGroup
            gp.belongto = r.Item("belongto")
            gp.Centersn = r.Item("Centersn")
            gp.CreateDate = r.Item("CreateDate")
            gp.GroupAddress = r.Item("GroupAddress")
            gp.groupID = r.Item("groupID")
            gp.GroupManager = r.Item("GroupManager")
            gp.GroupName = r.Item("GroupName")
            gp.GroupPhone = r.Item("GroupPhone")
            gp.IsShare = r.Item("IsShare")
            Return gp
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(ByVal dbStr As String, ByVal Centersn As Integer) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByCentersn(sqlcon, Centersn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal Centersn As Integer) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Try
            ' Selects the groups linked to the center through tempGrouping rows. DISTINCT
            ' collapses the repeats the join would produce: for example, three link rows for group
            ' 5 at that center yield one ClassGroup.
            Dim sql As String = "SELECT distinct    tempGroupinfo.* " & _
 " FROM tempGroupinfo INNER JOIN " & _
                      " tempGrouping ON tempGroupinfo.groupID = tempGrouping.groupID " & _
 " where tempGrouping.Centersn = " & Centersn

            Dim lst As New List(Of ClassGroup)
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupManager_ GetListByCentersn")
                Do While r.Read
                    Dim g As ClassGroup = GetClassFromReader(r)
                    ' A row that fails to map comes back as Nothing and is left out, so one bad
                    ' row does not abort the whole list.
                    If g IsNot Nothing Then
                        lst.Add(g)
                    End If
                Loop
            End Using
            ' An empty list means no matching groups, while Nothing means the query failed, so
            ' callers can tell the two apart.
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTid(ByVal dbStr As String, ByVal tid As String) As List(Of ClassGroup)
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetListByTid(sqlcon, tid)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This pair is not part of InterfaceSqlCommon. It finds groups through the terminal id of
    ''' their vehicles instead of through a center.
    ''' </summary>
    Public Function GetListByTid(ByVal sqlCon As IDbConnection, ByVal tid As String) As List(Of ClassGroup)
        Try
            ' Follows tempGrouping on to Vehicle and keeps the groups that have a vehicle with the
            ' given TerminalID. DISTINCT returns a group once even when several of its vehicles
            ' match.
            Dim sql As String = "SELECT distinct    tempGroupinfo.* " & _
 " FROM tempGroupinfo INNER JOIN " & _
                      " tempGrouping ON tempGroupinfo.groupID = tempGrouping.groupID " & _
" INNER JOIN " & _
                      "  Vehicle ON tempGrouping.VehicleSN = Vehicle.VehicleSN " & _
 " where Vehicle.TerminalID=@tid"

            Dim lst As New List(Of ClassGroup)
            Using cm As New SqlClient.SqlCommand
                ' The command is a SqlCommand, so assigning sqlCon to its Connection succeeds only
                ' when the IDbConnection is a SqlConnection. A connection from any other provider
                ' fails that conversion, and the method then logs the error and returns Nothing.
                cm.Connection = sqlCon
                cm.CommandType = CommandType.Text
                cm.CommandText = sql
                ' The terminal id travels as the @tid parameter rather than being joined into the
                ' text, so quotes or other characters in tid cannot alter the statement.
                AddIdbSQLParameter("@tid", tid, cm)
                Using r = cm.ExecuteReader()
                    Do While r.Read
                        Dim g As ClassGroup = GetClassFromReader(r)
                        If g IsNot Nothing Then
                            lst.Add(g)
                        End If
                    Loop
                End Using
            End Using
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return GetVehicleListByGroupID(sqlcon, groupID)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByGroupID(ByVal sqlCon As IDbConnection, ByVal groupID As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Each result row carries both the Vehicle and the tempGroupinfo columns for a vehicle
            ' linked to the group. A group with no linked vehicles gives an empty list.
            Dim sql As String = "SELECT     Vehicle.*,tempGroupinfo.* " & _
                               " FROM         tempGrouping INNER JOIN " & _
                                                             " Vehicle ON tempGrouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                                                               " tempGroupinfo ON tempGrouping.GroupID = tempGroupinfo.GroupID " & _
                               " WHERE tempGrouping.GroupID = " & groupID

            Dim lst As New List(Of ClassVehicleInfo)
            Using r = ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupManager_ GetVehicleListByGroupID")
                Do While r.Read
                    ' The row is read by ClassVehicleInfoManager with the flags True and False.
                    ' Rows it cannot map come back as Nothing and are skipped below.
                    Dim v As ClassVehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, True, False)
                    If v IsNot Nothing Then
                        lst.Add(v)
                    End If
                Loop
            End Using
            Return lst
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByCentersnGroupName(ByVal dbStr As String, ByVal groupName As String, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassGroup)
        Return Nothing
    End Function

    Public Function GetListByCentersnGroupName(ByVal sqlCon As System.Data.IDbConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassGroup)
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Insert

        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Insert(sqlcon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts through the tempGroupinfoInsert stored procedure rather than SQL text. groupID is
    ''' not sent; only the other eight fields that GetClassFromReader reads are passed.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Insert
        Try
            ' As in GetListByTid, this SqlCommand needs sqlCon to be a SqlConnection.
            Using cm As New SqlClient.SqlCommand
                cm.Connection = sqlCon
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "tempGroupinfoInsert"
                With cm
                    AddIdbSQLParameter("@CenterSN", t.Centersn, cm)
                    AddIdbSQLParameter("@GroupName", t.GroupName, cm)
                    AddIdbSQLParameter("@GroupManager", t.GroupManager, cm)
                    AddIdbSQLParameter("@GroupAddress", t.GroupAddress, cm)
                    AddIdbSQLParameter("@GroupPhone", t.GroupPhone, cm)
                    AddIdbSQLParameter("@belongto", t.belongto, cm)
                    AddIdbSQLParameter("@isShare", t.IsShare, cm)
                    AddIdbSQLParameter("@createDate", t.CreateDate, cm)

                    ' @rowCOunt is a ReturnValue parameter, so it receives the stored procedure's
                    ' RETURN value rather than the count from ExecuteNonQuery. It is filled only
                    ' after execution, which is why it is read after .ExecuteNonQuery.
                    .Parameters.Add("@rowCOunt", SqlDbType.Int)
                    .Parameters("@rowCOunt").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()
                    Return .Parameters("@rowCOunt").Value
                End With
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Update

        Try
            Using sqlcon = ModuleSql.GetIDbConntion(dbStr)
                sqlcon.Open()
                Return Update(sqlcon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites the eight data columns of the row with t.groupID and returns the affected-row
    ''' count from ExecuteNonQuery. A result of 0 means no row had that id, and -1 means an error
    ''' was logged.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Update
        Try

            With t
                Dim orderby As String
                ' Every value is passed as a parameter, and the column list matches the eight
                ' parameters added below. A column added here needs a matching AddIdbSQLParameter
                ' call, or the command fails for an undeclared variable.
                orderby = "UPDATE " & _
                                   "   tempGroupinfo " & _
                               " SET CenterSN =@CenterSN, " & _
                               "GroupName =@GroupName, " & _
                               "GroupManager =@GroupManager, " & _
                               "GroupAddress =@GroupAddress, " & _
                               "GroupPhone =@GroupPhone, " & _
                               "belongto =@belongto, " & _
                               "isShare =@isShare, " & _
                               "createDate =@createDate" & _
                               " where groupID=@groupID"
                ' This command also requires sqlCon to be a SqlConnection, for the same reason as
                ' in GetListByTid.
                Using cm As New SqlClient.SqlCommand
                    cm.Connection = sqlCon
                    cm.CommandType = CommandType.Text
                    cm.CommandText = orderby
                    AddIdbSQLParameter("@CenterSN", .Centersn, cm)
                    ' The text fields are trimmed before they are stored, so " North " is saved as
                    ' "North", while Insert passes the same fields untrimmed.
                    AddIdbSQLParameter("@GroupName", Trim(.GroupName), cm)
                    AddIdbSQLParameter("@GroupManager", Trim(.GroupManager), cm)
                    AddIdbSQLParameter("@GroupAddress", Trim(.GroupAddress), cm)
                    AddIdbSQLParameter("@GroupPhone", Trim(.GroupPhone), cm)
                    AddIdbSQLParameter("@belongto", .belongto, cm)
                    AddIdbSQLParameter("@isShare", .IsShare, cm)
                    ' createDate is set to the current time at each update instead of to
                    ' t.CreateDate, so after Update the stored date no longer matches the value on
                    ' the object.
                    AddIdbSQLParameter("@createDate", Now, cm)
                    AddIdbSQLParameter("@groupID", .groupID, cm)
                    Return cm.ExecuteNonQuery()
                End Using

            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Update")
        End Try
        Return -1
    End Function
End Class
