' Reads and writes voice clip rows in a SQL Server table whose name comes from
' NetLibrary.ModulePublicFunction.GetTableName, given a time and EnumTableName.voice. Each query
' and the insert come in pairs: the overload that takes a connection string opens a connection,
' passes it to the overload that takes an open SqlConnection, and disposes it afterwards. Queries
' select the clips whose time span overlaps the requested range and map each row through
' GetClassFromReader. Failures are logged through My.Application.Log and reported by return value
' instead of being thrown: Nothing from queries and -1 from Insert.
Imports System.Data.SqlClient

Namespace Voice
    Public Class ClassVoiceDatabaseManager
        ''' <summary>
        ''' Maps the reader's current row by column name. A DBNull in any of the seven columns makes
        ''' its cast throw, and in that case the method logs the error and returns Nothing, so
        ''' callers skip the row.
        ''' </summary>
        Function GetClassFromReader(r As SqlDataReader) As ClassVoice
            Try

                Dim method As New ClassVoice
                With method
                    .channelId = CByte(r("channelId"))
                    .Data = DirectCast(r("Data"), Byte())
                    .EndTime = CDate(r("EndTime"))
                    .Id = CInt(r("Id"))
                    .startTime = CDate(r("startTime"))
                    .Tid = CStr(r("Tid"))
                    .UserID = CStr(r("UserID"))

                End With
                Return method
            Catch ee As Exception
                My.Application.Log.WriteException(ee, TraceEventType.Critical, "voice_GetClassFromReader")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns Nothing when the connection cannot be opened, and otherwise returns whatever the
        ''' connection overload returns.
        ''' </summary>
        Function GetVoiceListByUserIDTime(dbStr As String, userID As String, channelID As Integer, startTime As DateTime, endTime As DateTime) As List(Of ClassVoice)
            Try
                Using Conn = New System.Data.SqlClient.SqlConnection(dbStr)
                    Conn.Open()
                    ' Returning inside Using still disposes the connection, but the list is fully
                    ' read before that happens.
                    Return GetVoiceListByUserIDTime(Conn, userID, channelID, startTime, endTime)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByUserIDTime")
            End Try
            Return Nothing
        End Function

        Function GetVoiceListByUserIDTime(sqlConn As SqlClient.SqlConnection, userID As String, channelID As Integer, startTime As DateTime, endTime As DateTime) As List(Of ClassVoice)
            Try
                ' The table is chosen from startTime, the table Insert wrote to at that time.
                Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(startTime, EnumTableName.voice)
                Dim CmdText As String = String.Empty
                ' A channelID of 0 means any channel, and any other value adds an exact channel
                ' filter.
                If channelID = 0 Then
                    ' Both bounds are inclusive. A clip matches if any part of it lies in the
                    ' range. With a 10:00-10:05 range, a 09:58-10:07 clip is also
                    ' returned.
                    CmdText = "select * from " & tableName & " where userid=@userID and (startTime <= @endTime and endTime >= @startTime)"
                Else

                    CmdText = "select * from " & tableName & " where userid=@userID and channelId=" & channelID & " and  (startTime <= @endTime and endTime >= @startTime)"

                End If
                Using cmd As New SqlCommand(CmdText, sqlConn)
                    ' A Nothing user ID is sent as an empty string so the parameter always has a
                    ' value, and that value matches only rows whose userid is empty.
                    cmd.Parameters.AddWithValue("@userID", If(userID, String.Empty))
                    cmd.Parameters.AddWithValue("@startTime", startTime)
                    cmd.Parameters.AddWithValue("@endTime", endTime)
                    Using r As SqlDataReader = cmd.ExecuteReader()
                        Dim method As New List(Of ClassVoice)
                        While r.Read
                            ' A row that fails to map is dropped, so the list can hold fewer clips
                            ' than there are matching rows.
                            Dim m As ClassVoice = GetClassFromReader(r)
                            If m IsNot Nothing Then method.Add(m)
                        End While
                        ' An empty list means nothing matched, and Nothing means an exception
                        ' occurred.
                        Return method
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByUserIDTime")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same connection handling as the user query: it opens, delegates, disposes, and returns
        ''' Nothing if opening fails.
        ''' </summary>
        Function GetVoiceListByTerminalIDTime(dbStr As String, tid As String, startTime As DateTime, endTime As DateTime) As List(Of ClassVoice)
            Try
                Using Conn = New System.Data.SqlClient.SqlConnection(dbStr)
                    Conn.Open()
                    Return GetVoiceListByTerminalIDTime(Conn, tid, startTime, endTime)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
            End Try
            Return Nothing
        End Function

        Function GetVoiceListByTerminalIDTime(sqlConn As SqlClient.SqlConnection, tid As String, startTime As DateTime, endTime As DateTime) As List(Of ClassVoice)
            Try
                Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(startTime, EnumTableName.voice)
                ' Uses the same inclusive overlap test as the user query, filtered by terminal id
                ' and with no channel filter.
                Dim CmdText As String = "select * from " & tableName & " where tid=@tid and (startTime <= @endTime and endTime >= @startTime)"
                Using cmd As New SqlCommand(CmdText, sqlConn)
                    ' A Nothing terminal id is sent as an empty string so the parameter always
                    ' carries a value.
                    cmd.Parameters.AddWithValue("@tid", If(tid, String.Empty))
                    cmd.Parameters.AddWithValue("@startTime", startTime)
                    cmd.Parameters.AddWithValue("@endTime", endTime)
                    Using r As SqlDataReader = cmd.ExecuteReader()
                        Dim method As New List(Of ClassVoice)
                        While r.Read
                            Dim m As ClassVoice = GetClassFromReader(r)
                            If m IsNot Nothing Then method.Add(m)
                        End While
                        Return method
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
            End Try
            Return Nothing
        End Function


#Region "Insert"
        ''' <summary>
        ''' Returns the affected row count from the connection overload, or -1 if the connection
        ''' cannot be opened.
        ''' </summary>
        Function Insert(dbStr As String, t As ClassVoice) As Integer
            Try
                Using Conn = New System.Data.SqlClient.SqlConnection(dbStr)
                    Conn.Open()
                    Return Insert(Conn, t)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' Id is not among the inserted columns, so the value in t.Id is never written.
        ''' </summary>
        Function Insert(ByVal sqlConn As SqlClient.SqlConnection, t As ClassVoice) As Integer
            Try
                Using cmd As New SqlCommand()
                    ' Rows go into the table for the current time, the table the queries read for
                    ' a range that starts then.
                    Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(Now, EnumTableName.voice)
                    cmd.CommandText = "INSERT INTO " & tableName & "(userID, tid, channelId, startTime, endTime, data) VALUES (@userID, @tid, @channelId, @startTime, @endTime, @data)"
                    cmd.Connection = sqlConn
                    With cmd
                        .CommandType = CommandType.Text
                        .Parameters.AddWithValue("@userID", t.UserID)
                        .Parameters.AddWithValue("@tid", t.Tid)
                        .Parameters.AddWithValue("@channelId", t.channelId)
                        .Parameters.AddWithValue("@startTime", t.startTime)
                        .Parameters.AddWithValue("@endTime", t.EndTime)
                        ' ClassVoice's constructor sets Data to an empty array, so a clip with no
                        ' audio still supplies a value here.
                        .Parameters.AddWithValue("@data", t.Data)
                        ' ExecuteNonQuery returns the number of affected rows, and any exception,
                        ' such as a missing table, is logged and becomes -1.
                        Return .ExecuteNonQuery
                    End With

                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
            End Try
            Return -1
        End Function


#End Region

    End Class
End Namespace
