' Reads and writes taxi voice records kept in one-month tables, where GetTableName picks the table
' from a date. Each public operation has two overloads: the one taking a connection string opens a
' connection, hands it to the overload taking an open IDbConnection, and closes it when that call
' returns. GetClassFromReader turns one row into a Voice.ClassTaxiVoice, and both queries use it.
' Any exception is logged as Critical and turned into Nothing for queries or -1 for Insert.
Imports CommonDll
Imports NetLibrary
Public Class ClassTaxiVoiceDatabaseManager

    ''' <summary>
    ''' Columns are read by name. If a column is missing or its value cannot be assigned to the
    ''' property, the exception is logged and Nothing is returned, and the query loops drop that row
    ''' instead of failing the whole list.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As System.Data.IDataReader) As Voice.ClassTaxiVoice
        Try
            Dim o As New Voice.ClassTaxiVoice With {.channelId = r("channelId"), .Data = r("Data"), .EndTime = r("EndTime"), .Id = r("Id"), .startTime = r("startTime"), .Tid = r("Tid"), .UserID = r("UserID")}
            Return o
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "voice_GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' sqlCmd is ByRef so the caller can get the SQL text that was run. Nothing means a connection
    ''' or query error, not an empty result.
    ''' </summary>
    Public Function GetVoiceListByCsnTime(ByVal dbStr As String, csn As Integer, ByVal startTime As Date, ByVal endTime As Date, ByRef sqlCmd As String) As List(Of Voice.ClassTaxiVoice)
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetVoiceListByCsnTime(cn, csn, startTime, endTime, sqlCmd)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVoiceListByCsnTime")
        End Try
        Return Nothing
    End Function

    Public Function GetVoiceListByCsnTime(ByVal sqlCon As System.Data.IDbConnection, csn As Integer, ByVal startTime As Date, ByVal endTime As Date, ByRef sqlCmd As String) As List(Of Voice.ClassTaxiVoice)
        Try
            ' The table is the month of startTime, the one-month table that Insert wrote to in
            ' that month.
            Dim tableName = GetTableName(startTime, EnumTableName.Message, EnumTableStoreType.oneMonth)
            Dim txt As String = String.Empty
            ' Vehicle rows are matched on the last 12 characters of tid. A row is kept when any part
            ' of it lies inside the range, both ends inclusive. The dates are
            ' written in the local culture's format, so the server has to parse that format.
            txt = " SELECT     voicen.* ,Vehicle.vehicleno FROM  " & tableName & " as voicen INNER JOIN " & _
                " UserInfo  ON UserInfo.ContactUser = voicen.userID INNER JOIN " & _
                " Vehicle ON right( voicen.tid,12) = Vehicle.TerminalID " & _
                " WHERE  (UserInfo.Centersn = " & csn & ") " & _
                " and (startTime <= '" & endTime & "' and endTime >= '" & startTime & "')"

            ' sqlCmd is set only after SqlGetReader returns, so the caller gets the text only when
            ' a reader was obtained. Example of the overlap test for a range from 10:00 to 11:00:
            ' a voice from 09:50 to 10:05 is kept because 09:50 <= 11:00 and 10:05 >= 10:00. A
            ' voice starting at 11:01 is left out.
            Using reader As System.Data.IDataReader = SqlGetReader(sqlCon, txt, "GetVoiceListByCsnTime")
                sqlCmd = txt
                Dim aList As New List(Of Voice.ClassTaxiVoice)
                While reader.Read()
                    Dim ut = GetClassFromReader(reader)
                    If ut IsNot Nothing Then
                        ' vehicleno comes from the joined Vehicle table and not from
                        ' GetClassFromReader's columns, so vno is filled only by this query.
                        ut.vno = reader.Item("vehicleno")
                        aList.Add(ut)
                    End If
                End While
                ' No matching rows gives an empty list. Nothing is kept for errors.
                Return aList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVoiceListByCsnTime")
        End Try
        Return Nothing
    End Function

    Public Function GetVoiceListByTerminalIDTime(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of Voice.ClassTaxiVoice)
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return GetVoiceListByTerminalIDTime(cn, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same overlap rule as the csn query, but filtered by terminal instead of by centre, and with
    ''' no Vehicle join, so vno stays unset on the returned objects.
    ''' </summary>
    Public Function GetVoiceListByTerminalIDTime(ByVal sqlCon As System.Data.IDbConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of Voice.ClassTaxiVoice)
        Try
            tid = StrDup(tid, 20)
            ' Only the table for startTime's month is read, so records that Insert stored in a
            ' later month's table are not returned even if they overlap the range.
            Dim tableName = GetTableName(startTime, EnumTableName.Message, EnumTableStoreType.oneMonth)
            ' tid goes in as a parameter, but the two dates are joined into the text in the local
            ' culture's format.
            Dim txt = "select * from " & tableName & " where tid=@tid and (startTime <= '" & endTime & "' and endTime >= '" & startTime & "')"
            Using sqlCmd As System.Data.IDbCommand = sqlCon.CreateCommand()
                sqlCmd.CommandText = txt
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = System.Data.CommandType.Text
                AddIdbSQLParameter("@tid", If(tid, String.Empty), sqlCmd)
                Using reader As System.Data.IDataReader = sqlCmd.ExecuteReader()
                    Dim aList As New List(Of Voice.ClassTaxiVoice)
                    While reader.Read()
                        Dim ut = GetClassFromReader(reader)
                        If ut IsNot Nothing Then
                            aList.Add(ut)
                        End If
                    End While
                    Return aList
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the row count from ExecuteNonQuery, or -1 when opening the connection or the insert
    ''' throws.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As Voice.ClassTaxiVoice) As Integer
        Try
            Using cn As System.Data.IDbConnection = GetIDbConntion(dbStr)
                cn.Open()
                Return Insert(cn, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As System.Data.IDbConnection, ByVal t As Voice.ClassTaxiVoice) As Integer
        Try
            Using sqlCmd As System.Data.IDbCommand = sqlCon.CreateCommand()
                ' The table comes from the current clock and not from t.startTime, so a record is
                ' stored under the month in which it is inserted.
                Dim tableName = GetTableName(Now, EnumTableName.Message, EnumTableStoreType.oneMonth)
                ' Id is not in the column list, so t.Id is never written by this insert.
                sqlCmd.CommandText = "INSERT INTO " & tableName & "(userID, tid, channelId, startTime, endTime, data) VALUES (@userID, @tid, @channelId, @startTime, @endTime, @data)"
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = System.Data.CommandType.Text
                With sqlCmd
                    AddIdbSQLParameter("@userID", t.UserID, sqlCmd)
                    AddIdbSQLParameter("@tid", t.Tid, sqlCmd)
                    AddIdbSQLParameter("@channelId", t.channelId, sqlCmd)
                    AddIdbSQLParameter("@startTime", t.startTime, sqlCmd)
                    AddIdbSQLParameter("@endTime", t.EndTime, sqlCmd)
                    AddIdbSQLParameter("@data", t.Data, sqlCmd)
                    Return .ExecuteNonQuery
                End With
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
        End Try
        Return -1
    End Function


End Class
