' Keeps in-memory caches of cell-location records and persists them to a file in the application
' folder. ClassLocInfoManagerClient keys ClassLocInfo entries by a (subarea, cell) pair. It also
' holds ClassSendMsg entries keyed by a cell pair or by a wifi string. ClassLocinfoServerManager
' keys ClassLocinfoServer entries by a string ID built from MCC, mnc, subarea and cell; it looks
' up cache misses in a database and writes new records there. In both caches the first entry
' stored for a key is kept, and an AddHex that finds an existing entry only refreshes its
' CurrentTime.
Imports System.IO

Public Class ClassLocInfoManagerClient
    ''' <summary>
    ''' Values are ClassLocInfo objects keyed by KeyValuePair(ILocSub, ILocCell). Because mcc and
    ''' mnc are not part of the key, two operators with the same subarea and cell share one entry.
    ''' </summary>
    Private LocList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' ClassLocinfoServerManager uses the same path, but its table has string keys instead of
    ''' pairs.
    ''' </summary>
    Private memFile As String = AppDomain.CurrentDomain.BaseDirectory & "\locmem.mem"
    Function GetLocListCount() As Integer
        Return Me.LocList.Count
    End Function

    Public Sub ReadMemFile()
        Try

            ' A non-Nothing result replaces the whole table and discards entries added before the
            ' call. If the result is Nothing or an exception occurs, the current table stays.
            Dim lt As Hashtable = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(memFile)
            If lt IsNot Nothing Then
                LocList = lt
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile")
        End Try
    End Sub


    Public Sub SaveMemFile()
        Try
            CommonDll.ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(memFile, LocList, "ClassLocInfoManager_SaveMemFile", FileMode.Create)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFile")
        End Try
    End Sub


    ''' <summary>
    ''' Returns -2 when either hex string is shorter than four characters, and -1 in every other
    ''' case, including success and logged failures. The result therefore does not tell whether an
    ''' entry was added. Non-hex text fails first in the lookup, which logs it and returns Nothing,
    ''' and then again in the Convert below.
    ''' </summary>
    Function AddHex(ByVal locSubHex As String, ByVal locCellHex As String, ByVal lng As Single, ByVal lat As Single, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            If locCellHex.Length < 4 Then
                Return -2
            End If

            If locSubHex.Length < 4 Then
                Return -2
            End If

            ' For the pairs 0/0 and 1/1 the lookup always returns Nothing. Each call then builds a
            ' new object, but WriteLocInfoToMemory keeps the first one, so the stored CurrentTime
            ' is never refreshed.
            Dim li As ClassLocInfo = Me.GetLocInfoFromCacheHex(locSubHex, locCellHex, mcc, mnc)
            If li Is Nothing Then
                li = New ClassLocInfo
                li.ILocSub = Convert.ToUInt32(locSubHex, 16)
                li.ILocCell = Convert.ToUInt32(locCellHex, 16)
                li.CurrentTime = Now
                li.Lat = lat
                li.Lng = lng
                li.mnc = mnc
                li.MCC = mcc
                WriteLocInfoToMemory(li)
            Else
                li.CurrentTime = Now
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddHex")
        End Try

        Return -1
    End Function

    Sub WriteLocInfoToMemory(ByVal li As ClassLocInfo)
        Try
            ' Holding SyncRoot makes the ContainsKey check and the Add one step for all callers
            ' that take the same lock. A duplicate key therefore cannot reach Add and throw.
            SyncLock LocList.SyncRoot
                Dim kvp As KeyValuePair(Of UInt32, UInt32) = _
                    New KeyValuePair(Of UInt32, UInt32)(li.ILocSub, li.ILocCell)
                If Not LocList.ContainsKey(kvp) Then
                    LocList.Add(kvp, li)

                End If
            End SyncLock
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
            ex, TraceEventType.Critical, "WriteLocInfoToMemory")
        End Try
    End Sub

    ''' <summary>
    ''' Left-pads with zeros up to length; strings already that long or longer are returned
    ''' unchanged. Example: "1A" with length 4 gives "001A", and "12345" stays as it is.
    ''' </summary>
    Function FormatHex(ByVal s As String, ByVal length As Integer) As String
        If s.Length >= length Then
            Return s
        End If
        Return Microsoft.VisualBasic.StrDup(length - s.Length, "0") & s
    End Function

    ''' <summary>
    ''' Converts the numbers to hex so they take the AddHex path. Padding to four digits means the
    ''' length check there never returns -2. The AddHex result is discarded, and this method always
    ''' returns -1.
    ''' </summary>
    Function AddInt(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal lng As Single, ByVal lat As Single, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            Me.AddHex(FormatHex(Hex(locSub), 4), FormatHex(Hex(locCell), 4), lng, lat, mnc, mcc)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
            ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Ignores mcc and mnc, because the key is only the (locSub, locCell) pair. The table is read
    ''' without taking the lock.
    ''' </summary>
    Private Function IsMemContainsLocInfo(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try
            Dim kvp As KeyValuePair(Of UInt32, UInt32) = _
                    New KeyValuePair(Of UInt32, UInt32)(locSub, locCell)

            If LocList.ContainsKey(kvp) Then
                Return LocList.Item(kvp)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Function GetLocInfoFromCacheHex(ByVal locSubHex As String, ByVal locCellHex As String, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try
            Return GetLocInfoIntFromCacheInt(Convert.ToUInt32(locSubHex, 16), Convert.ToUInt32(locCellHex, 16), mcc, mnc)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetLocInfoFromCache")

        End Try

        Return Nothing
    End Function

    Function GetLocInfoIntFromCacheInt(ByVal ilocSub As UInt32, ByVal ilocCell As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try
            ' The pairs 0/0 and 1/1 are never looked up and always yield Nothing.
            If ilocCell = 0 And ilocSub = 0 Then
                Return Nothing
            End If
            If ilocCell = 1 And ilocSub = 1 Then
                Return Nothing
            End If

            Dim li As ClassLocInfo = IsMemContainsLocInfo(ilocSub, ilocCell, mcc, mnc)
            If li IsNot Nothing Then
                Return li
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetLocInfoIntFromCache")
        End Try
        Return Nothing

    End Function


    ''' <summary>
    ''' Holds ClassSendMsg entries keyed by KeyValuePair(iLocCell, iLocSub), the reverse order of
    ''' LocList's key. Callers must pass the cell first to AddNotExist, GetExist and Remove so the
    ''' keys match.
    ''' </summary>
    Private locSmList As Hashtable = Hashtable.Synchronized(New Hashtable)
    Sub New()
    End Sub

    Function GetLocInfoFromDB(ByVal ilocCell As UInt32, ByVal ilocSub As UInt32, ByVal db As String) As ClassLocInfo
        Return Nothing

    End Function


    ''' <summary>
    ''' Keeps the first message for a pair; later calls with the same pair are ignored.
    ''' </summary>
    Sub AddNotExist(ByVal iLocCell As UInt32, ByVal ilocSub As UInt32, ByVal sm As ClassSendMsg)
        Dim mKvp As KeyValuePair(Of UInt32, UInt32) = _
            New KeyValuePair(Of UInt32, UInt32)(iLocCell, ilocSub)
        SyncLock locSmList.SyncRoot
            If Not locSmList.ContainsKey(mKvp) Then
                locSmList.Add(mKvp, sm)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' GetExist and Remove do not take SyncRoot. ContainsKey and the following Item or Remove are
    ''' separate calls on the synchronized table.
    ''' </summary>
    Function GetExist(ByVal iLocCell As UInt32, ByVal iLocSub As UInt32) As ClassSendMsg
        Dim mKvp As KeyValuePair(Of UInt32, UInt32) = _
            New KeyValuePair(Of UInt32, UInt32)(iLocCell, iLocSub)
        If locSmList.ContainsKey(mKvp) Then
            Return locSmList.Item(mKvp)
        Else
            Return Nothing
        End If
    End Function

    Function Remove(ByVal iLocCell As UInt32, ByVal iLocSub As UInt32) As Boolean
        Dim mKvp As KeyValuePair(Of UInt32, UInt32) = _
New KeyValuePair(Of UInt32, UInt32)(iLocCell, iLocSub)
        If locSmList.ContainsKey(mKvp) Then
            locSmList.Remove(mKvp)
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Holds ClassSendMsg entries keyed by the wifi string. A Nothing key throws
    ''' ArgumentNullException from the Hashtable.
    ''' </summary>
    Private wifiSmList As Hashtable = Hashtable.Synchronized(New Hashtable)
    Sub AddNotExist(ByVal wifi As String, ByVal sm As ClassSendMsg)
        If Not wifiSmList.ContainsKey(wifi) Then
            wifiSmList.Add(wifi, sm)
        End If
    End Sub

    Function GetExist(ByVal wifi As String) As ClassSendMsg
        If wifiSmList.ContainsKey(wifi) Then
            Return wifiSmList.Item(wifi)
        Else
            Return Nothing
        End If
    End Function

    Function Remove(ByVal wifi As String) As Boolean
        If wifiSmList.ContainsKey(wifi) Then
            wifiSmList.Remove(wifi)
            Return True
        Else
            Return False
        End If
    End Function

End Class

Public Class ClassLocinfoServerManager
    ''' <summary>
    ''' Keys are the IDs from GetLocInfoID, so mcc and mnc are part of the key here, unlike in the
    ''' client cache.
    ''' </summary>
    Private LocListByID As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private memFile As String = AppDomain.CurrentDomain.BaseDirectory & "\locmem.mem"
    ''' <summary>
    ''' The database used by GetLocInfoInt and by the AddUint overload that has no db argument.
    ''' </summary>
    Private _dbStr As String = ""
    Function GetLocListCount() As Integer
        Return Me.LocListByID.Count
    End Function

    Sub New(ByVal dbStr As String)
        _dbStr = dbStr
    End Sub

    Public Sub ReadMemFile()
        Try

            Dim lt As Hashtable = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(memFile)
            If lt IsNot Nothing Then
                LocListByID = lt
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadMemFile")
        End Try
    End Sub


    Public Sub SaveMemFile()
        Try
            CommonDll.ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(memFile, LocListByID, "ClassLocinfoServerManager_SaveMemFile", FileMode.Create)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveMemFile")
        End Try
    End Sub

    Function GetLocInfoHex(ByVal locSubHex As String, ByVal locCellHex As String, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocinfoServer
        Try
            Return GetLocInfoInt(Convert.ToUInt32(locSubHex, 16), Convert.ToUInt32(locCellHex, 16), mcc, mnc)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetSubCell")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks in this order: reject 0/0 and 1/1, then look in the cache, then query the database
    ''' named by _dbStr. A database hit is also cached, so the next call for the same ID is answered
    ''' from memory.
    ''' </summary>
    Function GetLocInfoInt(ByVal ilocSub As UInt32, ByVal ilocCell As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocinfoServer
        Try
            If ilocCell = 0 And ilocSub = 0 Then
                Return Nothing
            End If
            If ilocCell = 1 And ilocSub = 1 Then
                Return Nothing
            End If


            Dim li As ClassLocinfoServer = IsMemContainsLocInfo(ilocCell, ilocSub, mcc, mnc)
            If li IsNot Nothing Then
                Return li
            End If

            Return GetLocInfoFromDB(ilocCell, ilocSub, mcc, mnc, _dbStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like GetLocInfoInt, but uses a database supplied by the caller and does not filter out
    ''' 0/0 and 1/1.
    ''' </summary>
    Private Function GetLocInfoUint(ByVal ilocSub As UInt32, ByVal ilocCell As UInt32, ByVal dbStr As String, _
                                    ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocinfoServer
        Try
            Dim li As ClassLocinfoServer = IsMemContainsLocInfo(ilocCell, ilocSub, mcc, mnc)
            If li Is Nothing Then
                Return GetLocInfoFromDB(ilocCell, ilocSub, mcc, mnc, dbStr)
            End If
            Return li
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function
    Function GetLocInfoHex(ByVal locSubHex As String, ByVal locCellHex As String, ByVal dbStr As String, _
                           ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocinfoServer
        Try
            Return GetLocInfoUint(Convert.ToUInt32(locSubHex, 16), Convert.ToUInt32(locCellHex, 16), dbStr, mcc, mnc)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetSubCell")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Bulk preload: reads every locinfonew row whose systemtime falls within three months before
    ''' Now, and caches each row unless its ID is already present. The connection must already be
    ''' open. A failure mid-read is logged, and rows cached before it stay.
    ''' </summary>
    Public Sub GetLocInfoFromDB(ByVal sqlCon As IDbConnection)
        Try
            Using mReader As IDbCommand = sqlCon.CreateCommand
                mReader.Connection = sqlCon
                mReader.CommandType = CommandType.Text
                mReader.CommandText = "select * from locinfonew  where systemtime>@systemtime"
                NetLibrary.ModuleSql.AddIdbSQLParameter("@systemtime", DateAdd(DateInterval.Month, -3, Now), mReader)
                Using mReader2 As IDataReader = mReader.ExecuteReader
                    While mReader2.Read
                        Dim li As ClassLocinfoServer = GetClassFromReader(mReader2)
                        If li IsNot Nothing Then
                            Me.WriteLocInfoToMemory(li)
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                 ex, TraceEventType.Critical, "GetLocInfoFromDB")

        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection from the db string, runs the preload, and disposes the connection.
    ''' </summary>
    Public Sub GetLocInfoFromDB(ByVal db As String)
        Try
            Using mSQlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(db)
                mSQlCon.Open()
                GetLocInfoFromDB(mSQlCon)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetLocInfoFromDB")
        End Try


    End Sub

    ''' <summary>
    ''' Each column value is converted implicitly to the property type. A DBNull or unconvertible
    ''' value throws, the exception is logged, and Nothing is returned, so callers skip that row.
    ''' CurrentTime is set to Now instead of read from the row, and the lac and cell columns fill
    ''' both ILocSub/ILocCell and the lac/cell properties.
    ''' </summary>
    Function GetClassFromReader(ByVal r As IDataReader) As ClassLocinfoServer
        Try
            Return New ClassLocinfoServer With {.CurrentTime = Now _
             , .Lat = r("lat"), .Lng = r("lng") _
             , .ILocSub = r("lac"), .ILocCell = r("cell") _
               , .MCC = r("MCC"), .mnc = r("mnc") _
             , .ID = r("ID") _
             , .LocLac = r("LocLac") _
             , .LocCell = r("LocCell") _
             , .lac = r("lac") _
             , .cell = r("cell") _
             , .sn = r("sn") _
             , .systemTime = r("systemtime") _
             , .Address = r("Address") _
             , .zip = r("zip") _
             , .zip12 = r("zip12")}
        Catch ex As Exception

            CommonDll.ClassMyLog.WriteException( _
                       ex, TraceEventType.Critical, "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Function GetLocInfoID(ByVal ilocCell As UInt32, ByVal ilocSub As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As String
        Dim mncInt As Integer = mnc

        Return _
            String.Format("{0}{1}{2}{3}", NetLibrary.ModuleString.StrDup(mcc, 3), NetLibrary.ModuleString.StrDup(mncInt, 3), _
                          NetLibrary.ModuleString.StrDup(ilocSub, 5), NetLibrary.ModuleString.StrDup(ilocCell, 9))
    End Function
    ''' <summary>
    ''' Calls the GetLocInfoByID procedure with the ID and uses only the first row, which is cached
    ''' and returned from inside the loop. No rows or an error gives Nothing. A subclass can
    ''' override this to supply another source.
    ''' </summary>
    Overridable Function GetLocInfoFromDB(ByVal ilocCell As UInt32, ByVal ilocSub As UInt32, ByVal mcc As Integer _
                                          , ByVal mnc As EnumChinaTelcom, ByVal db As String) As ClassLocinfoServer
        Try
            '-Begin--传入Cell、Sub输出addr和zip12-----

            Using sqlcon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(db)
                sqlcon.Open()
                Using sqlCmd As IDbCommand = sqlcon.CreateCommand
                    sqlCmd.Connection = sqlcon
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.CommandText = "GetLocInfoByID"
                    Dim sID As String = GetLocInfoID(ilocCell, ilocSub, mcc, mnc)
                    NetLibrary.ModuleSql.AddIdbSQLParameter("@ID", sID, sqlCmd)
                    Using sqlREader As IDataReader = sqlCmd.ExecuteReader()
                        While sqlREader.Read
                            Dim li As ClassLocinfoServer = GetClassFromReader(sqlREader)
                            If li IsNot Nothing Then
                                WriteLocInfoToMemory(li)
                            End If
                            ' Returns even when conversion failed and li is Nothing, so later rows
                            ' are never tried.
                            Return li


                        End While
                    End Using
                End Using
            End Using


        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
                ex, TraceEventType.Critical, "GetSubCellFromDB1")
        End Try


        '-End--传入Cell、Sub输出addr和zip12-----
        Return Nothing


    End Function


    ''' <summary>
    ''' The key comes from the object's own ILocCell, ILocSub, MCC and mnc. If an entry for that ID
    ''' already exists, it is kept and li is dropped.
    ''' </summary>
    Sub WriteLocInfoToMemory(ByVal li As ClassLocinfoServer)
        Try
            SyncLock LocListByID.SyncRoot
                Dim kvp As String = GetLocInfoID(li.ILocCell, li.ILocSub, li.MCC, li.mnc)
                If Not LocListByID.ContainsKey(kvp) Then
                    LocListByID.Add(kvp, li)

                End If

            End SyncLock
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
            ex, TraceEventType.Critical, "WriteLocInfoToMemory")
        End Try
    End Sub

    Function FormatHex(ByVal s As String, ByVal length As Integer) As String
        If s.Length >= length Then
            Return s
        End If
        Return Microsoft.VisualBasic.StrDup(length - s.Length, "0") & s
    End Function

    ''' <summary>
    ''' Follows the same -2/-1 return rule as the client AddHex. A miss in both cache and database
    ''' first writes the record to the database, then caches a new object with only the fields set
    ''' below. Its Address and the other ClassLocinfoServer properties therefore stay at their
    ''' defaults in memory.
    ''' </summary>
    Function AddHex(ByVal locSubHex As String, ByVal locCellHex As String, ByVal lng As Single, ByVal lat As Single, _
                    ByVal db As String, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer, ByVal addr As String) As Integer
        Try
            If locCellHex.Length < 4 Then
                Return -2
            End If

            If locSubHex.Length < 4 Then
                Return -2
            End If
            Dim li As ClassLocinfoServer = GetLocInfoHex(locSubHex, locCellHex, db, mcc, mnc)
            If li Is Nothing Then
                ' Also runs when the lookup failed with an exception, because GetLocInfoHex
                ' returns Nothing in that case too.
                WriteLocInfoToDB(db, locSubHex, locCellHex, lng, lat, mnc, mcc, addr, "addHex")
                li = New ClassLocinfoServer
                li.ILocSub = Convert.ToUInt32(locSubHex, 16)
                li.ILocCell = Convert.ToUInt32(locCellHex, 16)
                li.CurrentTime = Now
                li.Lat = lat
                li.Lng = lng
                li.mnc = mnc
                li.MCC = mcc
                WriteLocInfoToMemory(li)
            Else
                li.CurrentTime = Now
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Add")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Both AddUint overloads pad to four hex digits, discard the AddHex result and return -1. This
    ''' overload takes db explicitly; the next one uses _dbStr.
    ''' </summary>
    Function AddUint(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal lng As Single, ByVal lat As Single, _
                     ByVal db As String, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer, ByVal addr As String) As Integer
        Try
            Me.AddHex(FormatHex(Hex(locSub), 4), FormatHex(Hex(locCell), 4), lng, lat, db, mnc, mcc, addr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
            ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function

    Function AddUint(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal lng As Single, ByVal lat As Single _
                  , ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer, ByVal addr As String) As Integer
        Try
            Me.AddHex(FormatHex(Hex(locSub), 4), FormatHex(Hex(locCell), 4), lng, lat, _dbStr, mnc, mcc, addr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException( _
            ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' GetIDbConntion must return a SqlConnection for the cast below. Otherwise the
    ''' InvalidCastException is logged and nothing is written.
    ''' </summary>
    Public Sub WriteLocInfoToDB(ByVal dbStr As String, ByVal locSub As String, ByVal cell As String, ByVal lng As Single, ByVal lat As Single _
            , ByVal mnc As EnumChinaTelcom, ByVal MCC As Integer, ByVal addr As String, ByVal src As String)
        Try
            Using mSQl As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                mSQl.Open()
                Using sqlCmd As New SqlClient.SqlCommand
                    sqlCmd.Connection = CType(mSQl, SqlClient.SqlConnection)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.CommandText = "WriteLocinfoNew"
                    With sqlCmd
                        ' The hex text is parsed as a signed Int32 and then converted to UInt32
                        ' for GetLocInfoID. A value with the top bit set, such as "80000000",
                        ' becomes negative, so that conversion throws an OverflowException, which
                        ' is logged.
                        Dim iLACHEx As Integer = Convert.ToInt32(locSub, 16)
                        Dim ICELLEx As Integer = Convert.ToInt32(cell, 16)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@ID", GetLocInfoID(ICELLEx, iLACHEx, MCC, mnc), sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@LocLac", iLACHEx, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@LocCell", ICELLEx, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@Address", addr, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@lng", lng, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@lat", lat, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@lac", iLACHEx, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@cell", ICELLEx, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@mnc", mnc, sqlCmd)
                        NetLibrary.ModuleSql.AddIdbSQLParameter("@MCC", MCC, sqlCmd)
                        ' The procedure's return value is bound to @rowCOunt but never read. The
                        ' log entry depends only on the affected-row count from ExecuteNonQuery.
                        .Parameters.Add("@rowCOunt", SqlDbType.Int)
                        .Parameters("@rowCOunt").Direction = ParameterDirection.ReturnValue
                        If .ExecuteNonQuery() > 0 Then
                            CommonDll.ClassMyLog.WriteEntry(String.Format("{0}写入locSub:{1}, cell:{2}, lng:{3}, lat:{4}, src:{5}", Now, locSub, cell, lng, lat, src))
                        End If
                    End With
                End Using
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteLocInfoToDB")
        End Try
    End Sub


    ''' <summary>
    ''' mcc and mnc are part of the key through GetLocInfoID. Any exception is swallowed and
    ''' reported as a cache miss.
    ''' </summary>
    Private Function IsMemContainsLocInfo(ByVal locCell As UInt32, ByVal locSub As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocinfoServer
        Try
            Dim strID As String = GetLocInfoID(locCell, locSub, mcc, mnc)
            If LocListByID.ContainsKey(strID) Then
                Return LocListByID.Item(strID)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' Extends ClassLocInfo with the locinfonew columns. The base class's ToBytes and FromBytes do not
''' carry these extra properties.
''' </summary>
<Serializable()> _
Public Class ClassLocinfoServer
    Inherits ClassLocInfo
    Public Property ID As String = ""
    Public Property LocLac As String = ""
    Public Property LocCell As String = ""
    Public Property Address As String = ""
    Public Property zip As String = ""
    Public Property zip12 As String = ""
    Public Property lac As Integer
    Public Property cell As Integer
    Public Property sn As Integer
    Public Property systemTime As DateTime

End Class
