' Reads and writes rows of the tempGrouping table as ClassGrouping objects, and also lists the
' vehicles attached to a group. Each operation comes in two overloads. The connection-string
' overload opens a connection inside Using and hands it to the IDbConnection overload, which
' builds SQL text by concatenation and runs it through NetLibrary.ModuleSql. Both layers catch
' every exception, log it as Critical through ClassMyLog, and return -1 for writes or Nothing for
' reads, so callers must check the result rather than catch. Interface members of
' InterfaceSqlCommon mostly forward to the public methods with descriptive names, and every read
' maps rows through GetClassFromReader.
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Data

''' <summary>
''' The class declares no fields, so each call depends only on its arguments and the database. The
''' private Implements members can be reached only through an InterfaceSqlCommon(Of ClassGrouping)
''' reference; code holding the class type sees the public names instead.
''' </summary>
Public Class ClassTempGroupingManager
    Implements InterfaceSqlCommon(Of ClassGrouping)
#Region "基本增删改操作"
#Region "Delete"
    ''' <summary>
    ''' The Using block disposes the connection even when Return exits from inside it. The inner
    ''' overload already logs and swallows its own exceptions and returns -1, so this catch mostly
    ''' sees failures to create or open the connection.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Delete
        Try

            ' Only t.sn selects the row, and the other fields of t are ignored. If t is Nothing,
            ' reading t.sn throws, and the catch logs it and returns -1. If no row has that sn,
            ' the statement runs without error and affects nothing.
            Dim sql As String = "delete from tempGrouping where sn=" & t.sn
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Delete")
        End Try
        Return -1

    End Function
#End Region

#Region "DeleteByflag"
    ''' <summary>
    ''' The log tag here names DeleteBySn, so failures on this path appear in the log under that
    ''' name rather than DeleteByFlag.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Interface entry for callers that already hold an open connection; it adds no logging of its
    ''' own because DeleteBySn logs.
    ''' </summary>
    Private Function DeleteByFlag(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Same statement as Delete but keyed by a bare sn. The caller must pass a connection that is
    ''' already open, because nothing here opens it.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try

            Dim sql As String = "delete from tempGrouping where sn=" & sn
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ DeleteBySn")
        End Try
        Return -1
    End Function
#End Region

#Region "GetClass"
    ''' <summary>
    ''' A result of Nothing means either that no row matched or that an error was logged; the caller
    ''' cannot tell which from the return value.
    ''' </summary>
    Public Function GetClassByGroupIDVehiclesn(ByVal dbStr As String, ByVal groupid As Integer, ByVal vehiclesn As Integer) As ClassGrouping
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByGroupIDVehiclesn(sqlCon, groupid, vehiclesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDVehiclesn")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByGroupIDVehiclesn(ByVal sqlCon As IDbConnection, ByVal groupid As Integer, ByVal vehiclesn As Integer) As ClassGrouping
        Try

            ' Both arguments are Integer, so concatenation yields plain numerals, for example
            ' "GroupID=3 and VehicleSN=17", with no quoting needed.
            Dim sql As String = "SELECT * FROM tempGrouping where GroupID=" & groupid & " and VehicleSN=" & vehiclesn

            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "GetClassByGroupIDVehiclesn")
                ' The Return inside While makes the loop act as an If. Only the first matching row
                ' is mapped and any further rows are ignored. With no rows the loop never runs and
                ' control falls through to Return Nothing. Leaving through Return still disposes
                ' the reader.
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDVehiclesn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByGroupIDTerminalID(ByVal dbStr As String, ByVal groupid As Integer, ByVal tid As String) As ClassGrouping
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByGroupIDTerminalID(sqlCon, groupid, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDTerminalID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Looks up the grouping row indirectly. The terminal id lives on Vehicle, so the join goes
    ''' through VehicleSN and the filter applies to the vehicle's TerminalID.
    ''' </summary>
    Public Function GetClassByGroupIDTerminalID(ByVal sqlCon As IDbConnection, ByVal groupid As Integer, ByVal tid As String) As ClassGrouping
        Try

            ' Trim removes surrounding spaces, so " T01 " matches "T01". Replace doubles each
            ' single quote so the value stays inside the literal; O'Hara becomes O''Hara. A
            ' Nothing tid becomes an empty string under Trim, which matches only an empty
            ' TerminalID.
            Dim sql As String = "SELECT     tempGrouping.*  FROM         tempGrouping INNER JOIN  Vehicle ON tempGrouping.VehicleSN = Vehicle.VehicleSN  " _
                & "where Vehicle.TerminalID='" & Replace(Trim(tid), "'", "''") & "' and tempGrouping.groupid=" & groupid

            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "GetClassByGroupIDTerminalID")
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassGrouping
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Private interface entry that forwards an integer flag to the sn lookup that opens its own
    ''' connection.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, sn As Integer) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Return GetClassBySn(dbStr, sn)
    End Function
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassGrouping
        Try

            Dim sql As String = "SELECT * FROM tempGrouping where sn=" & sn

            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "GetClassBySn")
                While dr.Read
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByFlag(sqlCon As IDbConnection, sn As Integer) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Both string-flag overloads return Nothing for every input without touching the database.
    ''' </summary>
    Function GetClassByFlag(ByVal dbStr As String, flag As String) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Return Nothing
    End Function
    Function GetClassByFlag(ByVal sqlCon As IDbConnection, flag As String) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads only the reader's current row and never advances it, so the caller must already have
    ''' called Read and got True. Columns are looked up by name and converted implicitly to the
    ''' property types. A missing column or a value that cannot be converted, such as DBNull, is
    ''' logged and gives Nothing. The list methods drop that row instead of failing the whole list.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassFromReader
        Try
            Return New ClassGrouping With {.AutoReceive = r("AutoReceive"),
                         .CenterSN = r("CenterSN"),
                         .GroupID = r("GroupID"),
                         .sn = r("sn"),
                         .VehicleSN = r("VehicleSN")}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
