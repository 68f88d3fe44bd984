' Keeps taxi-call user records in the taxiCallUserinfo table and answers phone lookups for drivers
' from two in-memory caches that sit in front of it. Each database operation comes as a pair: one
' overload takes a connection string, opens and disposes a connection, and hands it to the other,
' which builds the SQL by concatenation, quotes text through SqlText and maps rows with
' GetClassFromReader. InitDB must run first with a real connection string; it fills
' driverPhoneHash with approved, enabled drivers and stores the string that the hourly sync timer
' and Reinit reuse later. Phone lookups try driverPhoneHash, then disableDriverPhoneHash, then the
' database, and clearTimer empties the second cache every ten minutes. The database methods catch
' and log exceptions and return Nothing or -1 instead.
Imports NetLibrary
Imports CommonDll


Namespace Voice
Public Class ClassTaxiCallUserinfoManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo)
    ''' <summary>
    ''' Connection string kept from the last InitDB call. It stays empty until then, so a sync-timer
    ''' tick or a Reinit before the first InitDB reloads with an empty connection string, which
    ''' fails inside the Try and is only logged.
    ''' </summary>
    Dim _dbStr As String = ""

    ''' <summary>
    ''' Raised from InitDB after a reload query succeeds, on the thread that called InitDB. It is
    ''' not raised when the query returns Nothing or throws.
    ''' </summary>
    Public Event InitOk(sender As Object)
    ''' <summary>
    ''' Created only when the constructor is asked for it; otherwise it stays Nothing and no
    ''' scheduled reload happens.
    ''' </summary>
    Private WithEvents syncTimer As ClassExcuteOnHours
    ''' <summary>
    ''' Phone-keyed cache of drivers whose userType, reviewStatus and isEnable all pass the approval
    ''' check. Entries leave only through RemovePhone or a forced GetDriverInfoByPhone; InitDB only
    ''' adds.
    ''' </summary>
    Private driverPhoneHash As New ClassHashtableHelper(Of ClassTaxiCallUserinfo)
    ''' <summary>
    ''' Phone-keyed cache of drivers that fail the approval check. clearTimer empties it, so each
    ''' such driver is read again from the database at most about ten minutes after being cached.
    ''' </summary>
    Private disableDriverPhoneHash As New ClassHashtableHelper(Of ClassTaxiCallUserinfo)
    ''' <summary>
    ''' 10 * 60 * 1000 = 600000 ms, ten minutes. System.Timers.Timer repeats by default and raises
    ''' Elapsed on a thread-pool thread.
    ''' </summary>
    Private WithEvents clearTimer As New Timers.Timer(10 * 60 * 1000)
    Public Sub New(enableSyncTimer As Boolean)
        ' With the sync timer on, ClassExcuteOnHours gets the hours 6 through 22 inclusive,
        ' seventeen hours in all, and each hour it fires, InitDB reloads from the stored
        ' connection string.
        If enableSyncTimer Then
            Dim listHours As New List(Of Integer)
            For i = 6 To 22
                listHours.Add(i)
            Next
            syncTimer = New ClassExcuteOnHours(listHours, Nothing)
        End If


        ' The interval passed to the timer's constructor is set again here. The timer then starts
        ' at once, whether or not InitDB has run.
        With clearTimer
            .Interval = 10 * 60 * 1000
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Drops the phone only from the approved-driver cache. A disabled entry for the same phone
    ''' stays until the next clearTimer tick.
    ''' </summary>
    Public Sub RemovePhone(ByVal phone As String)
        driverPhoneHash.Remove(phone)
    End Sub

    ''' <summary>
    ''' Cache-only lookup: the approved cache wins over the disabled one, and a phone in neither
    ''' gives Nothing with no database access.
    ''' </summary>
    Private Function GetDriverByPhone(ByVal phone As String) As ClassTaxiCallUserinfo
        Dim retInfo = driverPhoneHash.GetValue(phone)
        If retInfo IsNot Nothing Then
            Return retInfo
        End If
        retInfo = disableDriverPhoneHash.GetValue(phone)
        If retInfo IsNot Nothing Then
            Return retInfo
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns a cached driver unless isForce is set; otherwise it reads through GetClassByPhone
    ''' and files any driver found into the cache that matches its state. Passengers come back but
    ''' are never cached. Nothing means no row, a read error, or a forced lookup for a phone that is
    ''' no longer in the table.
    ''' </summary>
    Public Function GetDriverInfoByPhone(ByVal phone As String, ByVal dbStr As String, Optional ByVal isForce As Boolean = False) As ClassTaxiCallUserinfo
        Dim retInfo = GetDriverByPhone(phone)
        If Not isForce Then
            If retInfo IsNot Nothing Then
                Return retInfo
            End If
        End If

        ' GetClassByPhone looks in both hashes before the database, so with isForce the cached
        ' entry is removed first and a fresh row is read.
        If isForce Then
            driverPhoneHash.Remove(phone)
            disableDriverPhoneHash.Remove(phone)
        End If
        ' The record comes back as read. GetClassByPhone may already have put an approved driver
        ' into driverPhoneHash under the same phone, so the Add below repeats that key.
        retInfo = GetClassByPhone(dbStr, phone)
        If retInfo Is Nothing Then
            Return Nothing
        End If

        ' Only approved, enabled drivers go into driverPhoneHash; any other driver goes into
        ' disableDriverPhoneHash alone. Passengers are never cached, so every lookup for them reaches the database.
        If retInfo.userType = EnumTaxiUserType.司机 AndAlso retInfo.reviewStatus = EnumReviewStatus.审核通过 AndAlso retInfo.isEnable Then
            driverPhoneHash.Add(phone, retInfo, 0)
        Else
            ' Example: phone P is read with userType 司机 but a reviewStatus other than 审核通过. It is
            ' removed from driverPhoneHash, placed in disableDriverPhoneHash, and returned; until
            ' clearTimer fires, GetDriverByPhone serves it from there.
            If retInfo.userType = EnumTaxiUserType.司机 Then
                driverPhoneHash.Remove(phone)
                disableDriverPhoneHash.Add(phone, retInfo, 0)
            End If
        End If

        Return retInfo
    End Function

    ''' <summary>
    ''' Scheduled reload. It uses _dbStr, so it depends on an earlier InitDB call having stored a
    ''' connection string.
    ''' </summary>
    Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
        Me.InitDB(_dbStr)
    End Sub

    ''' <summary>
    ''' Reloads with the stored connection string; same precondition as the timer reload.
    ''' </summary>
    Public Sub Reinit()
        Me.InitDB(_dbStr)
    End Sub
    ''' <summary>
    ''' Loads users through GetListByUserType with type value 1, keeps only approved, enabled
    ''' drivers and adds them to driverPhoneHash keyed by their trimmed phone. Approved drivers are
    ''' only added here and never removed; disabled ones are not cached by this method.
    ''' </summary>
    Public Sub InitDB(ByVal dbStr As String)
        ' Stored before the query runs, so a later timer tick or Reinit reuses this string even
        ' when this load fails.
        _dbStr = dbStr

        Try
            Dim tcuList = Me.GetListByUserType(dbStr, 1)
            If tcuList IsNot Nothing Then
                ClassMyLog.WriteEntry(String.Format("全部的tcuList.Count:{0}", tcuList.Count))
                ' The same approval test used by GetDriverInfoByPhone and GetClassByPhone, so all
                ' three paths agree on which records belong in driverPhoneHash.
                tcuList = (From tcu In tcuList Where tcu.userType = EnumTaxiUserType.司机 AndAlso tcu.reviewStatus = EnumReviewStatus.审核通过 AndAlso tcu.isEnable).ToList()
                For Each tcu In tcuList
                    driverPhoneHash.Add(tcu.phone, tcu, 0)
                Next
                ClassMyLog.WriteEntry(String.Format("审核通过的tcuList.Count:{0}", tcuList.Count))
                ' Reached only when the list query returned a list, even an empty one.
                RaiseEvent InitOk(Me)
            Else
                ClassMyLog.WriteEntry(String.Format("tcuList is nothing"))

            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ InitDB")
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the row for t.userID through its own connection and returns the inner result, or -1
    ''' if opening the connection fails. Neither delete touches the phone caches, so call
    ''' RemovePhone for a cached driver.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Delete
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Only t.userID is used; the other fields of t are ignored.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Delete
        Try
            Dim sqlStr = "delete from taxiCallUserinfo where userID=" & t.userID
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Delete")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Connection-string form of the delete by user ID; -1 signals a failure to connect.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, userID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).DeleteByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteByUserID(sqlCon, userID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ DeleteByUserID")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Same statement as Delete with a record, for callers that hold only the ID.
    ''' </summary>
    Public Function DeleteByUserID(sqlCon As IDbConnection, userID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).DeleteByFlag
        Try
            Dim sqlStr = "delete from taxiCallUserinfo where userID=" & userID
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ DeleteByUserID")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and reads one user by ID; Nothing covers both a missing row and any
    ''' error.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, userID As Integer) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByUserID(sqlCon, userID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByUserID")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' The loop body returns on the first row, so at most one record is read, and a query with no
    ''' rows falls through to Nothing.
    ''' </summary>
    Public Function GetClassByUserID(sqlCon As IDbConnection, UserID As Integer) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            Dim sqlstr = "select * from taxiCallUserinfo where UserID=" & UserID
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetClassByUserID")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByUserID")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks both caches before opening a connection, so a cached phone costs no database access.
    ''' A record served from disableDriverPhoneHash can be up to ten minutes old.
    ''' </summary>
    Public Function GetClassByPhone(dbStr As String, phone As String) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try

            Dim tcuInfo As ClassTaxiCallUserinfo
            tcuInfo = GetDriverByPhone(phone)
            If tcuInfo IsNot Nothing Then
                Return tcuInfo
            End If

            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByPhone(sqlCon, phone)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByPhone")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Searches the caches with the phone exactly as given, but queries the database with the
    ''' trimmed phone. Only the first matching row is used.
    ''' </summary>
    Public Function GetClassByPhone(sqlCon As IDbConnection, phone As String) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try

            Dim tcuInfo As ClassTaxiCallUserinfo
            tcuInfo = GetDriverByPhone(phone)
            If tcuInfo IsNot Nothing Then
                Return tcuInfo
            End If

            ' SqlText doubles any single quote so the value stays inside the quoted literal; Trim
            ' also turns a Nothing phone into an empty string.
            Dim sqlstr = "select * from taxiCallUserinfo where phone='" & SqlText(Trim(phone)) & "'"
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetClassByUserID")
                While r.Read()
                    Dim retInfo As ClassTaxiCallUserinfo = Nothing
                    retInfo = GetClassFromReader(r)
                    ' An approved driver read from the database is cached under the caller's
                    ' untrimmed phone, while InitDB uses the trimmed phone from the row, so
                    ' callers should pass trimmed numbers for both to share one entry.
                    If retInfo IsNot Nothing AndAlso retInfo.userType = EnumTaxiUserType.司机 AndAlso retInfo.reviewStatus = EnumReviewStatus.审核通过 AndAlso retInfo.isEnable Then
                        driverPhoneHash.Add(phone, retInfo, 0)
                    End If

                    ' Any row is returned, whether or not it was cached, including passengers and
                    ' Nothing from a failed mapping.
                    Return retInfo
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByPhone")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Lookup by openID only; unlike the phone lookups, it never reads or fills the caches.
    ''' </summary>
    Public Function GetClassByOpenID(ByVal dbStr As String, ByVal openID As String) As ClassTaxiCallUserinfo
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByOpenID(sqlCon, openID)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByOpenID")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first row whose openID equals the trimmed value; with no row, or on error, the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetClassByOpenID(sqlCon As IDbConnection, openID As String) As ClassTaxiCallUserinfo
        Try
            Dim sqlstr = "select * from taxiCallUserinfo where openID='" & SqlText(Trim(openID)) & "'"
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetClassByUserID")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByOpenID")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one record from the current row. The text columns are trimmed, and the others are
    ''' assigned through implicit conversion from the reader's values.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassFromReader
        Try
            Dim retInfo As New ClassTaxiCallUserinfo With {
                .compAddr = Trim(r("compAddr")),
                .compLat = r("compLat"),
                .compLng = r("compLng"),
                .famiAddr = Trim(r("famiAddr")),
                .famiLat = r("famiLat"),
                .famiLng = r("famiLng"),
                .memo = Trim(r("memo")),
                .openID = Trim(r("openID")),
                .phone = Trim(r("phone")),
                .regAddr = Trim(r("regAddr")),
                .regLat = r("regLat"),
                .regLng = r("regLng"),
                .regSrc = r("regSrc"),
                .sex = r("sex"), 'NetLibrary.EnumSex
                .userID = r("userID"),
                .userName = Trim(r("userName")),
                .createDate = r("createDate"),
                .userType = r("userType"),
                .vno = r("vno"),
                .companyID = r("companyID"),
                .cardID = r("cardID"),
                .zhiGeZheng = r("zhiGeZheng"),
                .jiaShiZhengDir = r("jiaShiZhengDir"),
                .xingShiZhengDir = r("xingShiZhengDir"),
                .heYingDir = r("heYingDir"),
                .yuYueZhengDir = r("yuYueZhengDir"),
                .reviewDate = r("reviewDate"),
                .reviewMan = r("reviewMan"),
                .reviewStatus = r("reviewStatus"),
                .reviewSuggestions = r("reviewSuggestions"),
                .submitDate = r("submitDate"),
                .isEnable = r("isEnable"),
                .devinfo = r("devinfo")
            }

            ' Any exception during reading or conversion ends up in the Catch below, so one bad
            ' row gives Nothing, and the list methods skip that row.
            Return retInfo
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 获取终端的所有司机
    ''' </summary>
    Public Function GetListByTid(dbStr As String, tid As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByTid")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the users whose vno matches a vehicle whose TerminalID appears anywhere inside tid,
    ''' so tid may hold several terminal IDs: with tid "T1,T2", vehicles with TerminalID T1 or T2
    ''' both match.
    ''' </summary>
    Public Function GetListByTid(sqlCon As IDbConnection, tid As String) As List(Of ClassTaxiCallUserinfo)
        Try
            ' charindex looks for the vehicle's TerminalID inside the tid text, not the reverse,
            ' which is why one tid string can match several vehicles.
            Dim sqlstr = "SELECT    taxiCallUserinfo.*  FROM         taxiCallUserinfo INNER JOIN  Vehicle ON taxiCallUserinfo.vno = Vehicle.VehicleNO where charindex(vehicle.TerminalID,'" & SqlText(tid) & "')>0"
            Dim tcuList As New List(Of ClassTaxiCallUserinfo)
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetListByTid")
                While r.Read()
                    ' Rows that GetClassFromReader could not map come back as Nothing and are
                    ' skipped, so the count can be lower than the row count.
                    Dim tcu = GetClassFromReader(r)
                    If tcu IsNot Nothing Then
                        tcuList.Add(tcu)
                    End If

                End While
            End Using
            Return tcuList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByTid")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 获取查车辆的所有司机
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, vno As String) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVno(sqlCon, vno)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByVno")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on vno, not trimmed; the result is an empty list when no user is bound to that
    ''' vehicle, and Nothing only on error.
    ''' </summary>
    Public Function GetListByVno(sqlCon As IDbConnection, vno As String) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            Dim sqlstr = "select * from taxicalluserinfo where vno='" & SqlText(vno) & "'"
            Dim tcuList As New List(Of ClassTaxiCallUserinfo)
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetListByVno")
                While r.Read()
                    Dim tcu = GetClassFromReader(r)
                    If tcu IsNot Nothing Then
                        tcuList.Add(tcu)
                    End If

                End While
            End Using
            Return tcuList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByVno")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' 根据项目公司，审核状态，操作员，获取司机信息
    ''' </summary>
    Public Function GetList(dbStr As String, userType As EnumTaxiUserType, reviewStatus As EnumReviewStatus, companyID As String, driverName As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon, userType, reviewStatus, companyID, driverName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetList")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' companyID is always a filter; userType, driverName and reviewStatus each add a condition
    ''' only when they carry a real value. Example: userType 所有, a driverName of "  Li " and a real
    ''' status give companyID = ..., userName like '%Li%' and reviewStatus = that number.
    ''' </summary>
    Public Function GetList(sqlCon As IDbConnection, userType As EnumTaxiUserType, reviewStatus As EnumReviewStatus, companyID As String, driverName As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Dim sqlstr = "SELECT    *  FROM         taxiCallUserinfo  where  companyID='" & SqlText(Trim(companyID)) & "'"
            ' The enum is appended as its numeric value; the 所有 member means no filter on type.
            If userType <> EnumTaxiUserType.所有 Then
                sqlstr &= " and userType=" & userType
            End If


            ' Trim turns Nothing into an empty string, so a missing name just skips the name
            ' filter instead of failing on Length.
            driverName = Trim(driverName)
            If driverName.Length > 0 Then
                sqlstr &= " and userName like '%" & SqlText(driverName) & "%' "
            End If


            ' The 所有状态 member means no status filter; any other status is matched exactly.
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                sqlstr &= " and  reviewStatus=" & reviewStatus
            End If

            Dim tcuList As New List(Of ClassTaxiCallUserinfo)
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetList")
                While r.Read()
                    Dim tcu = GetClassFromReader(r)
                    If tcu IsNot Nothing Then
                        tcuList.Add(tcu)
                    End If

                End While
            End Using
            Return tcuList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetList")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 根据用户类型获取某户列表
    ''' </summary>
    Public Function GetListByUserType(sqlCon As IDbConnection, userType As Integer) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            ' The integer is cast to the enum with no range check; if it equals 所有, the where
            ' clause is dropped and every row is read.
            Dim realUserType As EnumTaxiUserType = userType
            Dim sqlstr = "select * from taxicalluserinfo where usertype=" & realUserType
            If realUserType = EnumTaxiUserType.所有 Then
                sqlstr = "select * from taxicalluserinfo "
            End If

            Dim tcuList As New List(Of ClassTaxiCallUserinfo)
            Using r = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlstr, "GetListByUserType")
                While r.Read()
                    Dim tcu = GetClassFromReader(r)
                    If tcu IsNot Nothing Then
                        tcuList.Add(tcu)
                    End If
                End While
            End Using
            Return tcuList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByUserType")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Used by InitDB; it opens its own connection and returns Nothing if that fails.
    ''' </summary>
    Public Function GetListByUserType(dbStr As String, userType As Integer) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByUserType(sqlCon, userType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByUserType")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the inner Insert result, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Insert
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Insert")
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Writes every field of t except userID and createDate, which the column list leaves out, and
    ''' returns -1 on any error.
    ''' </summary>
    Public Function Insert(sqlCon As IDbConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Insert
        Try
            With t
                ' Text fields are trimmed and quoted through SqlText. Numbers, dates and isEnable
                ' are concatenated in their default VB text form (isEnable as "True" or "False"
                ' inside quotes), so the database must accept those forms.
                Dim sqlstr = "INSERT INTO taxiCallUserinfo " & _
                                " (phone, openID, userName, sex, famiAddr, compAddr, famiLng, famiLat, compLng, compLat, memo, regLng, regLat, regAddr, regSrc, userType, vno, " & _
                                " companyID, cardID, zhiGeZheng, jiaShiZhengDir, xingShiZhengDir, heYingDir, yuYueZhengDir, reviewDate, submitDate, reviewMan, reviewStatus, reviewSuggestions, isEnable,devinfo,deviceId) " & _
                            " VALUES     " & _
                              "('" & SqlText(Trim(.phone)) & "','" & SqlText(Trim(.openID)) & "','" & SqlText(Trim(.userName)) & "'," & .sex & ",'" & SqlText(Trim(.famiAddr)) & "','" & SqlText(Trim(.compAddr)) & "'," & _
                                .famiLng & "," & .famiLat & "," & .compLng & "," & .compLat & ",'" & SqlText(Trim(.memo)) & "'," & .regLng & "," & .regLat & ",'" & SqlText(Trim(.regAddr)) & "'," & .regSrc & "," & .userType & ",'" & _
                                SqlText(Trim(.vno)) & "','" & SqlText(Trim(.companyID)) & "' ,'" & _
                                     SqlText(Trim(.cardID)) & "' , '" & SqlText(Trim(.zhiGeZheng)) & "' ,'" & _
                                     SqlText(Trim(.jiaShiZhengDir)) & "' ,'" & _
                                     SqlText(Trim(.xingShiZhengDir)) & "' ,'" & _
                                       SqlText(.heYingDir) & "' ,'" & _
                                    SqlText(Trim(.yuYueZhengDir)) & "' ,'" & .reviewDate & "' ,'" & .submitDate & "' ,'" & SqlText(Trim(.reviewMan)) & "' ," & .reviewStatus & " ,'" & SqlText(Trim(.reviewSuggestions)) & "','" & .isEnable & "','" & SqlText(Trim(.devinfo)) & "','" & SqlText(Trim(.deviceId)) & "')"
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ insert")
        End Try

        Return -1

    End Function


    ''' <summary>
    ''' Returns the inner Update result, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Update
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Update")
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Overwrites every column except userID and createDate with the values in t, so callers should
    ''' start from a fully loaded record; fields left empty in t clear the stored values. The phone
    ''' caches are not refreshed.
    ''' </summary>
    Public Function Update(sqlCon As IDbConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Update
        Try

            With t
                ' The row is chosen only by t.userID; phone and openID are also rewritten, so a
                ' changed phone leaves the old key in the caches until RemovePhone or a forced
                ' lookup.
                Dim sqlstr = "UPDATE    taxiCallUserinfo  SET " & _
                                 "phone ='" & SqlText(Trim(t.phone)) & "', " & _
                                 "openID ='" & SqlText(Trim(t.openID)) & "', " & _
                                 "userName ='" & SqlText(Trim(t.userName)) & "', " & _
                                 "sex =" & t.sex & ", " & _
                                 "famiAddr ='" & SqlText(Trim(t.famiAddr)) & "', " & _
                                 "compAddr ='" & SqlText(Trim(t.compAddr)) & "', " & _
                                 "famiLng =" & t.famiLng & ", " & _
                                 "famiLat =" & t.famiLat & ", " & _
                                 "compLng =" & t.compLng & ", " & _
                                 "compLat =" & t.compLat & ", " & _
                                 "memo ='" & SqlText(Trim(.memo)) & "', " & _
                                 "regLng =" & t.regLng & ", " & _
                                 "regLat =" & t.regLat & ", " & _
                                 "regAddr ='" & SqlText(Trim(.regAddr)) & "', " & _
                                 "regSrc =" & t.regSrc & "," & _
                                 "vno='" & SqlText(Trim(.vno)) & "' ," & _
                                  "userType=" & .userType & "," & _
                                 "companyID='" & SqlText(Trim(.companyID)) & "', " & _
                     "cardID='" & SqlText(Trim(.cardID)) & "', " & _
                     "zhiGeZheng='" & SqlText(Trim(.zhiGeZheng)) & "', " & _
                     "jiaShiZhengDir='" & SqlText(Trim(.jiaShiZhengDir)) & "', " & _
                     "xingShiZhengDir='" & SqlText(Trim(.xingShiZhengDir)) & "', " & _
                     "heYingDir='" & SqlText(Trim(.heYingDir)) & "', " & _
                           "yuYueZhengDir='" & SqlText(Trim(.yuYueZhengDir)) & "', " & _
                           "reviewDate='" & .reviewDate & "', " & _
                     "submitDate='" & .submitDate & "', " & _
                     "reviewMan='" & SqlText(Trim(.reviewMan)) & "', " & _
                     "reviewStatus=" & .reviewStatus & ", " & _
                     "reviewSuggestions='" & SqlText(Trim(.reviewSuggestions)) & "'," & _
                 "isEnable='" & .isEnable & "'," & _
                         "devinfo='" & SqlText(Trim(.devinfo)) & "'," & _
                                            "deviceId='" & SqlText(Trim(.deviceId)) & "'" & _
                              " where userID=" & t.userID
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)

            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Update")
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Opens a connection and updates one certificate path; -1 means a connection failure, an
    ''' error, or an unsupported update type.
    ''' </summary>
    Public Function UpdateDirByUserID(dbStr As String, userID As Integer, objDir As String, updateType As EnumTaxiZhengShuUpdateType) As Integer
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateDirByUserID(sqlCon, userID, objDir, updateType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateDirByUserID")
        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Each update type rewrites a single path column for the user, leaving all other columns
    ''' alone.
    ''' </summary>
    Public Function UpdateDirByUserID(sqlCon As IDbConnection, userID As Integer, objDir As String, updateType As EnumTaxiZhengShuUpdateType) As Integer
        Try

            Dim sqlstr As String = ""
            ' The mapping is 行驶证 to xingShiZhengDir, 驾驶证 to jiaShiZhengDir, 人车合影照 to heYingDir and
            ' 网络预约出租车证 to yuYueZhengDir.
            Select Case updateType
                Case EnumTaxiZhengShuUpdateType.行驶证
                    sqlstr = "UPDATE    taxiCallUserinfo  SET xingShiZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID
                Case EnumTaxiZhengShuUpdateType.驾驶证
                    sqlstr = "UPDATE    taxiCallUserinfo  SET  jiaShiZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID

                Case EnumTaxiZhengShuUpdateType.人车合影照
                    sqlstr = "UPDATE    taxiCallUserinfo  SET  heYingDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID

                Case EnumTaxiZhengShuUpdateType.网络预约出租车证
                    sqlstr = "UPDATE    taxiCallUserinfo  SET  yuYueZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID

                ' Any other update type returns -1 before any SQL is sent.
                Case Else
                    Return -1
            End Select
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlstr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateDirByUserID")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Runs every ten minutes on a timer thread and empties only the disabled-driver cache, so the
    ''' next lookup of those phones goes to the database and picks up any change in approval.
    ''' </summary>
    Private Sub clearTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles clearTimer.Elapsed
        disableDriverPhoneHash.Clear()
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '...' literal: O'Neil becomes
    ''' O''Neil. Most callers trim first, which also turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
End Namespace
