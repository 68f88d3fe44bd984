' Caches Wi-Fi location records in memory, keyed by the wifi string, and moves them between a SQL
' database, a file next to the executable and callers. Records loaded from a reader or a stored
' procedure pass through GetWifiFromReader, which adds each one to the cache.
' WritewifiInfoToMemory keeps the first record for a key. ReadMemFile restores a saved table at
' startup and SaveMemFile writes the current one out. WritewifiInfoToDB stores a new location
' through a stored procedure without touching the cache.
Option Strict On
Imports System.Data.SqlClient
Imports NetLibrary.ModuleSql
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports CommonDll.ModuleMem
Public Class ClassWifiInfoManager
    ''' <summary>
    ''' A synchronized wrapper, so single Add and Item calls are serialized. The check-then-add in
    ''' WritewifiInfoToMemory still locks SyncRoot so that two callers cannot both add the same key.
    ''' </summary>
    Private wifiList As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private memFile As String = AppDomain.CurrentDomain.BaseDirectory + "\wifimem.mem"

    Public Function GetwifiListCount() As Integer
        Return wifiList.Count
    End Function
    ''' <summary>
    ''' 转存内存文件 ，
    ''' 用于启动时，
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadMemFile()
        Try
            Dim ht As Hashtable = ReadMemFile2Hashtable(Of Hashtable)(memFile)
            If ht IsNot Nothing Then
                ' Replaces the whole table with the loaded one. A null result leaves the current
                ' cache in place.
                wifiList = ht
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassWifiInfoManager_ReadMemFile")
        End Try
    End Sub
    Public Sub SaveMemFile()
        SaveMemFileFromHashtable(Of Hashtable)(memFile, wifiList, "ClassWifiInfoManager_SaveMemFile", IO.FileMode.Create)
    End Sub

    ''' <summary>
    ''' 判断是否包含此用户的位置信息
    ''' </summary>
    ''' <param name="wifi">wifi标识</param>
    ''' <returns>wifi信息</returns>
    ''' <remarks></remarks>
    Public Function IsContainswifiInfo(wifi As String) As ClassWifiInfo

        ' Returns Nothing when the key is absent, so callers must test the result for Nothing
        ' rather than expect a Boolean, whatever the name suggests.
        Return CType(wifiList.Item(wifi), ClassWifiInfo)

    End Function
    Public Sub GetwifiInfoFromDB(ByVal sqlCon As IDbConnection)
        Try
            Using sqlCmd As IDbCommand = sqlCon.CreateCommand
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.CommandText = "select * from wifiInfo"
                Using r As IDataReader = sqlCmd.ExecuteReader
                    ' Each row is cached as a side effect of GetWifiFromReader. A row whose key is
                    ' already cached is skipped there, so earlier entries win.
                    While r.Read()
                        GetWifiFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetwifiInfoFromDB")
        End Try
    End Sub

    Public Function GetWifiFromReader(r As IDataReader) As ClassWifiInfo

        Try
            ' Tid and LocOpr are not read from the row, so they keep the constructor's empty
            ' string and the enum's default value.
            Dim wifiInfo As New ClassWifiInfo
            wifiInfo.sn = CInt(r("sn"))
            wifiInfo.wifi = CStr(r("wifi"))
            wifiInfo.lng = CSng(r("lng"))
            wifiInfo.lat = CSng(r("lat"))
            wifiInfo.createDate = CType(r("createDate"), DateTime)
            ' A DBNull or mistyped column makes a cast throw. The row is then logged, not cached,
            ' and the method returns Nothing.
            wifiInfo.addr = CStr(r("addr"))
            WritewifiInfoToMemory(wifiInfo)
            Return wifiInfo
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetWifiFromReader")
        End Try
        Return Nothing
    End Function
    Public Sub GetwifiInfoFromDB(db As String)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(db)
                sqlCon.Open()

                GetwifiInfoFromDB(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetwifiInfoFromDB")
        End Try
    End Sub

    ''' <summary>
    ''' 从数据库查询wifi信息
    ''' </summary>
    ''' <param name="wifi"></param>
    ''' <param name="db"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetwifiInfoFromDB(ByVal wifi As String, ByVal db As String) As ClassWifiInfo

        Try

            Using sqlCon As IDbConnection = GetIDbConntion(db)
                sqlCon.Open()
                Using sqlCmd As IDbCommand = sqlCon.CreateCommand
                    sqlCmd.Connection = sqlCon
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.CommandText = "GetWifiInfo"

                    AddIdbSQLParameter("@wifi", wifi, sqlCmd)
                    Using r As IDataReader = sqlCmd.ExecuteReader
                        ' Returns from inside the loop, so only the first row is used, and that
                        ' row is cached like any other.
                        While r.Read()
                            Return GetWifiFromReader(r)
                        End While
                    End Using


                End Using

            End Using

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetwifiInfoFromDB")
        End Try
        Return Nothing

    End Function


    ''' <summary>
    ''' 用户数据写入内存
    ''' </summary>
    ''' <param name="li"></param>
    ''' <remarks></remarks>
    Public Sub WritewifiInfoToMemory(li As ClassWifiInfo)
        Try

            If li IsNot Nothing Then

                SyncLock wifiList.SyncRoot
                    If Not wifiList.ContainsKey(li.wifi) Then
                        wifiList.Add(li.wifi, li)
                    End If
                End SyncLock

            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "WritewifiInfoToMemory")
        End Try
    End Sub
    Public Sub WritewifiInfoToDB(dbStr As String, wifi As String, lng As Single, lat As Single, addr As String)
        Try

            ' Zero coordinates count as no location and nothing is written. This matches the rule
            ' that marks a MAC as not found in ClassCellLocationWifi.
            If lng = 0.0F Or lat = 0.0F Then
                Return
            End If

            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Using sqlCmd As SqlCommand = New SqlCommand
                    ' The cast needs GetIDbConntion to return a SqlConnection for this database
                    ' string. Any other provider makes it throw, which is then logged.
                    sqlCmd.Connection = CType(sqlCon, SqlConnection)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.CommandText = "WriteWifiInfo"
                    With sqlCmd
                        AddIdbSQLParameter("@wifi", wifi, sqlCmd)
                        AddIdbSQLParameter("@lng", lng, sqlCmd)
                        AddIdbSQLParameter("@lat", lat, sqlCmd)
                        AddIdbSQLParameter("@addr", addr, sqlCmd)

                        .Parameters.Add("@rowCOunt", SqlDbType.Int)
                        .Parameters("@rowCOunt").Direction = ParameterDirection.ReturnValue

                        .ExecuteNonQuery()

                    End With

                End Using

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "WritewifiInfoToDB")
        End Try
    End Sub
End Class
