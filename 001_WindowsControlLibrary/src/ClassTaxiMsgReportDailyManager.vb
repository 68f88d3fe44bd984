' Builds and stores daily per-vehicle counts of acknowledged taxi messages, and reads them back.
' When reporting is enabled, a timer object raises TimeArrial. The handler sets a window covering
' yesterday, calls GenerateReportByDate to count TaxiMsg rows per vehicle, and writes each result
' through Insert into taxiMsgReportDaily. GetDailyReportByDate reads stored rows back, filtered by
' date range and by center. Most operations come in pairs: an overload taking a connection string
' opens and disposes its own connection, and an overload taking an IDbConnection does the work.
' Failures are logged and returned as Nothing or -1.
Imports CommonDll, NetLibrary
Imports System.Data.SqlClient

Public Class ClassTaxiMsgReportDailyManager
    Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily)
    ''' <summary>
    ''' This is created only when reporting is enabled. While it stays Nothing, no TimeArrial event
    ''' can arrive, and the manager serves only direct calls.
    ''' </summary>
    Private WithEvents syncTimer As ClassExcuteOnTime
    ''' <summary>
    ''' The connection string is kept for the timer handler, which has no caller to supply one. The
    ''' public methods take their own dbStr instead.
    ''' </summary>
    Private _dbStr As String = ""
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="isEnableReport">默认不做任何子任务</param>
    Public Sub New(ByVal isEnableReport As Boolean, ByVal dbStr As String)
        If (isEnableReport) Then
            syncTimer = New ClassExcuteOnTime(1, Nothing)
        End If

        _dbStr = dbStr

    End Sub

    ''' <summary>
    ''' A failure anywhere in this handler is logged and does not propagate. That includes a Nothing
    ''' list from GenerateReportByDate, which makes the For Each throw.
    ''' </summary>
    Private Sub syncTimer_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles syncTimer.TimeArrial
        Try

            ' The window is yesterday from 00:00:00 to the end of 23:59:59, and both ends are
            ' inclusive in the query.
            Dim lastDay As DateTime = DateAdd(DateInterval.Day, -1, Now())
            ' Building the value from year, month and day drops lastDay's time of day. For
            ' example, a run at 01:30 covers the whole previous day, not the last 24 hours.
            Dim begin As New DateTime(lastDay.Year, lastDay.Month, lastDay.Day, 0, 0, 0)
            Dim endTime As New DateTime(lastDay.Year, lastDay.Month, lastDay.Day, 23, 59, 59)

            ' Each generated row carries endTime as its reportDate, so the stored date is
            ' yesterday at 23:59:59.
            Dim reportList = GenerateReportByDate(_dbStr, begin, endTime)
            For Each item In reportList
                ' Each vehicle gets its own connection. A row that fails returns -1 inside Insert
                ' and the loop goes on, so one bad row does not stop the others.
                Insert(_dbStr, item)
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "syncTimer_TimeArrial")
        End Try
    End Sub


   
    ''' <summary>
    ''' The Using block disposes the connection whether the call returns or throws. The caller gets
    ''' Nothing on failure and an empty list when nothing matches.
    ''' </summary>
    Public Function GetDailyReportByDate(ByVal dbStr As String, ByVal beginDate As DateTime, ByVal endDate As DateTime, ByVal centersn As Integer) As List(Of ClassTaxiMsgReportDaily)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetDailyReportByDate(sqlCon, beginDate, endDate, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects an already open connection, which stays owned by the caller. Stored rows are matched
    ''' to Vehicle by vehicle number and to _Grouping by VehicleSN, so only vehicles grouped under
    ''' centersn appear.
    ''' </summary>
    Public Function GetDailyReportByDate(ByVal sqlCon As IDbConnection, ByVal beginDate As DateTime, ByVal endDate As DateTime, ByVal centersn As Integer) As List(Of ClassTaxiMsgReportDaily)
        Try

            ' Both date bounds are inclusive and are written into the SQL text by String.Format,
            ' using the current culture's date format. A vehicle with several _Grouping rows for
            ' the same center returns its report rows once per grouping row.
            Dim sqlQuery As String = String.Format(" SELECT     taxiMsgReportDaily.*  FROM         Vehicle INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  taxiMsgReportDaily ON Vehicle.VehicleNO = taxiMsgReportDaily.ackVno  WHERE     (taxiMsgReportDaily.reportDate >= '{0}') AND (taxiMsgReportDaily.reportDate <= '{1}') and _Grouping.centersn={2}",
                                                   beginDate, endDate, centersn)
            Dim ReportModelList As New List(Of ClassTaxiMsgReportDaily)
            Using sdr As IDataReader = SqlGetReader(sqlCon, sqlQuery, "GetDailyReportByDate")
                While sdr.Read
                    ' A row that fails to map comes back as Nothing and is skipped, so the list
                    ' can be shorter than the number of rows read.
                    Dim ReportModel As ClassTaxiMsgReportDaily = GetClassFromReader(sdr)
                    If ReportModel IsNot Nothing Then
                        ReportModelList.Add(ReportModel)
                    End If
                End While
            End Using

            Return ReportModelList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDailyReportByDate")
        End Try
        Return Nothing
    End Function


    Public Function GenerateReportByDate(ByVal dbStr As String, ByVal beginDate As DateTime, ByVal endDate As DateTime) As List(Of ClassTaxiMsgReportDaily)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GenerateReportByDate(sqlCon, beginDate, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GenerateReportByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Expects an open connection. It counts one per TaxiMsg row with a non-empty ackTid that
    ''' matches a Vehicle.TerminalID, groups by vehicle number and orders by count ascending. A
    ''' vehicle with no acknowledged messages gets no row.
    ''' </summary>
    Public Function GenerateReportByDate(ByVal sqlCon As IDbConnection, ByVal beginDate As DateTime, ByVal endDate As DateTime) As List(Of ClassTaxiMsgReportDaily)
        Try

            Dim sqlQuery As String = String.Format("SELECT Vehicle.VehicleNO ,COUNT(Vehicle.VehicleNO) as ackCount  FROM TaxiMsg INNER JOIN  Vehicle ON TaxiMsg.ackTid = Vehicle.TerminalID  WHERE     (LEN(TaxiMsg.ackTid) > 0)  ")
            ' When beginDate equals endDate, no date condition is added, so the counts cover every
            ' message ever acknowledged. The upper bound takes in the whole second of endDate.
            If beginDate <> endDate Then
                ' With begin at 00:00:00 and end at 23:59:59, the upper bound becomes the next day
                ' at 00:00:00, exclusive. A message acknowledged at 23:59:59.5 is therefore still
                ' counted.
                sqlQuery = sqlQuery + " and (TaxiMsg.ackDate >= '" & beginDate & "') AND (TaxiMsg.ackDate < '" & endDate.AddSeconds(1) & "') "
            End If
            sqlQuery = sqlQuery + " group by Vehicle.VehicleNO order by ackCount "
            Dim ReportModelList As New List(Of ClassTaxiMsgReportDaily)
            Using sdr As IDataReader = SqlGetReader(sqlCon, sqlQuery, "GenerateReportByDate")
                While sdr.Read
                    ' sn is set to 0 because these rows have not been stored yet, and Insert never
                    ' writes sn.
                    Dim ReportModel As New ClassTaxiMsgReportDaily
                    ReportModel.ackCount = CType(sdr("ackCount"), Integer)
                    ReportModel.ackVno = CType(sdr("VehicleNO"), String)
                    ' Every row is stamped with the window's end, not with the individual
                    ' acknowledgement times.
                    ReportModel.reportDate = endDate
                    ReportModel.sn = 0
                    ReportModelList.Add(ReportModel)
                End While
            End Using

            Return ReportModelList

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GenerateReportByDate")
        End Try
        Return Nothing
    End Function


    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Insert
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiMsgReportDailyManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Expects an open connection. Only ackVno, ackCount and reportDate are written; sn is left to
    ''' the table. It returns whatever SqlExecuteNonQuery returns, or -1 when an exception is
    ''' logged.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Insert
        Try
            With t
                ' Doubling apostrophes keeps the vehicle number inside its SQL string literal: O'B
                ' becomes 'O''B'. A Nothing value formats as an empty string between the quotes.
                Dim safeVno As String = If(.ackVno Is Nothing, Nothing, .ackVno.Replace("'", "''"))
                Dim sqlQuery As String = String.Format(" INSERT INTO taxiMsgReportDaily " & _
                                                       " (ackVno, ackCount, reportDate) " & _
                                                       " VALUES     ('{0}',{1},'{2}')",
                                                       safeVno, .ackCount, .reportDate)
                Return SqlExecuteNonQuery(sqlCon, sqlQuery)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiMsgReportDailyManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Column names follow taxiMsgReportDaily, and values are converted implicitly. A missing
    ''' column or a DBNull value throws, is logged, and the method returns Nothing, which the caller
    ''' then skips.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiMsgReportDaily Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetClassFromReader
        Try
            Return New ClassTaxiMsgReportDaily With {.ackCount = r("ackCount"), .ackVno = r("ackVno"), .reportDate = r("reportDate"), .sn = r("sn")}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTaxiMsgReportDailyManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Every GetClassByFlag and GetListByFlag overload returns Nothing whatever flag is passed.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiMsgReportDaily Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassTaxiMsgReportDaily Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassTaxiMsgReportDaily Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassTaxiMsgReportDaily Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassTaxiMsgReportDaily) Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTaxiMsgReportDaily) Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassTaxiMsgReportDaily) Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassTaxiMsgReportDaily) Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Update, Delete and DeleteByFlag have empty bodies, so each returns the Integer default 0
    ''' without running any SQL.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Update
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Update
    End Function
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Delete
    End Function
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiMsgReportDaily) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).Delete
    End Function
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).DeleteByFlag
    End Function
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiMsgReportDaily).DeleteByFlag
    End Function

End Class
