' Resolves a longitude/latitude pair to a stored address and caches results in memory, keyed by
' the coordinate truncated down to three decimals. addrHash holds found addresses; notContainsHash
' records when a lookup for a cell came back empty, so repeat queries for that cell within 120
' seconds skip the database. Database lookups consult these tables first, then call a stored
' procedure and store the first row under the truncated key. InitDB or LoadHash can prefill the
' cache before lookups begin, and SaveHash writes it to addr.mem in the running directory for a
' later LoadHash.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary
Imports NetLibrary.Mapx
Public Class ClassAddrManager
    ''' <summary>
    ''' Negative cache: truncated (lng, lat) key mapped to the time a lookup for that cell returned
    ''' no address.
    ''' </summary>
    Dim notContainsHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Positive cache: truncated (lng, lat) key mapped to its ClassAddr; the key order matches
    ''' ClassAddr.XY, which is (X, Y) = (lng, lat).
    ''' </summary>
    Dim addrHash As Hashtable = Hashtable.Synchronized(New Hashtable)


    ''' <summary>
    ''' Cache search over nearby cells, then a database rectangle query; every failure, including
    ''' exceptions, is swallowed and gives Nothing.
    ''' </summary>
    Public Function GetAddrInRect(lng As Decimal, lat As Decimal, dbStr As String, Optional jd As Integer = 1) As ClassAddr
        Try
            ' Int floors rather than rounds, so 116.39876 becomes 116.398, and -0.0015 becomes
            ' -0.002.
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            Dim llkey As New KeyValuePair(Of Decimal, Decimal)(lng, lat)
            If notContainsHash.ContainsKey(llkey) Then
                Dim lastdt As Date = notContainsHash(llkey)
                ' A cell that came back empty less than 120 seconds ago is not searched again,
                ' either in the cache or in the database.
                If CInt(DateDiff(DateInterval.Second, lastdt, Now)) < 120 Then Return Nothing
            End If
            ' Checks same-sign offsets only: (lng+i/1000, lat+j/1000) and (lng-i/1000,
            ' lat-j/1000). With jd = 1, for example, (+0.001, -0.001) is never tried. The first
            ' hit wins.
            For i = 0 To jd
                Dim lj As Decimal = i / 1000
                For j = 0 To jd
                    Dim lj2 As Decimal = j / 1000
                    llkey = New KeyValuePair(Of Decimal, Decimal)(lng + lj, lat + lj2)
                    Dim temp As ClassAddr = addrHash(llkey)
                    If temp IsNot Nothing Then
                        Return temp
                    End If
                    llkey = New KeyValuePair(Of Decimal, Decimal)(lng - lj, lat - lj2)
                    temp = addrHash(llkey)
                    If temp IsNot Nothing Then
                        Return temp
                    End If
                Next
            Next
            ' Resets llkey, which the loop overwrote, so a database result is cached under the
            ' centre cell.
            llkey = New KeyValuePair(Of Decimal, Decimal)(lng, lat)
            ' The rectangle spans ±jd/1000 degrees around the truncated point; with jd = 1 and lng
            ' 116.398 it runs from 116.397 to 116.399.
            Dim jdk As Decimal = jd / 1000
            Dim llng As Decimal = lng - jdk
            Dim rlng As Decimal = lng + jdk
            Dim llat As Decimal = lat - jdk
            Dim rlat As Decimal = lat + jdk

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Using sqlCom As IDbCommand = sqlCon.CreateCommand()

                    sqlCom.Connection = sqlCon
                    sqlCom.CommandType = CommandType.StoredProcedure
                    sqlCom.CommandText = "GetAddrInRect"
                    With sqlCom

                        AddIdbSQLParameter("@llng", llng, sqlCom)
                        AddIdbSQLParameter("@llat", llat, sqlCom)
                        AddIdbSQLParameter("@rlng", rlng, sqlCom)
                        AddIdbSQLParameter("@rlat", rlat, sqlCom)

                        Using r As IDataReader = .ExecuteReader()
                            While (r.Read())
                                Dim temp As ClassAddr = GetAddrFromReader(r)
                                If temp IsNot Nothing Then
                                    If Not addrHash.ContainsKey(llkey) Then
                                        addrHash.Add(llkey, temp)
                                    Else
                                        addrHash(llkey) = temp
                                    End If
                                    ' Only the first row is used, even if the rectangle matches
                                    ' several.
                                    Return temp
                                Else
                                    notContainsHash.Add(llkey, Now)
                                End If

                            End While
                        End Using
                    End With
                End Using
            End Using
            Return Nothing
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the index of the entry nearest to (lng, lat). Item 0 seeds the minimum, so an empty
    ''' list throws at caList(0). Because the test is strict, a tie keeps the earlier index.
    ''' </summary>
    Public Function GetMinDistance(caList As List(Of ClassAddr), lng As Decimal, lat As Decimal) As Integer
        Dim dis As Decimal = NetLibrary.Mapx.ModuleMapx.GetDistance(caList(0).X, caList(0).Y, lng, lat)
        Dim index As Integer = 0
        Dim mindisIndex As Integer = 0
        For Each ca As ClassAddr In caList
            Dim tDis As Decimal = NetLibrary.Mapx.ModuleMapx.GetDistance(ca.X, ca.Y, lng, lat)
            If tDis < dis Then
                mindisIndex = index
                dis = tDis
            End If
            index = index + 1
        Next
        Return mindisIndex
    End Function
    ''' <summary>
    ''' Cache-only version of the neighbourhood search. With the default jd = 10 it makes 121 passes
    ''' of two lookups each, up to 242 lookups, and never touches the database or the negative
    ''' cache.
    ''' </summary>
    Public Function GetAddrInRectFromHash(lng As Decimal, lat As Decimal, Optional jd As Integer = 10) As ClassAddr
        Try
            lng = Int(lng * 1000) / 1000
            lat = Int(lat * 1000) / 1000
            For i = 0 To jd
                Dim lj As Decimal = i / 1000
                For j = 0 To jd
                    Dim lj2 As Decimal = j / 1000
                    Dim llkey As New KeyValuePair(Of Decimal, Decimal)(lng + lj, lat + lj2)
                    Dim temp As ClassAddr = addrHash(llkey)
                    If temp IsNot Nothing Then
                        Return temp
                    End If
                    llkey = New KeyValuePair(Of Decimal, Decimal)(lng - lj, lat - lj2)
                    temp = addrHash(llkey)
                    If temp IsNot Nothing Then
                        Return temp
                    End If
                Next
            Next
        Catch ex As Exception
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up a single truncated cell on a connection the caller supplies and has already opened.
    ''' Unlike GetAddrInRect, it checks the positive cache before the negative one and logs
    ''' exceptions instead of discarding them.
    ''' </summary>
    Public Function GetAddrExact(lng As Double, lat As Double, sqlCon As IDbConnection) As ClassAddr
        Try
            ' The value is truncated via Decimal and then stored back into the Double parameter;
            ' the key below converts it to Decimal again.
            lng = Int(CDec(lng) * 1000) / 1000
            lat = Int(CDec(lat) * 1000) / 1000
            Dim llkey As New KeyValuePair(Of Decimal, Decimal)(lng, lat)
            Dim temp As ClassAddr = addrHash(llkey)
            If temp IsNot Nothing Then Return temp
            If notContainsHash.ContainsKey(llkey) Then
                Dim lastdt As Date = notContainsHash(llkey)
                If CInt(DateDiff(DateInterval.Second, lastdt, Now)) < 120 Then Return Nothing
            End If
            Using sqlCom As IDbCommand = sqlCon.CreateCommand()

                sqlCom.Connection = sqlCon
                sqlCom.CommandType = CommandType.StoredProcedure
                sqlCom.CommandText = "GetAddr"
                With sqlCom

                    AddIdbSQLParameter("@lng", lng, sqlCom)
                    AddIdbSQLParameter("@lat", lat, sqlCom)
                    Using r As IDataReader = .ExecuteReader()
                        While (r.Read())
                            Dim tem As ClassAddr = GetAddrFromReader(r)
                            If tem IsNot Nothing Then
                                ' A database hit overwrites any existing entry for the cell,
                                ' whereas InitDB keeps the first one.
                                If Not addrHash.ContainsKey(llkey) Then
                                    addrHash.Add(llkey, tem)
                                Else
                                    addrHash(llkey) = tem
                                End If
                                Return tem
                            Else
                                notContainsHash.Add(llkey, Now)
                            End If
                        End While
                    End Using
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetAddrExact")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Overwrites addr.mem in the running directory with the whole positive cache; notContainsHash
    ''' is not saved.
    ''' </summary>
    Public Sub SaveHash()
        ModuleMem.SaveMemFileFromHashtable(Of Hashtable)($"{ModulePublic.GetCurrentRunningDir()}addr.mem", addrHash, "addr_ save", IO.FileMode.Create)
        ClassMyLog.WriteEntry($"保存地址缓存{addrHash.Count}个")
    End Sub
    ''' <summary>
    ''' Replaces the whole positive cache with the file's contents; when the read yields Nothing,
    ''' the current cache is kept.
    ''' </summary>
    Public Sub LoadHash()
        Dim t As Hashtable = ModuleMem.ReadMemFile2Hashtable(Of Hashtable)($"{ModulePublic.GetCurrentRunningDir()}addr.mem")
        If t IsNot Nothing Then
            addrHash = t
            ClassMyLog.WriteEntry($"加载地址缓存{t.Count}个")
        End If
    End Sub
    ''' <summary>
    ''' Opens its own connection and delegates to the connection overload, which repeats the
    ''' truncation and does all caching.
    ''' </summary>
    Public Function GetAddrExact(lng As Double, lat As Double, dbStr As String) As ClassAddr
        Try
            lng = Int(CDec(lng) * 1000) / 1000
            lat = Int(CDec(lat) * 1000) / 1000

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAddrExact(lng, lat, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetAddrExact")
        End Try
        Return Nothing
    End Function
    Public Function GetAddrFromReader(r As IDataReader) As ClassAddr
        ' Maps the addr, lng, lat and createdate columns; lng becomes X and lat becomes Y,
        ' matching the (lng, lat) key order.
        Return New ClassAddr With {.Addr = r("addr"), .X = (r("lng")), .Y = (r("lat")), .STime = isDateDbNull(r, "createdate")}
    End Function
    ''' <summary>
    ''' Prefills the positive cache from every row of the location table. When several rows truncate
    ''' to the same cell, the first row read is kept.
    ''' </summary>
    Public Sub InitDB(dbStr As String)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Dim sql As String = "select * from location "
                Using r As IDataReader = SqlGetReader(sqlCon, sql, "")

                    While r.Read()
                        Dim tem As ClassAddr = GetAddrFromReader(r)
                        If tem IsNot Nothing Then
                            Dim llng As Decimal = Int(tem.X * 1000) / 1000
                            Dim llat As Decimal = Int(tem.Y * 1000) / 1000
                            Dim x As KeyValuePair(Of Decimal, Decimal) = New KeyValuePair(Of Decimal, Decimal)(llng, llat)
                            If Not addrHash.ContainsKey(x) Then
                                addrHash.Add(x, tem)
                            End If
                        End If
                    End While


                End Using
            End Using

        Catch ex As Exception
            ' Load failures are logged as critical, and the cache keeps whatever was added before
            ' the error.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitDB")
        End Try
    End Sub


End Class
