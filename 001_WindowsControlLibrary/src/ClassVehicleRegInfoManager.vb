Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleStringHandle
Imports NetLibrary.ModuleSql


''' <summary>
''' Keeps an in-memory cache of vehicle registrations keyed by vehiclesn and reads and writes the
''' VehicleRegInfo and VehicleTmp tables. Most database operations come in pairs. One overload takes
''' a connection string, opens a connection and disposes it through Using, then delegates to the
''' overload that takes an already open IDbConnection. On any exception, both overloads log it and
''' return Nothing, or -1 for statement-executing calls. Callers must treat these as failure values,
''' distinct from an empty list.
''' </summary>
Public Class ClassVehicleRegInfoManager


    '集合对象              
    Private vehicleInfoList As Hashtable = Hashtable.Synchronized(New Hashtable)

    Private vehicleAddtional As String = " and  vehicleRegInfo.vehicleenablestate='true' " & _
                "and (datediff(day,vehicleRegInfo.EndServerTime,GETDATE())<0  " & _
                "or datediff(day,vehicleRegInfo.EndServerTime,vehicleRegInfo.RegisterTime)=0 ) "

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a single-quoted SQL literal. For
    ''' example, a value of O'Neil becomes O''Neil and is stored as O'Neil. Numeric and date fields
    ''' concatenated elsewhere do not pass through this.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Returns a new list built under the cache lock, so callers can iterate it freely while the
    ''' cache changes. The ClassVehicleInfo objects themselves are the same instances held in the
    ''' cache, so mutating them changes the cached entries. The list order follows Hashtable
    ''' enumeration order and is not sorted.
    ''' </summary>
    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        Dim reList As New List(Of ClassVehicleInfo)
        Dim oneCarstate As DictionaryEntry
        SyncLock vehicleInfoList.SyncRoot
            Dim i As IDictionaryEnumerator = vehicleInfoList.GetEnumerator()
            While (i.MoveNext())
                oneCarstate = i.Current
                reList.Add(oneCarstate.Value)
            End While
        End SyncLock
        Return reList
    End Function

    ''' <summary>
    ''' Exposes the live cache rather than a copy. Any caller that enumerates it must lock its
    ''' SyncRoot as this class does.
    ''' </summary>
    Public Function GetVehicleInfoHash() As Hashtable
        Return Me.vehicleInfoList
    End Function

    Public Function GetVehicleInfoCout() As Integer
        Return Me.vehicleInfoList.Count
    End Function

    ''' <summary>
    ''' Removes by the object's vehiclesn, the same key used when the object was stored. A vehicle
    ''' that is not cached is ignored.
    ''' </summary>
    Public Sub Remove(v As ClassVehicleInfo)
        If Me.vehicleInfoList.ContainsKey(v.vehiclesn) Then Me.vehicleInfoList.Remove(v.vehiclesn)
    End Sub
    ''' <summary>
    ''' Integer-key variant. It only matches entries whose stored key compares equal to the boxed
    ''' Integer vsn.
    ''' </summary>
    Public Sub Remove(vsn As Integer)
        If Me.vehicleInfoList.ContainsKey(vsn) Then Me.vehicleInfoList.Remove(vsn)
    End Sub

    Public Function GetDisableCarList(dbStr As String, carsListStr As String, carriersListStr As String) As List(Of ClassVehicleInfo)
        ' Opens a dedicated connection for the query and closes it on exit. Returns Nothing if
        ' opening fails or the inner overload fails.
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetDisableCarList(conn, carsListStr, carriersListStr)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetDisableCarList" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Public Function GetDisableCarList(sqlCon As IDbConnection, carsListStr As String, carriersListStr As String) As List(Of ClassVehicleInfo)
        Try
            ' Starts from all rows whose enable state is 0, i.e. disabled vehicles. Each optional
            ' filter below is appended with AND, so supplying both restricts to vehicles matching
            ' both lists.
            Dim sqlStr = "select * from vehiclereginfo where vehicleenableState=0"

            Dim carsStr = GetSQLStatementsSplitWithComma(carsListStr)
            ' The vehicle-number filter is added only when the helper yields non-empty text. An
            ' empty carsListStr therefore leaves vehicle numbers unrestricted rather than matching
            ' nothing.
            If carsStr.Length > 0 Then
                sqlStr = sqlStr + " and vehicleNo in (" & carsStr & ")"
            End If

            Dim carriersStr = GetSQLStatementsSplitWithComma(carriersListStr)
            ' The same rule applies to the carriers filter, which is matched against the
            ' ProductModel column.
            If carriersStr.Length > 0 Then
                sqlStr = sqlStr + " and productModel in (" & carriersStr & ")"
            End If

            Dim vList = New List(Of ClassVehicleInfo)
            Using reader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetDisableCarList")
                While reader.Read()
                    Dim vehicleInfo As ClassVehicleInfo = GetVehicleInfoFromReader(reader)
                    ' Rows that fail mapping come back as Nothing from GetVehicleInfoFromReader
                    ' and are skipped. The result can be shorter than the row count.
                    If vehicleInfo IsNot Nothing Then vList.Add(vehicleInfo)
                End While

            End Using
            ' No rows gives an empty list, while an exception gives Nothing.
            Return vList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetDisableCarList" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Public Function UpdateVehicleInfo(vi As ClassVehicleInfo, csn As Integer, dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                ' The connection is disposed by Using after the inner call returns. A return value
                ' of -1 means the open or the update threw.
                Return UpdateVehicleInfo(vi, csn, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")
        End Try
        Return -1
    End Function
    Public Function UpdateVehicleInfo(vi As ClassVehicleInfo, csn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String = String.Empty
            With vi
                ' Maps properties to columns the same way the readers do in reverse: GongSi to
                ' ProductModel, CheJiaoHao to VehicleModel, OwnerId to OwnerPhone2 and FaDongJiHao
                ' to OwnerPhone3. Keep both sides in step when adding a column. String fields are
                ' escaped with SqlText. VehicleType, the dates, the charge, the oil values and
                ' VehicleEnableState are concatenated in their default string form. The row is
                ' chosen solely by vi.vehiclesn.
                sqlStr = "UPDATE    VehicleRegInfo " & _
          "SET ProductModel = '" & SqlText(.GongSi) & _
          "', SimNO = '" & SqlText(.SimNo) & _
          "', VehicleNO = '" & SqlText(.VehicleNO) & _
          "', VehicleType = '" & .VehicleType & _
          "', VehicleModel = '" & SqlText(.CheJiaoHao) & _
          "', Owner = '" & SqlText(.Owner) & _
          "', OwnerAddress = '" & SqlText(.OwnerAddress) & _
          "', OwnerMobileTelephone = '" & SqlText(.OwnerMobileTelephone) & _
          "', OwnerPhone1 = '" & SqlText(.OwnerPhone1) & _
          "',OwnerPhone2 = '" & SqlText(.OwnerId) & _
          "', OwnerPhone3 = '" & SqlText(.FaDongJiHao) & _
          "', RegisterTime = '" & .RegisterTime & _
          "', EndServerTime = '" & .endSerVerTime & _
          "',ServerCharge = " & .SerVerCharge & _
          ", QueryPWD = '" & SqlText(.QueryPwd) & _
          "', EmptyCostOil =" & .emptyCostOil & _
          ", HalfCostOil = " & .halfCostOil & _
          ", FullCostOil = " & .fullCostOil & _
          ", VehicleEnableState = '" & vi.VehicleEnableState & _
          "' WHERe vehiclesn = " & vi.vehiclesn
            End With

            ' Returns whatever SqlExecuteNonQuery reports for the statement, or -1 if building or
            ' executing it threw.
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")
        End Try
        Return -1
    End Function

    Public Function GetVehicleInfoByVsn(vsn As Integer, dbStr As String, forceUpdateFromDB As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            ' Cache first: a cached entry is returned unless forceUpdateFromDB is set, and no
            ' database connection is opened in that case.
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(vsn)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                vi = GetVehicleInfoFromDB(conn, vsn, csn)
                If vi IsNot Nothing Then
                    ' A database hit overwrites or adds the cache entry under the key from the
                    ' loaded record. Later cache lookups therefore return this fresh object. If
                    ' the database has no such row, Nothing is returned and any existing cached
                    ' entry is left in place.
                    Me.vehicleInfoList(vi.vehiclesn) = vi
                    Return vi
                End If
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same cache-then-database logic as the connection-string overload, but it uses the caller's
    ''' open connection and leaves it open.
    ''' </summary>
    Public Function GetVehicleInfoByVsn(vsn As Integer, sqlCon As IDbConnection, forceUpdateFromDB As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(vsn)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            vi = GetVehicleInfoFromDB(sqlCon, vsn, csn)
            If vi IsNot Nothing Then
                Me.vehicleInfoList(vi.vehiclesn) = vi
                Return vi
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoByVno(vno As String, sqlCon As IDbConnection, forceUpdateFromDB As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            ' The cache is searched by comparing VehicleNO exactly. The database query in
            ' GetVehicleInfoFromDBByVno trims vno first, so " ABC " can miss the cache yet still
            ' be found in the database.
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            vi = GetVehicleInfoFromDBByVno(sqlCon, vno, csn)
            If vi IsNot Nothing Then
                ' The cache is keyed by vehiclesn even when the lookup was by vehicle number. A
                ' vehicle found this way becomes reachable through the vsn lookups too.
                Me.vehicleInfoList(vi.vehiclesn) = vi
                Return vi
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string variant of the lookup above. It opens a connection only when the cache
    ''' cannot answer or a refresh is forced.
    ''' </summary>
    Public Function GetVehicleInfoByVno(vno As String, dbStr As String, forceUpdateFromDB As Boolean, csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If Not forceUpdateFromDB AndAlso vi IsNot Nothing Then
                Return vi
            End If
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                vi = GetVehicleInfoFromDBByVno(conn, vno, csn)
                If vi IsNot Nothing Then
                    Me.vehicleInfoList(vi.vehiclesn) = vi
                    Return vi
                End If
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Scans every cached value under the lock and returns the first whose VehicleNO equals vno.
    ''' With duplicates the match depends on Hashtable order. The Return inside SyncLock still
    ''' releases the lock.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoListVno(vno As String) As ClassVehicleInfo
        Try
            SyncLock Me.vehicleInfoList.SyncRoot
                Dim thisVi As ClassVehicleInfo
                For Each thisVi In Me.vehicleInfoList.Values
                    If thisVi.VehicleNO = vno Then
                        Return thisVi
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoIndexFromInfoListVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear scan comparing each entry's vehiclesn rather than an indexed key lookup, so its cost
    ''' grows with the cache size. Returns Nothing when no entry matches.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoList(vsn As Integer) As ClassVehicleInfo
        Try
            SyncLock Me.vehicleInfoList.SyncRoot
                Dim thisVi As ClassVehicleInfo
                For Each thisVi In Me.vehicleInfoList.Values
                    If thisVi.vehiclesn = vsn Then
                        Return thisVi
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoIndexFromInfoList")
        End Try
        Return Nothing
    End Function

    Public Function DeleteVehicleInfoTmp(dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return DeleteVehicleInfoTmp(conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleInfoTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Empties the VehicleTmp staging table in one statement and returns the SqlExecuteNonQuery
    ''' result, or -1 on failure.
    ''' </summary>
    Public Function DeleteVehicleInfoTmp(sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String = "truncate table vehicleTmp"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleInfoTmp")
        End Try
        Return -1
    End Function

    Public Function GetVehicleInfoTmpListFromDB(dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetVehicleInfoTmpListFromDB(conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoTmpListFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every VehicleTmp row with the same column mapping as VehicleRegInfo, plus the extra
    ''' oprState column. VehicleTmp must therefore carry all the columns GetVehicleInfoFromReader
    ''' reads.
    ''' </summary>
    Public Function GetVehicleInfoTmpListFromDB(sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try
            Dim sqlStr = "SELECT * " & _
               "FROM   VehicleTmp"

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleInfoTmpListFromDB")
                sqlStr = Nothing
                Dim viList As New List(Of ClassVehicleInfo)
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        ' Read directly without a DBNull check. A null oprState throws, and the
                        ' whole call then returns Nothing instead of a partial list.
                        vi.OprState = dataReader("oprState")
                        viList.Add(vi)
                    End If
                End While
                Return viList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoTmpListFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one vehicle by vehiclesn. The csn parameter does not take part in the query.
    ''' </summary>
    Public Function GetVehicleInfoFromDB(sqlCon As IDbConnection, vsn As Integer, csn As Integer) As ClassVehicleInfo
        Try
            Dim sqlStr = "SELECT  * " & _
                "FROM   VehicleRegInfo " & _
                " where vehiclesn=" & vsn

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleInfoFromDB")
                sqlStr = Nothing
                ' Returns the first row that maps successfully. It keeps reading past rows whose
                ' mapping returned Nothing, and returns Nothing if no row maps.
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        Return vi
                    End If
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDB")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoFromDBByVnoLike(sqlCon As IDbConnection, vno As String, csn As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Substring match on the trimmed vehicle number: "12" matches any number containing
            ' 12. A % or _ inside vno keeps its LIKE wildcard meaning because SqlText only escapes
            ' quotes.
            Dim sqlStr = "SELECT  * FROM   VehicleRegInfo " & _
                " where vehicleno like '%" & SqlText(Trim(vno)) & "%'"
            ' The log tag passed here is the exact-match method's name, so log entries from this
            ' query carry that label.
            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleInfoFromDBByVno")
                sqlStr = Nothing
                Dim viList As New List(Of ClassVehicleInfo)
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        viList.Add(vi)
                    End If
                End While
                ' Results are not added to the cache, unlike the GetVehicleInfoByVno path.
                Return viList
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the LIKE search. Returns Nothing on any failure.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVnoLike(dbStr As String, vno As String, csn As Integer) As List(Of ClassVehicleInfo)
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetVehicleInfoFromDBByVnoLike(conn, vno, csn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact, trimmed, case handling as defined by the database collation. Returns the first
    ''' mappable row or Nothing.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(sqlCon As IDbConnection, vno As String, csn As Integer) As ClassVehicleInfo
        Try
            Dim sqlStr = "SELECT * FROM   VehicleRegInfo " & _
                " where vehicleno='" & SqlText(Trim(vno)) & "'"

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleInfoFromDBByVno")
                sqlStr = Nothing
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        Return vi
                    End If
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for the exact-number lookup. Nothing means either not found or
    ''' failed.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(dbStr As String, vno As String, csn As Integer) As ClassVehicleInfo
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetVehicleInfoFromDBByVno(conn, vno, csn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns all vehicles of one center. This wrapper owns the connection it opens.
    ''' </summary>
    Public Function GetVehicleListByCentersn(centerSn As Integer, db As String) As List(Of ClassVehicleInfo)
        Try
            Using conn As IDbConnection = GetIDbConntion(db)
                conn.Open()
                Return GetVehicleListByCentersn(centerSn, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Filters on centersn and sorts by vehicleno ascending. The result order is stable across
    ''' calls, unlike the cache-based list.
    ''' </summary>
    Public Function GetVehicleListByCentersn(centerSn As Integer, sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try
            Dim viList As New List(Of ClassVehicleInfo)
            Dim sqlStr_OrderBy = " order by vehicleno asc "
            Dim sqlStr = "SELECT  * " & _
               "FROM   VehicleRegInfo  where centersn=" & centerSn

            sqlStr = sqlStr + sqlStr_OrderBy

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleListByCentersn")
                sqlStr = Nothing
                sqlStr_OrderBy = Nothing
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        viList.Add(vi)
                    End If
                End While
                Return viList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetAllVehicleList(db As String) As List(Of ClassVehicleInfo)
        Try
            Using conn As IDbConnection = GetIDbConntion(db)
                conn.Open()
                Return GetAllVehicleList(conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetAllVehicleList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every VehicleRegInfo row, sorted by vehicleno, without touching the cache.
    ''' </summary>
    Public Function GetAllVehicleList(sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try
            Dim viList As New List(Of ClassVehicleInfo)
            Dim sqlStr_OrderBy = " order by vehicleno asc "
            Dim sqlStr = "SELECT  * " & _
               "FROM   VehicleRegInfo "

            sqlStr = sqlStr + sqlStr_OrderBy

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetAllVehicleList")
                sqlStr = Nothing
                sqlStr_OrderBy = Nothing
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        viList.Add(vi)
                    End If
                End While
                Return viList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetAllVehicleList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Finds the user's center through UserInfo and returns all vehicles of that center, sorted by
    ''' vehicle number. Each vehicle appears once per UserInfo row that matches the name and center,
    ''' so duplicate user rows repeat vehicles. An unknown user gives an empty list.
    ''' </summary>
    Public Function GetVehicleListByUsername(userName As String, sqlCon As IDbConnection) As List(Of ClassVehicleInfo)
        Try
            Dim viList As New List(Of ClassVehicleInfo)
            Dim sqlStr_OrderBy = " order by VehicleRegInfo.vehicleno asc "

            Dim sqlStr = "SELECT VehicleRegInfo.* FROM  VehicleRegInfo INNER JOIN  UserInfo ON VehicleRegInfo.centersn = UserInfo.Centersn where UserInfo.UserName='" + SqlText(userName) + "'"

            sqlStr = sqlStr + sqlStr_OrderBy

            Using dataReader As IDataReader = SqlGetReader(sqlCon, sqlStr, "GetVehicleListByUsername")
                sqlStr = Nothing
                sqlStr_OrderBy = Nothing
                While dataReader.Read
                    Dim vi As ClassVehicleInfo = GetVehicleInfoFromReader(dataReader)
                    If vi IsNot Nothing Then
                        viList.Add(vi)
                    End If
                End While
                Return viList
            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the user-based list. Returns Nothing on any failure.
    ''' </summary>
    Public Function GetVehicleListByUsername(userName As String, dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return GetVehicleListByUsername(userName, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' DataRow counterpart of GetVehicleInfoFromReader. It differs in two ways: it never fills
    ''' MemoInfo, and it reads ServerCharge through isIntDbNull before widening to Decimal, so any
    ''' fractional part depends on that helper. vehiclesn is read without a null check, and a
    ''' failure there returns Nothing.
    ''' </summary>
    Public Function GetVehicleInfoFromPRow(prow As DataRow) As ClassVehicleInfo
        Try
            Dim vi As New ClassVehicleInfo
            With vi
                .vehiclesn = prow("vehiclesn")
                .GongSi = isStrDbNull(prow, "ProductModel")
                .SimNo = isStrDbNull(prow, "SimNO")
                .VehicleNO = isStrDbNull(prow, "VehicleNO")
                .VehicleType = isVtypeDbNull(prow)
                .CheJiaoHao = isStrDbNull(prow, "VehicleModel")
                .Owner = isStrDbNull(prow, "Owner")

                ' VB string comparison treats Nothing and "" as equal, so both a null and an empty
                ' Owner fall into the first case and skip splitting.
                Select Case .Owner
                    Case Nothing
                    Case Else
                        ' Owner may pack several values separated by '*'. The first part is always
                        ' the owner name, part 1 is ignored, and parts 2 and 3 become model and
                        ' colour. For example, "A*B*C*D" gives Owner A, CarModel C and CarColor D,
                        ' while "A*B" gives only Owner A.
                        If .Owner.Contains("*") = True Then
                            Dim listArray = .Owner.Split("*")
                            .Owner = listArray(0)
                            If listArray.Length > 3 Then
                                .CarModel = listArray(2)
                                .CarColor = listArray(3)
                            End If

                        End If
                End Select

                .OwnerAddress = isStrDbNull(prow, "OwnerAddress")
                .OwnerMobileTelephone = isStrDbNull(prow, "OwnerMobileTelephone")
                .OwnerPhone1 = isStrDbNull(prow, "OwnerPhone1")
                ' The column names do not match the property names: OwnerPhone2 feeds OwnerId and
                ' OwnerPhone3 feeds FaDongJiHao. UpdateVehicleInfo and InsertVehicle write them
                ' back to the same columns.
                .OwnerId = isStrDbNull(prow, "OwnerPhone2")
                .FaDongJiHao = isStrDbNull(prow, "OwnerPhone3")

                .QueryPwd = isStrDbNull(prow, "QueryPWD")
                .RegisterTime = isDateDbNull(prow, "RegisterTime")
                .endSerVerTime = isDateDbNull(prow, "EndServerTime")
                .SerVerCharge = CType(isIntDbNull(prow, "ServerCharge"), Decimal)
                .emptyCostOil = isDecimalDbNull(prow, "EmptyCostOil")
                .halfCostOil = isDecimalDbNull(prow, "HalfCostOil")
                .fullCostOil = isDecimalDbNull(prow, "FullCostOil")
                .VehicleEnableState = isBooleanDbNull(prow, "VehicleEnableState")
            End With
            Return vi
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared so other classes can map rows without an instance. It is used by every reader-based
    ''' query here, so a column change must be reflected in UpdateVehicleInfo and InsertVehicle as
    ''' well.
    ''' </summary>
    Public Shared Function GetVehicleInfoFromReader(reader As IDataReader) As ClassVehicleInfo
        Try
            Dim vi As New ClassVehicleInfo
            With vi
                .vehiclesn = reader("vehiclesn")
                .GongSi = isStrDbNull(reader, "ProductModel")
                .SimNo = isStrDbNull(reader, "SimNO")
                .VehicleNO = isStrDbNull(reader, "VehicleNO")
                .VehicleType = isVtypeDbNull(reader)
                .CheJiaoHao = isStrDbNull(reader, "VehicleModel")
                .Owner = isStrDbNull(reader, "Owner")
                ' Nothing and an empty Owner both match this first case, so they are left
                ' unchanged.
                Select Case .Owner
                    Case Nothing
                    Case Else
                        ' Splits the packed Owner on '*'. For example, "A*B*C*D*E" yields Owner A,
                        ' CarModel C, CarColor D and MemoInfo E. With only four parts MemoInfo
                        ' stays unset, and with fewer than four only Owner is replaced.
                        If .Owner.Contains("*") = True Then
                            Dim listArray = .Owner.Split("*")
                            .Owner = listArray(0)
                            If listArray.Length > 3 Then
                                .CarModel = listArray(2)
                                .CarColor = listArray(3)
                            End If

                            If listArray.Length > 4 Then
                                .MemoInfo = listArray(4)
                            End If
                        End If
                End Select
                .OwnerAddress = isStrDbNull(reader, "OwnerAddress")
                .OwnerMobileTelephone = isStrDbNull(reader, "OwnerMobileTelephone")
                .OwnerPhone1 = isStrDbNull(reader, "OwnerPhone1")
                .OwnerId = isStrDbNull(reader, "OwnerPhone2")
                .FaDongJiHao = isStrDbNull(reader, "OwnerPhone3")
                .QueryPwd = isStrDbNull(reader, "QueryPWD")
                .RegisterTime = isDateDbNull(reader, "RegisterTime")
                .endSerVerTime = isDateDbNull(reader, "EndServerTime")
                ' ServerCharge is read as Decimal here, while the DataRow version goes through an
                ' integer helper.
                .SerVerCharge = isDecimalDbNull(reader, "ServerCharge")
                .emptyCostOil = isDecimalDbNull(reader, "EmptyCostOil")
                .halfCostOil = isDecimalDbNull(reader, "HalfCostOil")
                .fullCostOil = isDecimalDbNull(reader, "FullCostOil")
                .VehicleEnableState = isBooleanDbNull(reader, "VehicleEnableState")
            End With
            ' Only a fully mapped object is returned. Any column read that throws makes the caller
            ' receive Nothing, and the list-building loops then skip that row.
            Return vi
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes by primary serial number without touching the cache; callers should also use Remove
    ''' to keep the cache consistent. Returns -1 on failure.
    ''' </summary>
    Public Function DeleteVehicleByVsn(vsn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String = "DELETE FROM VehicleRegInfo WHERE     VehicleSN =  " & vsn
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function


    Public Function DeleteVehicleByVsn(vsn As Integer, dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return DeleteVehicleByVsn(vsn, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row whose vehicleno equals vno exactly, with no trimming, unlike the lookups.
    ''' The cache is left unchanged.
    ''' </summary>
    Public Function DeleteVehicleByVno(vno As String, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String = "DELETE FROM VehicleRegInfo WHERE     vehicleno = '" & SqlText(vno) & "'"
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVno")
        End Try
        Return -1
    End Function




    Public Function DeleteVehicleByVno(vno As String, dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return DeleteVehicleByVno(vno, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVno")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts a new row for center csn. RegisterTime is set to now, and EndServerTime to exactly
    ''' one year later, both in invariant "yyyy-MM-dd HH:mm:ss" format. vi.RegisterTime and
    ''' vi.endSerVerTime are ignored, and VehicleEnableState is always written as True. Numeric
    ''' fields are sent as quoted literals and converted by the database. The new row's vehiclesn is
    ''' not read back, and vi is not cached.
    ''' </summary>
    Public Function InsertVehicle(vi As ClassVehicleInfo, csn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim sqlStr As String = String.Empty
            With vi
                sqlStr = "INSERT INTO VehicleRegInfo  (centersn, ProductModel, SimNO, VehicleNO, VehicleType, " & _
                        "VehicleModel, Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, " & _
                        "OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, QueryPWD, EmptyCostOil, HalfCostOil, " & _
                        "FullCostOil, VehicleEnableState) " & _
                        "VALUES (" & csn & _
                        ",'" & SqlText(.GongSi) & _
                        "','" & SqlText(.SimNo) & _
                        "','" & SqlText(.VehicleNO) & _
                        "','" & .VehicleType & _
                        "','" & SqlText(.CheJiaoHao) & _
                        "','" & SqlText(.Owner) & _
                        "','" & SqlText(.OwnerAddress) & _
                        "','" & SqlText(.OwnerMobileTelephone) & _
                        "','" & SqlText(.OwnerPhone1) & _
                        "','" & SqlText(.OwnerId) & _
                        "','" & SqlText(.FaDongJiHao) & _
                        "','" & Now().ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & _
                        "','" & DateAdd(DateInterval.Year, 1, Now()).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & _
                        "','" & .SerVerCharge & _
                        "','" & SqlText(.QueryPwd) & _
                        "','" & .emptyCostOil & _
                        "','" & .halfCostOil & _
                        "','" & .fullCostOil & _
                        "','" & True & "')"
            End With
            ' Returns the SqlExecuteNonQuery result, or -1 if building or executing the insert
            ' threw.
            Return SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the insert. A return of -1 covers both a failed
    ''' open and a failed insert.
    ''' </summary>
    Public Function InsertVehicle(vi As ClassVehicleInfo, csn As Integer, dbStr As String) As Integer
        Try
            Using conn As IDbConnection = GetIDbConntion(dbStr)
                conn.Open()
                Return InsertVehicle(vi, csn, conn)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function
End Class
