' Loads received messages inside a time window, joins each one to its vehicle row, and turns each
' row into a ClassSendMsg. Both GetMessagesNormal pairs work the same way: the connection-string
' overload opens and disposes a connection and passes it to the IDbConnection overload. That
' overload binds the parameters, reads the rows in recdate order and copies the vehicle columns
' onto each message. One pair can also limit the results to a comma-separated list of terminal
' IDs. Any failure is logged and returns Nothing instead of a list.
Imports System.Data.SqlClient
Imports CommonDll
Imports NetLibrary.ModuleSql

Public Class ClassMessagesManager

    Public Function GetMessagesNormal(tidList As String, startTime As Date, endTime As Date, dbStr As String) As List(Of ClassSendMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetMessagesNormal(tidList, startTime, endTime, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both time bounds are exclusive. The inner join drops messages whose TerminalID has no
    ''' Vehicle row.
    ''' </summary>
    Public Function GetMessagesNormal(tidList As String, startTime As Date, endTime As Date, sqlCon As IDbConnection) As List(Of ClassSendMsg)
        Try
            Dim sqlCmdStr As String = "SELECT     Messages.*, Vehicle.VehicleNO ,Vehicle.VehicleSN, vehicle.SimNO " _
                & " FROM  Messages INNER JOIN  Vehicle ON Messages.TerminalID = Vehicle.TerminalID " _
                & " WHERE Messages.recdate>@startTime and Messages.recdate <@endTime "

            ' Each entry of at least 6 characters gets its own parameter (@tid0, @tid1 and so on),
            ' and these are joined with OR; shorter entries are ignored. For '123456,12,654321'
            ' the filter compares against @tid0=123456 and @tid1=654321. If no entry qualifies, no
            ' terminal filter is added and every terminal in the window is returned.
            Dim tids = tidList.Split(",")
            Dim tidWhere As String = ""
            Dim tidValues As New List(Of String)
            For Each t As String In tids
                If t.Length >= 6 Then
                    tidWhere &= " Messages.terminalid=@tid" & tidValues.Count & " or"
                    tidValues.Add(t)
                End If
            Next
            If tidWhere.Length > 0 Then
                ' Removes the 'or' left after the last condition; the space before it stays in the
                ' SQL.
                If Right(tidWhere, 2) = "or" Then
                    tidWhere = Left(tidWhere, tidWhere.Length - 2)
                End If
                sqlCmdStr &= " and (" & tidWhere & ") "
            End If

            Dim orderby = " ORDER BY Messages.recdate asc"

            sqlCmdStr &= orderby

            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlCmdStr
                AddParameter(cmd, "@startTime", startTime)
                AddParameter(cmd, "@endTime", endTime)
                ' The names must match the indexes used while building tidWhere, so both come from
                ' each value's position in tidValues.
                For i = 0 To tidValues.Count - 1
                    AddParameter(cmd, "@tid" & i, tidValues(i))
                Next

                Using sdr As IDataReader = cmd.ExecuteReader()
                    If sdr Is Nothing Then Return Nothing
                    Dim retList As New List(Of ClassSendMsg)
                    With sdr
                        While .Read

                            Dim vid = GetSendMsgFromReader(sdr)
                            If Not vid Is Nothing Then
                                vid.Vno = .Item("VehicleNO")
                                vid.vehicleSn = sdr("VehicleSN")
                                vid.driverWorkInfo = sdr("SimNO")

                                retList.Add(vid)
                            End If
                        End While

                    End With
                    Return retList
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function


    Public Function GetMessagesNormal(startTime As Date, endTime As Date, dbStr As String) As List(Of ClassSendMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetMessagesNormal(startTime, endTime, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same query and vehicle mapping as the overload above, but without a terminal filter.
    ''' </summary>
    Public Function GetMessagesNormal(startTime As Date, endTime As Date, sqlCon As IDbConnection) As List(Of ClassSendMsg)
        Try
            Dim sqlCmdStr As String = "SELECT  Messages.*, Vehicle.VehicleNO,Vehicle.VehicleSN,  vehicle.SimNO " _
                & " FROM         Messages INNER JOIN  Vehicle ON Messages.TerminalID = Vehicle.TerminalID " _
                & " WHERE Messages.recdate>@startTime and Messages.recdate <@endTime order by messages.RecDate"


            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlCmdStr
                AddParameter(cmd, "@startTime", startTime)
                AddParameter(cmd, "@endTime", endTime)

                Using sdr As IDataReader = cmd.ExecuteReader()
                    If sdr Is Nothing Then Return Nothing
                    Dim retList As New List(Of ClassSendMsg)
                    With sdr
                        While .Read
                            Dim vid = GetSendMsgFromReader(sdr)
                            If Not vid Is Nothing Then
                                vid.Vno = .Item("VehicleNO")
                                vid.vehicleSn = .Item("VehicleSN")
                                vid.driverWorkInfo = sdr("SimNO")
                                retList.Add(vid)
                            End If
                        End While

                    End With
                    Return retList
                End Using
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds the value as given. Unlike the helper in the mail settings manager, it does not
    ''' substitute an empty string for Nothing.
    ''' </summary>
    Private Shared Sub AddParameter(cmd As IDbCommand, name As String, value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = value
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Copies message columns into fields whose names do not match them: the message text goes to
    ''' MyRemoteHostIP, sendPhone to MySendInfoSeq and messageNum to MyRecBytesTotal, and the port
    ''' is fixed at 0. messageNum is read without the null helpers, so a DBNull there makes this
    ''' return Nothing, and the callers skip that row.
    ''' </summary>
    Public Function GetSendMsgFromReader(ByVal r As IDataReader) As ClassSendMsg
        Try
            Dim ReceiveInfo As New ClassSendMsg
            With ReceiveInfo
                .MyProtocolNo = AckInfo.RecMessage

                .MyRecBytesTotal = r("messageNum")

                .MyRemoteHostIP = isStrDbNullReturnEmpty(r, "message")
                .MyRemotePort = 0
                .MySendInfoSeq = isStrDbNullReturnEmpty(r, "sendPhone")
                .MyTerminalID = isStrDbNullReturnEmpty(r, "terminalid")
                .MyRecDate = isDateDbNull(r, "recdate")
            End With
            Return ReceiveInfo
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSendMsgFromReader")
        End Try
        Return Nothing
    End Function

End Class
