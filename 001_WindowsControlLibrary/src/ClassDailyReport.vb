' Loads daily vehicle report rows from date-partitioned tables and maps each row into a
' ClassDailyReport. Each public lookup comes in three layers: a connection-string overload opens
' and disposes a connection, a date-range overload splits the range with GetMonthStr and gathers
' results piece by piece, and a single-piece overload builds the SQL and reads rows through
' GetDailyReportFromReader. Every layer catches its own exceptions, logs them through ClassMyLog
' and returns Nothing. ClassDailyReport also converts itself to and from a twelve-field
' comma-separated form.
Option Explicit On
Imports NetLibrary
Imports CommonDll

Public Class ClassDailyReportManager
    Public Function GetDailyReportByVsnList(ByVal vsnList As String, ByVal startDate As Date, ByVal endDate As Date, ByVal dbStr As String) As List(Of ClassDailyReport)
        Try
            ' The Return inside Using still disposes the connection once the range overload
            ' finishes.
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetDailyReportByVsnList(vsnList, startDate, endDate, dbConn)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByVsnList")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByVsnList(ByVal vsnList As String, ByVal startDate As Date, ByVal endDate As Date, ByVal sqlCon As IDbConnection) As List(Of ClassDailyReport)
        Try
            Dim DateInMons As New List(Of DateInMonth)
            ' GetMonthStr fills DateInMons with DateInMonth pieces, and each piece is queried on
            ' its own, against the table that GetTableName picks for its StartDate.
            GetMonthStr(startDate, endDate, DateInMons)

            Dim reList As New List(Of ClassDailyReport)
            For Each dm As DateInMonth In DateInMons
                Dim l As List(Of ClassDailyReport) = GetDailyReportByVsnList(vsnList, sqlCon, dm)
                ' A piece whose query failed comes back as Nothing and is skipped, so the caller
                ' still gets rows from the pieces that worked and cannot tell that one was
                ' dropped.
                If l IsNot Nothing Then
                    reList.AddRange(l)
                End If
            Next

            Return reList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try

        Return Nothing
    End Function
    Public Function GetDailyReportByVsnList(ByVal VsnList As String, ByVal dbConn As IDbConnection, ByVal dm As DateInMonth) As List(Of ClassDailyReport)
        Try
            Dim tbname As String = Global.NetLibrary.GetTableName(dm.StartDate)
            ' Only this query joins Vehicle, which is why vehicleno is read here and not in
            ' GetDailyReportFromReader. CStr formats the dates in the current culture, so the
            ' database must accept that text form.
            Dim sqlstr As String = "select " & tbname & ".*,vehicle.vehicleno from " & tbname & " INNER Join Vehicle ON " & tbname & ".terminalid=vehicle.terminalid WHERE " & tbname & ".currentTime >= '" & CStr(dm.StartDate) & "' AND " & tbname & ".currentTime < '" & CStr(dm.EndDate) & "'"
            If VsnList.Contains(",") Then
                Dim ss As String() = VsnList.Split(",")
                Dim s As String = String.Empty
                For Each vsn As String In ss
                    ' Empty entries from doubled or trailing commas are skipped. Long.Parse throws
                    ' on a non-numeric entry, and the Catch then returns Nothing for this piece.
                    If vsn.Length > 0 Then
                        s = s & " or vehicle.vehiclesn=" & Long.Parse(vsn)
                    End If
                Next
                ' Drops the leading " or": "12,34" builds " or vehicle.vehiclesn=12 or
                ' vehicle.vehiclesn=34", and Mid from position 4 leaves " vehicle.vehiclesn=12 or
                ' vehicle.vehiclesn=34". If no entry is non-empty, s stays empty, Mid gets a
                ' negative length and raises, which ends in the Catch.
                s = Mid(s, 4, s.Length - 3)
                sqlstr = sqlstr & " and (" & s & ")"
            Else
                sqlstr = sqlstr & " and vehicle.vehiclesn=" & Long.Parse(VsnList)
            End If
            Dim reList As New List(Of ClassDailyReport)
            Using cr As IDataReader = SqlGetReader(dbConn, sqlstr, "GetDailyReportByVsnList")
                Do While cr.Read
                    Dim dr As ClassDailyReport = GetDailyReportFromReader(cr)
                    If dr IsNot Nothing Then
                        ' Vno is filled here from the joined column, because the shared mapper
                        ' only knows the daily table's own columns.
                        dr.Vno = cr.Item("vehicleno")
                        reList.Add(dr)
                    End If
                Loop
            End Using

            Return reList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByVsnList")
        End Try
        Return Nothing
    End Function
    Public Function GetDailyReportByTid(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal dbStr As String) As List(Of ClassDailyReport)
        Try
            Using dbConn As IDbConnection = GetIDbConntion(dbStr)
                dbConn.Open()
                Return GetDailyReportByTid(tid, startDate, endDate, dbConn)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetDailyReportByTid(ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal sqlCon As IDbConnection) As List(Of ClassDailyReport)
        Try
            Dim DateInMons As New List(Of DateInMonth)
            GetMonthStr(startDate, endDate, DateInMons)

            Dim reList As New List(Of ClassDailyReport)
            For Each dm As DateInMonth In DateInMons
                Dim l As List(Of ClassDailyReport) = GetDailyReportByTid(tid, sqlCon, dm)
                If l IsNot Nothing Then
                    reList.AddRange(l)
                End If
            Next

            Return reList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try

        Return Nothing
    End Function
    Public Function GetDailyReportByTid(ByVal tid As String, ByVal dbConn As IDbConnection, ByVal dm As DateInMonth) As List(Of ClassDailyReport)
        Try
            Dim tbname As String = Global.NetLibrary.GetTableName(dm.StartDate)
            Dim sqlstr As String = "select * from " & tbname & " WHERE currentTime >= '" & CStr(dm.StartDate) & "' AND currentTime < '" & CStr(dm.EndDate) & "'"
            If tid.Contains(",") Then
                Dim ss As String() = tid.Split(",")
                Dim s As String = String.Empty
                For Each vsn As String In ss
                    ' Single quotes are doubled so each terminal id stays inside its quoted
                    ' literal.
                    If vsn.Length > 0 Then
                        s = s & "or terminalid='" & vsn.Replace("'", "''") & "' "
                    End If
                Next
                ' Each entry adds "or terminalid='x' ", so Mid from position 3 with length
                ' s.Length-3 drops the leading "or" and the trailing space: "a,b" gives "
                ' terminalid='a' or terminalid='b'".
                s = Mid(s, 3, s.Length - 3)
                sqlstr = sqlstr & " and (" & s & ")"
            Else
                sqlstr = sqlstr & " and terminalid='" & tid.Replace("'", "''") & "'"
            End If


            ClassMyLog.WriteEntry(sqlstr)
            Dim reList As New List(Of ClassDailyReport)
            Using cr As IDataReader = SqlGetReader(dbConn, sqlstr, "GetDailyReportByTid")
                Do While cr.Read
                    Dim dr As ClassDailyReport = GetDailyReportFromReader(cr)
                    If dr IsNot Nothing Then
                        reList.Add(dr)
                    End If
                Loop
            End Using

            Return reList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByTid")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Every listed column must exist and convert to its property type. A missing column or a
    ''' DBNull value raises, the row comes back as Nothing, and both callers skip it rather than
    ''' stopping the read.
    ''' </summary>
    Public Function GetDailyReportFromReader(ByVal r As IDataReader) As ClassDailyReport
        Try
            Dim dr As New ClassDailyReport With {
.accCount = r.Item("accCount"),
.angle = r.Item("angle"),
.currentTime = r.Item("currentTime"),
.dataUsage = r.Item("dataUsage"),
.dayDistance = r.Item("dayDistance"),
.latitude = r.Item("latitude"),
.longititude = r.Item("longititude"),
.speed = r.Item("speed"),
.systemTime = r.Item("systemTime"),
.terminalid = r.Item("terminalid"),
.totalDistance = r.Item("totalDistance"),
.endDate = r.Item("endDate"),
.endLng = r.Item("endLng"),
.endLat = r.Item("endLat")
}
            Return dr
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportFromReader")
        End Try
        Return Nothing
    End Function


End Class
''' <summary>
''' One report row per terminal and time. The max and address fields are never set by the manager or
''' FromStr, so they stay at their defaults unless set elsewhere.
''' </summary>
Public Class ClassDailyReport
    Private accOnTimeStrValue As String = ""
    Public Property Vno As String
    Public Property terminalid As String
    Public Property totalDistance As Double
    Public Property dayDistance As Double
    Public Property accCount As Integer
    Public Property currentTime As Date = New Date
    Public Property longititude As Double
    Public Property latitude As Double
    Public Property endLat As Decimal
    Public Property maxAddr As String
    Public Property maxLat As Decimal
    Public Property maxLng As Decimal
    Public Property endLng As Decimal
    Public Property endDate As Date
    Public Property startAddr As String
    Public Property endAddr As String
    Public Property angle As Single
    Public Property speed As UInt16
    Public Property accOnTimeStr As String
        Get
            ' Treats angle as a count of seconds. CLng rounds to the nearest whole number, with
            ' halves going to the even neighbour, so 90.5 becomes 90 before
            ' ConvertSecondToHourStrChinese formats it.
            Return ConvertSecondToHourStrChinese(CLng(angle))
        End Get
        Set(value As String)
            accOnTimeStrValue = value
        End Set
    End Property
    Public Property dataUsage As Double
    Public Property systemTime As New Date
    Public Overrides Function ToString() As String
        ' Writes the twelve fields in the exact order FromStr reads them back. The end, max and
        ' address values are not included, so they do not survive a round trip.
        Return String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", terminalid, accCount, angle, currentTime, dataUsage, dayDistance, latitude, longititude, speed, totalDistance, systemTime, Vno)
    End Function
    Public Function FromStr(ByVal myRecStr() As String) As Boolean
        ' Fewer than twelve elements returns False with no property changed. Elements after the
        ' twelfth are ignored.
        If myRecStr.Length < 12 Then Return False
        Dim index As Integer = 0
        terminalid = myRecStr(index)
        index = index + 1
        ' Each string is converted implicitly to the property's type. A malformed field throws out
        ' of FromStr, since it has no handler, and leaves the earlier fields already assigned.
        accCount = myRecStr(index)
        index = index + 1
        angle = myRecStr(index)
        index = index + 1
        currentTime = myRecStr(index)
        index = index + 1
        dataUsage = myRecStr(index)
        index = index + 1
        dayDistance = myRecStr(index)
        index = index + 1
        latitude = myRecStr(index)
        index = index + 1
        longititude = myRecStr(index)
        index = index + 1
        speed = myRecStr(index)
        index = index + 1
        totalDistance = myRecStr(index)
        index = index + 1
        systemTime = myRecStr(index)
        index = index + 1
        Vno = myRecStr(index)
        Return True
    End Function

End Class