#End Region

#Region "Getlist"
    ''' <summary>
    ''' The public string-flag overload opens its own connection and treats the flag as a user name.
    ''' Its log tag names GetListByUserName.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal userName As String) As List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserName(sqlCon, userName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function
    Public Function GetListByUserName(ByVal sqlCon As IDbConnection, ByVal userName As String) As List(Of ClassGrouping)
        Try
            ' Returns every grouping row whose CenterSN equals that of the named user. If several
            ' UserInfo rows share the name, each matching grouping row appears once per such user
            ' because of the INNER JOIN.
            Dim sql As String = "SELECT     tempGrouping.*  FROM         tempGrouping INNER JOIN  UserInfo ON tempGrouping.Centersn = UserInfo.Centersn  " _
                                & "where UserInfo.UserName='" & Replace(Trim(userName), "'", "''") & "'"
            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupingManager_ GetListByUserName")
                ' The list is built only after the reader opens. An empty list therefore means no
                ' matching rows, while Nothing means an exception was logged.
                Dim list As New List(Of ClassGrouping)
                While dr.Read()
                    Dim p As ClassGrouping = GetClassFromReader(dr)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, userName As String) As List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Return GetListByUserName(sqlCon, userName)
    End Function
    Public Function GetListByCentersn(dbStr As String, Centersn As Integer) As List(Of ClassGrouping)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, Centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The private overload with an integer flag interprets it as a CenterSN. The string-flag
    ''' overload above interprets its flag as a user name.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, Centersn As Integer) As List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Return GetListByCentersn(dbStr, Centersn)
    End Function
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal Centersn As Integer) As List(Of ClassGrouping)
        Try
            ' Centersn is an Integer, so it is concatenated unquoted, for example "Centersn=5".
            Dim sql As String = "SELECT * FROM tempGrouping where Centersn=" & Centersn
            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupingManager_ GetListByCentersn")
                Dim list As New List(Of ClassGrouping)
                While dr.Read()
                    Dim p As ClassGrouping = GetClassFromReader(dr)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(sqlCon As IDbConnection, Centersn As Integer) As List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Return GetListByCentersn(sqlCon, Centersn)
    End Function
    Public Function GetListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As List(Of ClassGrouping)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByGroupID(sqlCon, groupID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns every tempGrouping row for the group, in whatever order the database yields, because
    ''' there is no ORDER BY.
    ''' </summary>
    Public Function GetListByGroupID(ByVal sqlCon As IDbConnection, ByVal groupID As Integer) As List(Of ClassGrouping)
        Try
            Dim sql As String = "SELECT * FROM tempGrouping where groupID=" & groupID
            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupingManager_ GetListByGroupID")
                Dim list As New List(Of ClassGrouping)
                While dr.Read()
                    Dim p As ClassGrouping = GetClassFromReader(dr)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByGroupID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The result holds vehicles rather than ClassGrouping rows; errors give Nothing, and a group
    ''' with no members gives an empty list.
    ''' </summary>
    Public Function GetVehicleListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetVehicleListByGroupID(sqlCon, groupID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function
    Public Function GetVehicleListByGroupID(ByVal sqlCon As IDbConnection, ByVal groupID As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Both joins are INNER, so a vehicle appears only if it has a tempGrouping row in this
            ' group, and only if tempGroupinfo holds a row for the same GroupID. Without that
            ' tempGroupinfo row the list is empty even when tempGrouping has members. Each row
            ' carries the columns of both Vehicle and tempGroupinfo.
            Dim sql As String = "SELECT     Vehicle.* ,tempGroupinfo.*  FROM         Vehicle INNER JOIN  tempGrouping ON Vehicle.VehicleSN = tempGrouping.VehicleSN " _
                & "INNER JOIN  tempGroupinfo ON tempGrouping.GroupID = tempGroupinfo.GroupID  where tempGrouping.GroupID = " & groupID
            Using dr As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sql, "ClassTempGroupingManager_ GetVehicleListByGroupID")

                Dim list As New List(Of ClassVehicleInfo)
                While dr.Read()
                    ' Mapping is delegated to ClassVehicleInfoManager with fixed flag arguments.
                    ' Rows it returns as Nothing are skipped rather than ending the loop.
                    Dim p As ClassVehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(dr, True, False)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function
#End Region

#Region "insert"
    ''' <summary>
    ''' Opens a dedicated connection for a single insert; the statement does not return the sn the
    ''' new row receives.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Insert
        Try

            Dim ci As ClassGrouping = t
            ' sn is not in the column list, so its value comes from the table's own definition.
            ' AutoReceive is always written as 1 whatever t.AutoReceive holds. createDate is the
            ' local time formatted as yyyy-MM-dd HH:mm:ss with a 24-hour clock and invariant
            ' culture, so 2:05:09 PM is written as 14:05:09 regardless of the machine's regional
            ' settings.
            Dim sql As String = "INSERT INTO tempGrouping " _
                        & "   (GroupID, VehicleSN, CenterSN, AutoReceive, " _
                        & "createDate) " _
                        & " VALUES " _
                        & "    (" & ci.GroupID & "," & ci.VehicleSN & "," & ci.CenterSN & ",1,'" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "')"
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Insert")
        End Try
        Return -1

    End Function
#End Region

#Region "Update"
    Public Function Update(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same open-then-delegate pattern as Insert; -1 reports a logged exception, otherwise the
    ''' ModuleSql result is passed through.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Update
        Try
            Dim ci As ClassGrouping = t
            ' Overwrites every column of the row whose sn equals t.sn. AutoReceive is reset to 1,
            ' and createDate is set to the current time, so after any update createDate holds the
            ' time of the last update rather than of creation. An sn that matches no row raises no
            ' error.
            Dim sql As String = "UPDATE    tempGrouping  SET " _
                    & " GroupID =" & ci.GroupID & ", " _
                    & "VehicleSN =" & ci.VehicleSN & ", " _
                    & "CenterSN =" & ci.CenterSN & ", " _
                    & "AutoReceive =1, " _
                    & "createDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'" _
                    & " where sn=" & t.sn
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Update")
        End Try
        Return -1
    End Function

#End Region
#End Region
End Class
