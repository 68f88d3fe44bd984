' Keeps an in-memory copy of the door device settings for one organization code and reads and
' writes the doorDeviceSetting table. Init stores the connection string, organization code and
' refresh period, restarts the timer, and loads that code's rows into the cached list. Each timer
' tick calls Init again with the stored values. GetDDSList, GetDDSByIpPort and GetDDSTableList
' answer only from that cache, while the query, Insert, Update and Delete methods go to the
' database. Most database operations come in pairs: a dbStr overload opens a connection and hands
' it to the IDbConnection overload, and both log exceptions and return -1 or Nothing instead of
' throwing.
Imports CommonDll.ClassMyLog
Imports System.Data.SqlClient
Imports System.Timers

Public Class ClassDoorDeviceSettingManager
    Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting)
    ''' <summary>
    ''' Cached rows for _orgCode. Init assigns a new list here rather than changing the existing
    ''' one, so a list already handed out by GetDDSTableList keeps its old contents after a refresh.
    ''' </summary>
    Private ddsTableList As New List(Of ClassDoorDeviceSetting)
    Private _dbStr As String = ""
    Private _orgCode As String = ""
    ''' <summary>
    ''' Refresh period in minutes. Init multiplies it by 60000 to get the timer interval in
    ''' milliseconds.
    ''' </summary>
    Private _syncTime As Integer = 30
    ''' <summary>
    ''' WithEvents makes the Handles clause follow whichever timer is assigned here, so each new
    ''' timer created by Init gets syncTimer_Elapsed attached.
    ''' </summary>
    Private WithEvents syncTimer As System.Timers.Timer
    Public Function GetDDSTableList() As List(Of ClassDoorDeviceSetting)
        ' Returns the cached list itself, not a copy, so changes a caller makes to it show up in
        ' GetDDSList and GetDDSByIpPort until the next refresh.
        Return ddsTableList
    End Function

    Public Sub Init(dbStr As String, orgCode As String, Optional syncTime As Integer = 30)
        _dbStr = dbStr
        _orgCode = orgCode
        _syncTime = syncTime
        ' The old timer is disposed first so that it stops raising Elapsed; without this, each
        ' Init would leave one more timer running.
        If syncTimer IsNot Nothing Then
            syncTimer.Dispose()
        End If
        syncTimer = New System.Timers.Timer
        With syncTimer
            ' For example, syncTime 30 gives 1,800,000 ms. A value of 0 or less gives an interval
            ' that Timer rejects with an ArgumentException, and Init does not catch it.
            .Interval = 60000 * syncTime
            .Start()
        End With

        ' Loading happens after the timer has started. GetListByOrgCode returns Nothing only when
        ' it fails, so a failed load keeps the previous list, while a successful load with no rows
        ' replaces it with an empty list.
        Dim dds = GetListByOrgCode(dbStr, orgCode)
        If dds IsNot Nothing Then
            ddsTableList = dds
        End If

    End Sub


    ''' <summary>
    ''' Runs on a thread-pool thread. Init is called with the stored syncTime, so the interval is
    ''' kept across refreshes, and each refresh replaces the timer.
    ''' </summary>
    Private Sub syncTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        ' Re-reading the database here is what keeps the cache current, because GetDDSList and the
        ' other cache lookups never query the database themselves.
        Init(_dbStr, _orgCode, _syncTime)
    End Sub


    '使用Linq的 sql語法,從list 選出符合特定條件的物件
    Public Function GetDDSList(doorName As String, doorType As EnumDoorType, devicePosition As EnumDoorDevicePosition, deviceType As EnumDoorDeviceType, orgCode As String) As List(Of ClassDoorDeviceSetting)
        ' All five fields must match exactly. Unlike GetListBy, this treats 所有门, 所有位置 and 所有设备 as
        ' ordinary values rather than wildcards, and an empty doorName matches only empty names.
        ' No match gives an empty list, not Nothing.
        Return (From dds As ClassDoorDeviceSetting In ddsTableList
               Where
               dds.doorName = doorName And
               dds.doorType = doorType And
               dds.devicePosition = devicePosition And
               dds.deviceType = deviceType And
               dds.orgCode = orgCode
               Select dds
               ).ToList
    End Function
    Public Function GetDDSByIpPort(ip As String) As ClassDoorDeviceSetting
        ' Only ip is compared, and port plays no part. When several cached rows share an ip, the
        ' first one in list order wins, which is the order the rows were read.
        Dim dds = (From m As ClassDoorDeviceSetting In ddsTableList
                          Where m.ip = ip
                          Select m
                          ).ToList
        If dds.Count > 0 Then
            Return dds(0)
        Else
            Return Nothing
        End If
    End Function


    Public Function Delete(dbStr As String, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Delete
        Try
            ' The Using block closes the connection after the inner call returns, including on the
            ' early Return.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' An exception here yields -1, the same as the dbStr overload.
    ''' </summary>
    Public Function Delete(sqlCon As IDbConnection, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Delete
        Try
            Dim sqlStr As String
            ' Only t.sn identifies the row, and the other fields of t are ignored. If t is
            ' Nothing, the exception is raised inside the Try and so also yields -1.
            sqlStr = String.Format("delete from doorDeviceSetting where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Forwards to DeleteBySn, which deletes by sn in the same way Delete does with
                ' t.sn.
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).DeleteByFlag
        Try
            Dim sqlStr As String
            ' sn is an Integer, so it goes into the statement as plain digits with no quoting.
            sqlStr = String.Format("delete from doorDeviceSetting where sn={0}", sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassDoorDeviceSetting Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassDoorDeviceSetting Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByDeviceId(dbStr As String, deviceId As String) As ClassDoorDeviceSetting Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByDeviceId(sqlCon, deviceId)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetClassByDeviceId")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByDeviceId(sqlCon As IDbConnection, deviceId As String) As ClassDoorDeviceSetting Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetClassByFlag
        Try
            Dim sqlStr As String
            ' Trim strips surrounding spaces so padded input still matches a stored id. Each
            ' single quote is doubled so it stays inside the SQL string literal; for example, O'1
            ' is written as 'O''1'.
            sqlStr = String.Format("select * from doorDeviceSetting where deviceId='{0}'", Trim(deviceId).Replace("'", "''"))
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassDoorDeviceSettingManager_ GetClassByDeviceId")
                ' The loop body returns on the first row, so only the first row read is used. If
                ' several rows share a deviceId, the database decides which comes first because
                ' the query has no ORDER BY. No rows, or a first row that fails to map, gives
                ' Nothing.
                While reader.Read = True
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetClassByDeviceId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Column names must match the table. Each value is converted implicitly to its property type,
    ''' including the integer columns into the three enum types. A missing column or a DBNull or
    ''' unconvertible value throws, is logged, and gives Nothing, and the list builders then skip
    ''' that row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassDoorDeviceSetting Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetClassFromReader
        Try
            Return New ClassDoorDeviceSetting With {
                .createDate = r("createDate"),
                .deviceId = r("deviceId"),
                .devicePosition = r("devicePosition"),
                .deviceType = r("deviceType"),
                .doorName = r("doorName"),
                .doorType = r("doorType"),
                .ip = r("ip"),
                .orgCode = r("orgCode"),
                .port = r("port"),
                .sn = r("sn")
            }

        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassDoorDeviceSetting) Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As List(Of ClassDoorDeviceSetting) Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassDoorDeviceSetting) Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassDoorDeviceSetting) Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).GetListByFlag
        Try
            Dim sqlStr As String
            sqlStr = String.Format("select * from doorDeviceSetting where orgCode='{0}'", Trim(orgCode).Replace("'", "''"))
            ' An empty list means the query ran but found no rows, while Nothing is reserved for
            ' failures; Init relies on that difference.
            Dim t As New List(Of ClassDoorDeviceSetting)
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassDoorDeviceSettingManager_ GetListByOrgCode")
                While reader.Read = True
                    Dim f As ClassDoorDeviceSetting = GetClassFromReader(reader)
                    ' A row that fails to map is dropped, and the remaining rows are still read.
                    If f IsNot Nothing Then
                        t.Add(f)
                    End If
                End While
            End Using
            Return t
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(dbStr As String, doorName As String, doorType As EnumDoorType, devicePosition As EnumDoorDevicePosition, deviceId As String, deviceType As EnumDoorDeviceType, orgCode As String) As List(Of ClassDoorDeviceSetting)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListBy(sqlCon, doorName, doorType, devicePosition, deviceId, deviceType, orgCode)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetListBy")
        End Try
        Return Nothing
    End Function

    Public Function GetListBy(sqlCon As IDbConnection, doorName As String, doorType As EnumDoorType, devicePosition As EnumDoorDevicePosition, deviceId As String, deviceType As EnumDoorDeviceType, orgCode As String) As List(Of ClassDoorDeviceSetting)
        Try
            Dim sqlStr As String = String.Format("select * from doorDeviceSetting ")

            ' A condition is added only when it narrows the result: a string field that is
            ' non-empty after Trim, or an enum that is not its 所有门, 所有位置 or 所有设备 member.
            Dim str As New List(Of String)
            ' Trim also turns a Nothing string into an empty one, so passing Nothing works the
            ' same as giving no filter for that field.
            doorName = Trim(doorName)
            deviceId = Trim(deviceId)
            orgCode = Trim(orgCode)

            If doorName.Length > 0 Then
                str.Add(String.Format(" doorName='{0}' ", doorName.Replace("'", "''")))
            End If
            If deviceId.Length > 0 Then
                str.Add(String.Format(" deviceId='{0}' ", deviceId.Replace("'", "''")))
            End If
            If orgCode.Length > 0 Then
                str.Add(String.Format(" orgCode='{0}' ", orgCode.Replace("'", "''")))
            End If

            ' The enums are converted to Integer before formatting because String.Format writes an
            ' enum's name rather than its number, and the query compares numbers.
            Dim iDoorType As Integer = doorType
            Dim iDevicePosition As Integer = devicePosition
            Dim iDeviceType As Integer = deviceType

            If doorType <> EnumDoorType.所有门 Then
                str.Add(String.Format(" doorType={0} ", iDoorType))
            End If
            If devicePosition <> EnumDoorDevicePosition.所有位置 Then
                str.Add(String.Format(" devicePosition={0} ", iDevicePosition))
            End If
            If deviceType <> EnumDoorDeviceType.所有设备 Then
                str.Add(String.Format(" deviceType={0} ", iDeviceType))
            End If

            ' Example: doorName "Gate 1" with blank deviceId and orgCode, 所有门, 所有位置 and one
            ' specific deviceType gives two conditions, doorName='Gate 1' and deviceType=n, where
            ' n is that member's integer value.
            Dim strWhere = String.Join(" and ", str)

            ' With no conditions, the WHERE clause is left out and every row in the table is
            ' returned, across all organization codes.
            If str.Count > 0 Then
                sqlStr = String.Format(" {0} where {1} ", sqlStr, strWhere)
            End If

            Dim t As New List(Of ClassDoorDeviceSetting)
            Using reader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassDoorDeviceSettingManager_ GetListBy")
                While reader.Read = True
                    Dim f As ClassDoorDeviceSetting = GetClassFromReader(reader)
                    If f IsNot Nothing Then
                        t.Add(f)
                    End If
                End While
            End Using
            Return t
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ GetListBy")
        End Try
        Return Nothing
    End Function


    Public Function Insert(dbStr As String, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Insert
        Try
            With t
                ' Converted to Integer so the values go into the SQL as numbers, since
                ' String.Format would otherwise write the enum names.
                Dim doorTypeId As Integer = .doorType
                Dim devicePositionId As Integer = .devicePosition
                Dim deviceTyoeId As Integer = .deviceType

                ' sn is not in the column list, so the stored row's sn is never taken from t.
                ' createDate comes from the current time, not from t.createDate, and the
                ' invariant-culture format keeps the date text the same whatever the thread's
                ' culture.
                Dim sqlStr As String = String.Format("INSERT INTO doorDeviceSetting " _
                    & " ( doorName, doorType, devicePosition, deviceId, deviceType, ip, port, orgCode, createDate) " _
                    & " VALUES ('{0}',{1},{2},'{3}',{4},'{5}',{6},'{7}','{8}')",
                    Trim(.doorName).Replace("'", "''"),
                    doorTypeId,
                    devicePositionId,
                    Trim(.deviceId).Replace("'", "''"),
                    deviceTyoeId,
                    Trim(.ip).Replace("'", "''"),
                    .port,
                    Trim(.orgCode).Replace("'", "''"),
                    Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                ' Returns whatever SqlExecuteNonQuery reports for the statement, while the -1 from
                ' the catch marks a failure.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassDoorDeviceSetting) As Integer Implements InterfaceSqlCommon(Of ClassDoorDeviceSetting).Update
        Try
            With t
                Dim doorTypeId As Integer = .doorType
                Dim devicePositionId As Integer = .devicePosition
                Dim deviceTyoeId As Integer = .deviceType
                ' Every column is overwritten from t, and createDate is reset to the current time
                ' on each update, so it records the last write rather than the first. Only the row
                ' whose sn equals t.sn is changed; with the default sn of -1, the condition is
                ' sn=-1.
                Dim sqlStr As String = String.Format("UPDATE doorDeviceSetting " _
                    & " SET doorName ='{0}', doorType ={1}, devicePosition ={2}, deviceId ='{3}', deviceType ={4}, ip ='{5}', port ={6}, orgCode ='{7}', createDate ='{8}'" _
                    & " where sn={9}",
                    Trim(.doorName).Replace("'", "''"),
                    doorTypeId,
                    devicePositionId,
                    Trim(.deviceId).Replace("'", "''"),
                    deviceTyoeId,
                    Trim(.ip).Replace("'", "''"),
                    .port,
                    Trim(.orgCode).Replace("'", "''"),
                    Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture),
                    .sn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            WriteException(ex, , "ClassDoorDeviceSettingManager_ Update")
        End Try
        Return -1
    End Function


End Class
