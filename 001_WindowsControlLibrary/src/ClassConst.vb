' Keeps the virtual device table in memory and wraps its SQL reads and writes. Each database
' method comes in a pair. The overload taking a connection string opens a connection, calls the
' IDbConnection overload and disposes the connection on return. Both overloads log any exception
' and return Nothing for reads or -1 for writes. Init only stores the connection string and
' creates the hour timer, so the cached list and vehicle-number hash stay empty until ReInit runs,
' either called directly or from the timer's TimeArrial event. Every read method turns rows into
' ClassVirtualDevice objects through GetClassFromReader.
Imports NetLibrary
Imports CommonDll

''' <summary>
''' The private methods named InterfaceSqlCommon_ cover the interface's extra overloads by
''' forwarding to public methods, so a call through the interface runs the same query as a direct
''' call.
''' </summary>
Public Class ClassVirtualDeviceManager
    Implements InterfaceSqlCommon(Of ClassVirtualDevice)
    ''' <summary>
    ''' Set by Init and read only by the timer handler. ReInit and the other methods take their
    ''' connection string as an argument instead.
    ''' </summary>
    Private _dbStr As String = ""
    ''' <summary>
    ''' Starts as an empty list and is replaced, not modified, by ReInit. GetVirtualDeviceList hands
    ''' out this same object, so a caller holding it keeps the old rows after a reload.
    ''' </summary>
    Private virtualDeviceList As New List(Of ClassVirtualDevice)
    ''' <summary>
    ''' Keyed by vehicleNo with the device as value. Each successful ReInit builds a fresh
    ''' synchronized table to replace it.
    ''' </summary>
    Private virtualDeviceHash As Hashtable = Hashtable.Synchronized(New Hashtable())
    Public Function GetVirtualDeviceList() As List(Of ClassVirtualDevice)
        Return virtualDeviceList
    End Function
    ''' <summary>
    ''' Loads the whole table and builds the new hash before touching either field, so a failure
    ''' part way leaves both caches as they were.
    ''' </summary>
    Public Sub ReInit(ByVal dbStr As String)
        Try
            ' GetList returns Nothing on any failure. The list and the hash then keep what they
            ' held before.
            Dim newList As List(Of ClassVirtualDevice) = GetList(dbStr)
            If newList Is Nothing Then
                Return
            End If
            Dim newHash As Hashtable = Hashtable.Synchronized(New Hashtable())
            For Each item In newList
                ' A later row with the same vehicle number overwrites an earlier one. Rows sn 3
                ' and sn 7 both for "A1" leave the sn 7 record in the hash if it is read second.
                ' The hash is rebuilt on each load, so keys from earlier loads are dropped.
                If newHash(item.vehicleNo) IsNot Nothing Then
                    newHash(item.vehicleNo) = item
                Else
                    newHash.Add(item.vehicleNo, item)
                End If
            Next
            ' The two assignments are separate, so for a moment a reader can see the new list with
            ' the old hash. Each is a single reference write, so neither one is ever seen half
            ' built.
            virtualDeviceList = newList
            virtualDeviceHash = newHash
        Catch ex As Exception
            ' A throw in the loop, such as a Nothing vehicle number used as a key, leaves the list
            ' and the hash from the previous load in place.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Init")
        End Try
    End Sub
    ''' <summary>
    ''' Exact key match on vehicleNo as stored, with no trimming, so " A1" does not find "A1". A
    ''' missing key yields Nothing. A Nothing argument makes the Hashtable throw, and nothing here
    ''' catches it.
    ''' </summary>
    Public Function GetVirtualDeviceByVehicleNo(ByVal vehicleNo As String) As ClassVirtualDevice
        Return virtualDeviceHash(vehicleNo)
    End Function
    ''' <summary>
    ''' WithEvents lets the Handles clause on initOnTimer_TimeArrial bind to this field's TimeArrial
    ''' event. Assigning a new timer in Init moves the binding to that timer.
    ''' </summary>
    Private WithEvents initOnTimer As ClassExcuteOnHours
    ''' <summary>
    ''' Does not call ReInit, so the caches are still empty right after Init. Calling Init again
    ''' replaces both the timer and the stored connection string.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)
        Try
            _dbStr = dbStr
            ' The hour values 12 and 18, with a Nothing second argument, go to the
            ' ClassExcuteOnHours constructor.
            Dim hoursList As New List(Of Integer)
            hoursList.Add(12)
            hoursList.Add(18)
            initOnTimer = New ClassExcuteOnHours(hoursList, Nothing)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Init")
        End Try
    End Sub
    ''' <summary>
    ''' Reloads with the string saved by Init. ReInit already catches its own errors, so this outer
    ''' Try only covers failures outside it.
    ''' </summary>
    Private Sub initOnTimer_TimeArrial(o As Object, tag As Object) Handles initOnTimer.TimeArrial
        Try
            ReInit(_dbStr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ initOnTimer_TimeArrial")
        End Try
    End Sub
    ''' <summary>
    ''' Using disposes the connection even when GetList returns from inside the block. A failure to
    ''' open is logged and gives Nothing, which ReInit takes as a signal to keep the old data.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String) As List(Of ClassVirtualDevice)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetList(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetList")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Reads every row. A row that GetClassFromReader cannot convert is skipped rather than failing
    ''' the load, so three rows with one bad one give a two-item list. An exception from the query
    ''' itself gives Nothing, not an empty list.
    ''' </summary>
    Public Function GetList(ByVal sqlCon As IDbConnection) As List(Of ClassVirtualDevice)
        Try
            Dim SQL As String = "select * from virtualDevice"
            Dim shipList As New List(Of ClassVirtualDevice)
            Dim reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, SQL, "ClassVirtualDeviceManager_ GetList")
            Using (reader)
                While reader.Read()
                    Dim item = GetClassFromReader(reader)
                    If item IsNot Nothing Then
                        shipList.Add(item)
                    End If
                End While
            End Using
            Return shipList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns what SqlExecuteNonQuery returns, or -1 when an exception is caught here or in the
    ''' inner overload.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Delete
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Delete")
        End Try
        Return -1

    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Delete
        Try
            ' sn is an Integer, so it is concatenated without quotes: sn 42 gives "where sn=42". A
            ' Nothing t throws on t.sn, and the method returns -1.
            Dim SQL As String = "delete FROM   virtualDevice where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Implements the interface's DeleteByFlag by passing the value on to DeleteBySn as a row
    ''' number.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ DeleteBySn")
        End Try
        Return -1

    End Function
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer
        Try
            Dim SQL As String = "delete FROM   virtualDevice where sn=" & sn
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Private Function InterfaceSqlCommon_DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).DeleteByFlag
        Return DeleteBySn(sqlCon, sn)
    End Function
    ''' <summary>
    ''' Opens a connection and looks up one row by sn through GetClassBySn.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassBySn")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Exact match on the trimmed vehicle number, unlike GetListByVno, which matches anywhere in
    ''' the column.
    ''' </summary>
    Public Function GetClassByVno(ByVal dbStr As String, ByVal vno As String) As ClassVirtualDevice
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByVno(sqlCon, vno)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassByVno")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal vno As String) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassByVno(dbStr, vno)
    End Function
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassVirtualDevice
        Try
            Dim SQL As String = "select * FROM   virtualDevice where sn=" & sn
            Dim reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, SQL, "ClassVirtualDeviceManager_ GetClassBySn")
            Using (reader)
                ' The loop body returns on the first row, so at most one device comes back even if
                ' several rows share the sn. With no rows the loop ends and Nothing is returned.
                ' Using disposes the reader on either path.
                While reader.Read()
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal sn As Integer) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassBySn(sqlCon, sn)
    End Function
    Public Function GetClassByVno(ByVal sqlCon As IDbConnection, ByVal vno As String) As ClassVirtualDevice
        Try
            ' Trim drops outer spaces and Replace doubles each apostrophe so it stays inside the
            ' quoted literal: " O'K " becomes 'O''K'. When several rows share the number, only the
            ' first one read is returned.
            Dim SQL As String = "select * FROM   virtualDevice where vehicleNo = '" & Replace(Trim(vno), "'", "''") & "'"
            Dim reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, SQL, "ClassVirtualDeviceManager_ GetClassByVno")
            Using (reader)
                While reader.Read()
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassByVno")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal vno As String) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassByVno(sqlCon, vno)
    End Function
    ''' <summary>
    ''' Copies four columns by name. Each Item value is converted to the property's type on
    ''' assignment. A value that cannot convert, such as a database null, throws and is logged, and
    ''' the caller gets Nothing for that row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassFromReader
        Try
            Dim item As New ClassVirtualDevice
            With item
                .sn = r.Item("sn")
                .createDate = r.Item("createDate")
                .terminalid = r.Item("terminalid")
                .vehicleNo = r.Item("vehicleNo")
            End With
            Return item
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassVirtualDevice)
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByFlagNotUse(sqlCon, flag)
    End Function
    Public Function GetListByVno(ByVal dbStr As String, ByVal vno As String) As List(Of ClassVirtualDevice)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByVno(sqlCon, vno)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByVno")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal vno As String) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByVno(dbStr, vno)
    End Function
    Public Function GetListByVno(ByVal sqlCon As IDbConnection, ByVal vno As String) As List(Of ClassVirtualDevice)
        Try
            ' Wraps the trimmed, apostrophe-doubled text in % wildcards, so it matches anywhere:
            ' vno "A1" finds A1, A12 and BA1. An empty vno gives '%%' and returns every row.
            ' Underscores and percent signs in the input are not escaped, so they act as wildcards
            ' too.
            Dim SQL As String = "select * FROM   virtualDevice where vehicleNo like '%" & Replace(Trim(vno), "'", "''") & "%'"
            Dim shipList As New List(Of ClassVirtualDevice)
            Dim reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, SQL, "ClassVirtualDeviceManager_ GetListByVno")
            Using (reader)
                While reader.Read()
                    Dim item = GetClassFromReader(reader)
                    If item IsNot Nothing Then
                        shipList.Add(item)
                    End If
                End While
            End Using
            Return shipList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByVno")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlCon As IDbConnection, ByVal vno As String) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByVno(sqlCon, vno)
    End Function
    Public Function GetListByTid(ByVal dbStr As String, ByVal tid As String) As List(Of ClassVirtualDevice)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetListByTid(ByVal sqlCon As IDbConnection, ByVal tid As String) As List(Of ClassVirtualDevice)
        Try
            ' Same contains-match as GetListByVno, applied to terminalid, with the same trimming
            ' and apostrophe doubling.
            Dim SQL As String = "select * FROM   virtualDevice where terminalid like '%" & Replace(Trim(tid), "'", "''") & "%'"
            Dim shipList As New List(Of ClassVirtualDevice)
            Dim reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, SQL, "ClassVirtualDeviceManager_ GetListByTid")
            Using (reader)
                While reader.Read()
                    Dim item = GetClassFromReader(reader)
                    If item IsNot Nothing Then
                        shipList.Add(item)
                    End If
                End While
            End Using
            Return shipList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByTid")
        End Try
        Return Nothing
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Insert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Insert")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Returns what SqlExecuteNonQuery returns, not the new sn. A caller that needs the generated
    ''' sn must read the row back, for example with GetClassByVno.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Insert
        Try
            With t
                ' sn is left out of the column list, so the table has to generate it. The two
                ' values are not trimmed here, unlike in Update. createDate is written as Now
                ' converted to yyyy-MM-dd HH:mm:ss text.
                Dim SQL As String = "INSERT INTO virtualDevice " _
                             & " (vehicleNo, terminalid, createDate) " _
                             & " VALUES('" & Replace(.vehicleNo, "'", "''") & "','" & Replace(.terminalid, "'", "''") & "' ,'" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "') "
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Insert")
        End Try
        Return -1

    End Function
    Public Function Update(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Update
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Update")
        End Try
        Return -1

    End Function
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Update
        Try
            With t
                ' Matches the row by t.sn and rewrites the other three columns, trimming the two
                ' text values first. createDate is set to the current time on every update, so
                ' afterwards it holds the time of that write rather than the insert time. If no
                ' row has that sn, nothing changes.
                Dim SQL As String = "UPDATE    virtualDevice  SET " _
                    & " vehicleNo ='" & Replace(Trim(.vehicleNo), "'", "''") & "'," _
                    & " terminalid ='" & Replace(Trim(.terminalid), "'", "''") & "'," _
                    & " createDate ='" & Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'" _
                    & " where sn=" & t.sn
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, SQL)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Update")
        End Try
        Return -1

    End Function
End Class
''' <summary>
''' Holds one virtualDevice row. Each property maps to the column of the same name in
''' GetClassFromReader, Insert and Update.
''' </summary>
Public Class ClassVirtualDevice
    ''' <summary>
    ''' Kept as text. Insert and Update write it as yyyy-MM-dd HH:mm:ss, but on read it holds
    ''' whatever the column value converts to.
    ''' </summary>
    Private createDateValue As String
    Public Property createDate() As String
        Get
            Return createDateValue
        End Get
        Set(ByVal Value As String)
            createDateValue = Value
        End Set
    End Property
    Private terminalidValue As String
    Public Property terminalid() As String
        Get
            Return terminalidValue
        End Get
        Set(ByVal Value As String)
            terminalidValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Serves as the key for ReInit's hash and as the search field for GetClassByVno and
    ''' GetListByVno.
    ''' </summary>
    Private vehicleNoValue As String
    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal Value As String)
            vehicleNoValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Read from the table but never written by Insert, so it is 0 on a new object until loaded
    ''' from a row. Update and Delete use it to pick the row.
    ''' </summary>
    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal Value As Integer)
            snValue = Value
        End Set
    End Property
End Class
