' Builds a taxi call report for a date range from the TaxiMsg and Vehicle tables. BatchReport
' first runs four scalar counts of calls by callType, then four grouped per-vehicle answer
' queries, and merges those lists into one row per vehicle taken from the vehicle info manager.
' The grouped queries and the vehicle list can be narrowed to a terminal id list, while the four
' call totals always cover every message in the range. ClassTaxiCallReportTotal and
' ClassTaxiCallReportDcJd compute their totals in getters from their component counts. Any
' exception is logged as critical, and Nothing is returned instead of a partial report.
Imports NetLibrary
Imports System.Data
Imports CommonDll

Namespace Taxi
Public Class ClassTaxiCallReportManager
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Opens and owns a connection for the overload below, and the Using block disposes it on every
    ''' path. That overload catches its own errors, so this catch mainly covers building or opening
    ''' the connection; either way the result is Nothing.
    ''' </summary>
    Public Function BatchReport(centersn As Integer, dbStr As String, startDate As Date, endDate As Date, tidList As List(Of String), viManager As ClassVehicleInfoManager) As ClassTaxiCallReportTotal
        Try
            Using dbConn = ModuleSql.GetIDbConntion(dbStr)
                dbConn.Open()
                Return BatchReport(centersn, dbConn, startDate, endDate, tidList, viManager)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchReport" & ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads one row of a grouped query, so the column names must match the vehicleNo and jdcount
    ''' aliases in the SQL.
    ''' </summary>
    Private Function GetClassFromReader(r As IDataReader) As ClassTaxiCallReportBasic
        Dim output As New ClassTaxiCallReportBasic
        output.jdCount = CType(r("jdCount"), Integer)
        output.vehicleNo = CType(r("vehicleNo"), String)
        Return output
    End Function
    ''' <summary>
    ''' Reads every row into a list before the reader is disposed, so the connection is free for the
    ''' next query. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Private Function GetListFromReader(dbConn As IDbConnection, cmdTxt As String, cmdSrc As String) As List(Of ClassTaxiCallReportBasic)
        Dim output As New List(Of ClassTaxiCallReportBasic)
        Using r = ModuleSql.SqlGetReader(dbConn, cmdTxt, cmdSrc)
            While r.Read
                Dim jdBasic = GetClassFromReader(r)
                If jdBasic IsNot Nothing Then
                    output.Add(jdBasic)
                End If
            End While
        End Using
        Return output
    End Function
    ''' <summary>
    ''' Both dates are inserted as strings with their default formatting and compared inclusively on
    ''' both ends, so the range runs from startDate through endDate's exact time.
    ''' </summary>
    Public Function BatchReport(centersn As Integer, dbConn As IDbConnection, startDate As Date, endDate As Date, tidList As List(Of String), viManager As ClassVehicleInfoManager) As ClassTaxiCallReportTotal
        Try

            Dim reportData As New ClassTaxiCallReportTotal
            Dim cmdText As String = String.Format("Select COUNT(*) As jdcount from TaxiMsg where (TaxiMsg.sendDate >= '{0}' ) AND (TaxiMsg.sendDate <= '{1}' ) and calltype in (0,2)", startDate, endDate)
            ' Phone calls are callType 0 or 2, and the next three counts take callType 5, 3 and 4
            ' in turn. None of these four totals is filtered by tidList or centersn.
            reportData.phoneCallCount = CInt(ModuleSql.SqlGetExecuteScalar(dbConn, cmdText))
            cmdText = String.Format("Select COUNT(*) As jdcount from TaxiMsg where (TaxiMsg.sendDate >= '{0}' ) AND (TaxiMsg.sendDate <= '{1}' ) and calltype in (5)", startDate, endDate)
            reportData.androidAppCallCount = CInt(ModuleSql.SqlGetExecuteScalar(dbConn, cmdText))

            cmdText = String.Format("Select COUNT(*) As jdcount from TaxiMsg where (TaxiMsg.sendDate >= '{0}' ) AND (TaxiMsg.sendDate <= '{1}' ) and calltype in (3)", startDate, endDate)
            reportData.wxCallCount = CInt(ModuleSql.SqlGetExecuteScalar(dbConn, cmdText))

            cmdText = String.Format("Select COUNT(*) As jdcount from TaxiMsg where (TaxiMsg.sendDate >= '{0}' ) AND (TaxiMsg.sendDate <= '{1}' ) and calltype in (4)", startDate, endDate)
            reportData.autoCallCount = CInt(ModuleSql.SqlGetExecuteScalar(dbConn, cmdText))
            Dim strAcktid = ""
            ' With an empty tidList the filter stays empty and the grouped queries cover every
            ' terminal. Otherwise the filter becomes an IN list of quoted ids.
            If tidList.Count > 0 Then
                strAcktid = String.Format("  and  taximsg.ackTid in ({0}) ", GetTidInList(tidList))
            End If
            ' Groups answered phone calls by vehicle for acknowledging terminal ids of length 11,
            ' and the next query does the same for length 10. The inner join drops messages whose
            ' ackTid matches no Vehicle row.
            cmdText = String.Format("SELECT    Vehicle.VehicleNO as  vehicleNo, COUNT(*) As jdcount
FROM      TaxiMsg INNER JOIN
                Vehicle ON TaxiMsg.ackTid = Vehicle.TerminalID
WHERE   (TaxiMsg.sendDate >= '{0}') AND (TaxiMsg.sendDate <= '{1}') AND (TaxiMsg.callType IN (0, 2)) and len(acktid)=11 {2} 
group by vehicleno order by jdcount desc", startDate, endDate, strAcktid)
            reportData.dpDhJdList = GetListFromReader(dbConn, cmdText, "1")
            ' Rebuilds the same filter string as above, so the value is unchanged.
            If tidList.Count > 0 Then
                strAcktid = String.Format("  and  TaxiMsg.ackTid in({0}) ", GetTidInList(tidList))
            End If

            cmdText = String.Format("SELECT    Vehicle.VehicleNO as  vehicleNo, COUNT(*) As jdcount
FROM      TaxiMsg INNER JOIN
                Vehicle ON TaxiMsg.ackTid = Vehicle.TerminalID
WHERE   (TaxiMsg.sendDate >= '{0}') AND (TaxiMsg.sendDate <= '{1}') AND (TaxiMsg.callType IN (0, 2)) and len(acktid)=10 {2} 
group by vehicleno order by jdcount desc", startDate, endDate, strAcktid)
            reportData.xpDhJdList = GetListFromReader(dbConn, cmdText, "2")

            If tidList.Count > 0 Then
                strAcktid = String.Format("  and  TaxiMsg.ackTid in({0}) ", GetTidInList(tidList))
            End If
            cmdText = String.Format("SELECT    Vehicle.VehicleNO as  vehicleNo, COUNT(*) As jdcount
FROM      TaxiMsg INNER JOIN
                Vehicle ON TaxiMsg.ackTid = Vehicle.TerminalID
WHERE   (TaxiMsg.sendDate >= '{0}') AND (TaxiMsg.sendDate <= '{1}') AND (TaxiMsg.callType IN (3)) and len(acktid)=11 {2} 
group by vehicleno order by jdcount desc", startDate, endDate, strAcktid)
            reportData.dpWxJdList = GetListFromReader(dbConn, cmdText, "3")

            ' Uses callType 5 and length-11 ids, with the strAcktid value left from the block
            ' above.
            cmdText = String.Format("SELECT    Vehicle.VehicleNO as  vehicleNo, COUNT(*) As jdcount
FROM      TaxiMsg INNER JOIN
                Vehicle ON TaxiMsg.ackTid = Vehicle.TerminalID
WHERE   (TaxiMsg.sendDate >= '{0}') AND (TaxiMsg.sendDate <= '{1}') AND (TaxiMsg.callType IN (5)) and len(acktid)=11 {2} 
group by vehicleno order by jdcount desc", startDate, endDate, strAcktid)
            reportData.dpAppJdList = GetListFromReader(dbConn, cmdText, "4")

            Dim vList As New List(Of ClassVehicleInfo)
            ' The vehicle list decides which vehicles appear: the given terminals when tidList is
            ' non-empty, otherwise every vehicle for centersn under the arguments shown. Vehicles
            ' with no answers still get a row with zero counts. Answer rows for vehicles outside
            ' this list are left out of dcJdList and of the ack totals.
            If tidList.Count > 0 Then
                vList = viManager.GetVehicleListByTidList(dbConn, tidList)
            Else
                vList = viManager.GetVehicleListByCentersn(centersn, dbConn, False, EnumReviewStatus.全部, False, -1, False)
            End If

            ' A Nothing vehicle list ends the whole report instead of returning the counts
            ' gathered so far.
            If vList Is Nothing Then Return Nothing
            Dim v_jdList As New List(Of ClassTaxiCallReportDcJd)
            For Each vi In vList
                Dim jdItem As New ClassTaxiCallReportDcJd
                With jdItem
                    ' Each per-type count is added both to the vehicle row and to the matching
                    ' report-wide ack total, so ackTotal equals the sum of jdCount over dcJdList.
                    .androidJdCount = GetJdCount(reportData.dpAppJdList, vi.VehicleNO)
                    reportData.androidAckCount += .androidJdCount

                    .dpPhoneJdCount = GetJdCount(reportData.dpDhJdList, vi.VehicleNO)
                    reportData.dpPhoneAckCount += .dpPhoneJdCount
                    .xpPhoneJdCount = GetJdCount(reportData.xpDhJdList, vi.VehicleNO)
                    reportData.xpPhoneAckCount += .xpPhoneJdCount
                    .wxJdCount = GetJdCount(reportData.dpWxJdList, vi.VehicleNO)
                    reportData.wxAckCount += .wxJdCount
                    .vehicleNo = vi.VehicleNO
                End With
                reportData.dcJdList.Add(jdItem)
            Next

            ' Sorts rows by total answers, highest first. List.Sort is not stable, so vehicles
            ' with equal totals may come out in any order.
            reportData.dcJdList.Sort(Function(a As ClassTaxiCallReportDcJd, b As ClassTaxiCallReportDcJd) b.jdCount.CompareTo(a.jdCount))
            Return reportData
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchReport" & ex.Message)
        End Try
        Return Nothing
    End Function
    Private Function GetTidInList(tidList As List(Of String)) As String
        ' Quotes each id and doubles any embedded single quotes for the SQL IN list, and a null id
        ' becomes an empty quoted string. For example, A1 and O'B give 'A1','O''B'.
        Return String.Join(",", tidList.Select(Function(tid) "'" & If(tid, "").Replace("'", "''") & "'"))
    End Function
    Private Function GetJdCount(jdList As List(Of ClassTaxiCallReportBasic), vno As String) As Integer
        ' Each grouped query has one row per vehicle number, so at most one entry matches. A
        ' vehicle absent from the list counts as zero.
        Dim data = jdList.Select(Function(jdBasic) jdBasic).Where(Function(jdBasic) jdBasic.vehicleNo = vno).ToList()
        If data Is Nothing Then Return 0
        If data.Count = 0 Then Return 0
        Return data.Item(0).jdCount
    End Function
End Class
''' <summary>
''' callTotal and ackTotal are computed on each read from the count properties, so assigning either
''' one does not change what it returns.
''' </summary>
Public Class ClassTaxiCallReportTotal
    Private ackTotalValue As Integer
    Private callTotalValue As Integer

    Public Property ackTotal As Integer
        Get
            Return androidAckCount + dpPhoneAckCount + wxAckCount + xpPhoneAckCount
        End Get
        Set(value As Integer)
            Me.ackTotalValue = value
        End Set
    End Property

    Public Property callTotal As Integer
        Get
            ' Adds the four call-type counts from the scalar queries; for example, 10 phone, 3 wx,
            ' 4 app and 1 auto calls give 18.
            Return phoneCallCount + wxCallCount + androidAppCallCount + autoCallCount
        End Get
        Set(value As Integer)
            Me.callTotalValue = value
        End Set
    End Property

    Public Property phoneCallCount As Integer
    Public Property autoCallCount As Integer
    Public Property xpPhoneAckCount As Integer
    Public Property dpPhoneAckCount As Integer
    Public Property androidAppCallCount As Integer
    Public Property androidAckCount As Integer
    Public Property wxAckCount As Integer
    Public Property wxCallCount As Integer
    ''' <summary>
    ''' Each list holds the rows of one grouped query as returned, and dcJdList holds the merged
    ''' per-vehicle rows.
    ''' </summary>
    Public Property dpDhJdList As New List(Of ClassTaxiCallReportBasic)
    Public Property xpDhJdList As New List(Of ClassTaxiCallReportBasic)
    Public Property dpAppJdList As New List(Of ClassTaxiCallReportBasic)
    Public Property dpWxJdList As New List(Of ClassTaxiCallReportBasic)

    Public Property dcJdList As New List(Of ClassTaxiCallReportDcJd)
End Class
''' <summary>
''' One merged report row per vehicle, filled in BatchReport from the four grouped lists.
''' </summary>
Public Class ClassTaxiCallReportDcJd
    Private jdCountValue As Integer

    Public Property dpPhoneJdCount As Integer
    Public Property xpPhoneJdCount As Integer
    Public Property androidJdCount As Integer
    Public Property wxJdCount As Integer

    Public Sub New()
        ' Setting jdCount here leaves its value unchanged, because the getter always returns the
        ' sum of the four per-type counts.
        Me.jdCount = 0
        Me.vehicleNo = ""
    End Sub

    Public Property jdCount As Integer
        Get
            ' For example, 2 wx, 3 dpPhone, 1 android and 0 xpPhone answers give a jdCount of 6,
            ' the key BatchReport sorts on.
            Return wxJdCount + dpPhoneJdCount + androidJdCount + xpPhoneJdCount
        End Get
        Set(value As Integer)
            jdCountValue = value
        End Set
    End Property

    Public Property vehicleNo As String
End Class

''' <summary>
''' One vehicle's count from a grouped query, defaulting to zero and an empty vehicle number.
''' </summary>
Public Class ClassTaxiCallReportBasic
    Public Property jdCount As Integer
    Public Property vehicleNo As String

    Public Sub New()
        Me.jdCount = 0
        Me.vehicleNo = ""
    End Sub

End Class
End Namespace
