' Loads and edits rows of the toiletsNearBy table, each pairing a current terminal ID with a
' nearby one, and keeps an in-memory map from each current ID to its distinct nearby IDs. Each
' database operation has two overloads: one opens and disposes its own connection from a
' connection string, then delegates to the overload taking an open IDbConnection, which builds and
' runs the SQL. Init fills the map from GetList and starts an hourly timer that calls Init again
' with the stored connection string. Failures are logged and returned as -1 or Nothing instead of
' being thrown.
Imports CommonDll

Namespace Toilet
Public Class ClassToiletsNearByManager
    Implements InterfaceSqlCommon(Of ClassToiletsNearBy)
    ''' <summary>
    ''' Maps a current terminal ID to the list of its distinct nearby IDs. Init never edits this
    ''' table in place; it builds a new one and swaps the reference, so readers see either the old
    ''' map or the complete new one.
    ''' </summary>
    Private currentTidHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' The interval is in milliseconds, so 3600000 is one hour. WithEvents lets the Handles clause
    ''' below attach the Elapsed handler, which System.Timers.Timer raises on a thread-pool thread.
    ''' </summary>
    Private WithEvents syncTimer As New System.Timers.Timer(3600000)
    ''' <summary>
    ''' Connection string remembered by Init(dbStr) so the hourly reload reaches the same database;
    ''' it keeps its initial value if only Init(IDbConnection) is ever called.
    ''' </summary>
    Private _dbStr As String = ""
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Returns the cached nearby IDs without touching the database. Hashtable returns Nothing for
    ''' an unknown key, so a terminal with no pairs gives Nothing rather than an empty list, and
    ''' callers must check for it.
    ''' </summary>
    Public Function IsContainsCurrentTid(ByVal tid As String) As List(Of String)
        Return currentTidHash.Item(tid)
    End Function

    ''' <summary>
    ''' Hourly reload on the timer thread; the catch keeps an exception from escaping a thread-pool
    ''' callback.
    ''' </summary>
    Private Sub syncTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        Try
            Me.Init(_dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ syncTimer_Elapsed")
        End Try
    End Sub

    ''' <summary>
    ''' The string is stored before the connection opens. If Open throws, Init(IDbConnection) never
    ''' runs, so the timer is not started by this call.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)
        Try
            _dbStr = dbStr
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Init(dbCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Init")
        End Try
    End Sub
    Public Sub Init(ByVal sqlCon As IDbConnection)
        Try
            ' Started before the query, so a failed load still leaves the hourly retry scheduled.
            ' Starting an already running timer leaves it running.
            Me.syncTimer.Start()
            Dim tnbl = GetList(sqlCon)
            ' GetList gives Nothing only on error, and returning here keeps the previous map. An
            ' empty result still gets through and produces an empty map.
            If tnbl Is Nothing Then Return
            Dim newHash = Hashtable.Synchronized(New Hashtable())


            ' Groups pairs by current ID. Example: rows (A,B), (A,C), (A,B), (D,A) give keys A and
            ' D, with A mapped to [B, C] because the repeated B is removed by Distinct, and D
            ' mapped to [A].
            Dim ctl = (From tnb In tnbl Select tnb.currentTid).Distinct.ToList
            For Each tid In ctl
                Dim nearby = (From tnb In tnbl Where tnb.currentTid = tid)
                Dim ntl = (From tnb In nearby Select tnb.nearByTid).Distinct.ToList
                ' Add cannot meet a duplicate key here because ctl was made distinct.
                newHash.Add(tid, ntl)
            Next
            ' A single reference assignment publishes the finished map to IsContainsCurrentTid.
            currentTidHash = newHash
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Init")
        End Try
    End Sub

    ''' <summary>
    ''' Returns whatever the connection overload returns, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Delete
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return Delete(dbCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Delete")
        End Try
        Return -1
    End Function


    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Delete
        Try
            ' sn is an Integer, so it is formatted as a bare number in the statement.
            Dim sqlText As String = String.Format("delete from toiletsNearBy where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Delete")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The interface's DeleteByFlag is served by deleting on the row key sn. It runs the same
    ''' statement as Delete but takes the key directly instead of a whole object.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).DeleteByFlag
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return DeleteBySn(dbCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ DeleteBySn")
        End Try
        Return -1
    End Function


    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try
            Dim sqlText As String = String.Format("delete from toiletsNearBy where sn={0}", sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlText)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Private yet declared with Implements, so it is reachable only through an InterfaceSqlCommon
    ''' reference, where it forwards to the public DeleteBySn.
    ''' </summary>
    Private Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function


    ''' <summary>
    ''' Interface entry point for fetching one row by sn; gives Nothing when the connection fails or
    ''' no row matches.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassToiletsNearBy Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetClassByFlag
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return GetClassBySn(dbCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassToiletsNearBy
        Return Nothing
    End Function
    Private Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassToiletsNearBy Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetClassByFlag
        Return GetClassByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassToiletsNearBy
        Try
            ' Vehicle is joined twice, once under the alias Vehicle_1 for the current terminal, to
            ' supply currentName and nearbyName. Because both are inner joins, a row whose
            ' terminal IDs lack a Vehicle match is not returned and this lookup yields Nothing.
            Dim sqlText As String = String.Format("SELECT     toiletsNearBy.*, Vehicle_1.VehicleNO AS currentName, Vehicle.VehicleNO AS nearbyName " & _
                              " FROM         toiletsNearBy INNER JOIN " & _
                              " Vehicle AS Vehicle_1 ON toiletsNearBy.currentTid = Vehicle_1.TerminalID INNER JOIN " & _
                              " Vehicle ON toiletsNearBy.nearByTid = Vehicle.TerminalID where toiletsNearBy.sn={0}", sn)
            Using sdr = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlText, "ClassToiletsNearByManager_ GetClassBySn")
                ' Returns on the first row read; if there are none the loop ends and Nothing is
                ' returned. Using disposes the reader even on the early Return.
                While sdr.Read
                    Return GetClassFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassToiletsNearBy Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal sn As String) As ClassToiletsNearBy
        Return Nothing
    End Function
    Private Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As String) As ClassToiletsNearBy Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetClassByFlag
        Return GetClassByFlagNotUse(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Expects every column listed here, including the currentName and nearbyName aliases produced
    ''' by the joins. A missing column or a value that cannot be converted to its property throws,
    ''' is logged, and gives Nothing, which the list methods then skip.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassToiletsNearBy Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetClassFromReader
        Try
            Dim tnb = New ClassToiletsNearBy With { _
           .currentTid = r("currentTid"), _
           .ext1 = r("ext1"), _
           .ext2 = r("ext2"), _
           .memo = r("memo"), _
           .nearByTid = r("nearByTid"), _
           .position = r("position"), _
           .sn = r("sn"), .centersn = r("centersn"), .createDate = r("createDate"), .currentName = r("currentName"), .nearbyName = r("nearbyName")}
            Return tnb
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetClassFromReader")
        End Try
        Return Nothing

    End Function
    Public Function GetClassByCurrentTidNearbyTid(ByVal dbStr As String, ByVal currentTid As String, ByVal nearbyTid As String) As ClassToiletsNearBy
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return GetClassByCurrentTidNearbyTid(dbCon, currentTid, nearbyTid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetClassByCurrentTidNearbyTid")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByCurrentTidNearbyTid(ByVal sqlCon As IDbConnection, ByVal currentTid As String, ByVal nearbyTid As String) As ClassToiletsNearBy
        Try
            ' Each ID is trimmed and each single quote doubled before it goes inside the quoted
            ' literal. For example, O'Neil becomes 'O''Neil' in the WHERE clause. Only the first
            ' matching pair is returned.
            Dim sqlText As String = String.Format("SELECT     toiletsNearBy.*, Vehicle_1.VehicleNO AS currentName, Vehicle.VehicleNO AS nearbyName " & _
                              " FROM         toiletsNearBy INNER JOIN " & _
                              " Vehicle AS Vehicle_1 ON toiletsNearBy.currentTid = Vehicle_1.TerminalID INNER JOIN " & _
                              " Vehicle ON toiletsNearBy.nearByTid = Vehicle.TerminalID where  toiletsNearBy.currentTid='{0}' and toiletsNearBy.nearByTid='{1}'", Replace(Trim(currentTid), "'", "''"), Replace(Trim(nearbyTid), "'", "''"))
            Using sdr = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlText, "GetClassByCurrentTidNearbyTid")
                While sdr.Read
                    Return GetClassFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetClassByCurrentTidNearbyTid")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Interface GetListByFlag with an Integer argument filters on centersn.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassToiletsNearBy) Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetListByFlag
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return GetListByCentersn(dbCon, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassToiletsNearBy)
        Try
            Dim sqlText As String = String.Format("SELECT     toiletsNearBy.*, Vehicle_1.VehicleNO AS currentName, Vehicle.VehicleNO AS nearbyName " & _
                              " FROM         toiletsNearBy INNER JOIN " & _
                              " Vehicle AS Vehicle_1 ON toiletsNearBy.currentTid = Vehicle_1.TerminalID INNER JOIN " & _
                              " Vehicle ON toiletsNearBy.nearByTid = Vehicle.TerminalID where toiletsNearBy.centersn={0}", centersn)

            ' The list is created before reading, so a query with no rows returns an empty list,
            ' while any error returns Nothing. Init relies on this difference.
            Dim dl As New List(Of ClassToiletsNearBy)
            Using sdr = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlText, "GetListByCentersn")
                While sdr.Read
                    Dim b As ClassToiletsNearBy = GetClassFromReader(sdr)
                    If b Is Nothing = False Then dl.Add(b)
                End While
                Return dl
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal centersn As Integer) As List(Of ClassToiletsNearBy) Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetListByFlag
        Return GetListByCentersn(sqlCon, centersn)
    End Function
    Public Function GetList(ByVal dbStr As String) As List(Of ClassToiletsNearBy)
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return GetList(dbCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetList(ByVal sqlCon As IDbConnection) As List(Of ClassToiletsNearBy)
        Try
            ' No WHERE clause: returns every pair whose two terminal IDs both match a Vehicle row.
            ' String.Format without arguments just yields the text.
            Dim sqlText As String = String.Format("SELECT     toiletsNearBy.*, Vehicle_1.VehicleNO AS currentName, Vehicle.VehicleNO AS nearbyName " & _
                             " FROM         toiletsNearBy INNER JOIN " & _
                             " Vehicle AS Vehicle_1 ON toiletsNearBy.currentTid = Vehicle_1.TerminalID INNER JOIN " & _
                             " Vehicle ON toiletsNearBy.nearByTid = Vehicle.TerminalID ")

            Dim dl As New List(Of ClassToiletsNearBy)
            Using sdr = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlText, "GetList")
                ' Rows that GetClassFromReader cannot map come back as Nothing and are left out
                ' instead of ending the read.
                While sdr.Read
                    Dim b As ClassToiletsNearBy = GetClassFromReader(sdr)
                    If b Is Nothing = False Then dl.Add(b)
                End While
                Return dl
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetList")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCurrentTid(ByVal dbStr As String, ByVal currentTid As String) As List(Of ClassToiletsNearBy)
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return GetListByCurrentTid(dbCon, currentTid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetListByCurrentTid")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(ByVal dbStr As String, ByVal currentTid As String) As List(Of ClassToiletsNearBy) Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetListByFlag
        Return GetListByCurrentTid(dbStr, currentTid)
    End Function
    Public Function GetListByCurrentTid(ByVal sqlCon As IDbConnection, ByVal currentTid As String) As List(Of ClassToiletsNearBy)
        Try
            ' A third inner join on infoPoint, matched by the nearby terminal ID, adds location
            ' and contact columns. Pairs whose nearby terminal has no infoPoint row therefore drop
            ' out of this list, though GetList still returns them.
            Dim sqlText As String = String.Format("SELECT     toiletsNearBy.*, Vehicle_1.VehicleNO AS currentName, Vehicle.VehicleNO AS nearbyName, " & _
                             " infoPoint.lat, infoPoint.lng, infoPoint.addr, infoPoint.contactMan, infoPoint.phone " & _
                             " FROM         toiletsNearBy INNER JOIN " & _
                             " Vehicle AS Vehicle_1 ON toiletsNearBy.currentTid = Vehicle_1.TerminalID INNER JOIN " & _
                             " Vehicle ON toiletsNearBy.nearByTid = Vehicle.TerminalID INNER JOIN " & _
                             " infoPoint ON toiletsNearBy.nearByTid = infoPoint.terminalid " & _
                             " WHERE     (toiletsNearBy.currentTid = '{0}')", Replace(currentTid, "'", "''"))

            Dim dl As New List(Of ClassToiletsNearBy)
            Using sdr = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlText, "GetListByCurrentTid")
                While sdr.Read
                    Dim b As ClassToiletsNearBy = GetClassFromReader(sdr)
                    If b Is Nothing = False Then
                        ' Extra columns are read only after the base mapping succeeds. A failure
                        ' here is caught by the outer Try, so the whole call returns Nothing
                        ' rather than a partial list.
                        b.lat = sdr("lat")
                        b.lng = sdr("lng")
                        b.addr = sdr("addr")
                        b.contactMan = sdr("contactMan")
                        b.phone = sdr("phone")
                        dl.Add(b)
                    End If
                End While
                Return dl
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ GetListByCurrentTid")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal currentTid As String) As List(Of ClassToiletsNearBy) Implements InterfaceSqlCommon(Of ClassToiletsNearBy).GetListByFlag
        Return GetListByCurrentTid(sqlCon, currentTid)
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the inner Insert result, or -1 if the connection cannot
    ''' be opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Insert
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return Insert(dbCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Insert
        Try
            With t
                ' sn and createDate are not supplied by this statement. Text fields are trimmed
                ' and single quotes doubled before quoting, while centersn is written unquoted as
                ' a number.
                Dim sqlText As String = String.Format("INSERT INTO toiletsNearBy " & _
                                                      "(currentTid, nearByTid, position, ext1, ext2, memo,centersn) VALUES " & _
                                                      "    ('{0}','{1}','{2}','{3}','{4}','{5}',{6})", _
                                                      Replace(Trim(.currentTid), "'", "''"), Replace(Trim(.nearByTid), "'", "''"), Replace(Trim(.position), "'", "''"), Replace(Trim(.ext1), "'", "''"), Replace(Trim(.ext2), "'", "''"), Replace(Trim(.memo), "'", "''"), .centersn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlText)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Insert")
        End Try
        Return -1
    End Function


    Public Function Update(ByVal dbStr As String, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Update
        Try
            Using dbCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                dbCon.Open()
                Return Update(dbCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every editable column of the row chosen by t.sn; returns -1 on any error.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassToiletsNearBy) As Integer Implements InterfaceSqlCommon(Of ClassToiletsNearBy).Update
        Try
            With t
                ' Placeholder numbers follow argument positions, not their order in the text: .sn
                ' is argument 6 and fills the WHERE clause, while .centersn is argument 7 and
                ' fills the SET list. Adding a column means renumbering both to match.
                Dim sqlText As String = String.Format("UPDATE    toiletsNearBy  SET currentTid ='{0}', nearByTid ='{1}', position ='{2}', ext1 ='{3}', ext2 ='{4}', memo ='{5}',centersn={7} where sn='{6}'", _
                                                      Replace(Trim(.currentTid), "'", "''"), Replace(Trim(.nearByTid), "'", "''"), Replace(Trim(.position), "'", "''"), Replace(Trim(.ext1), "'", "''"), Replace(Trim(.ext2), "'", "''"), Replace(Trim(.memo), "'", "''"), .sn, .centersn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlText)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassToiletsNearByManager_ Update")
        End Try
        Return -1
    End Function
End Class
End Namespace
