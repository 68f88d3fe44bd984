' Sorts a batch of extended-info messages into five report lists by handing the batch to an inner
' ClassSpeedReport and collecting each report it raises through its five events.
' BatchExtendInfoForSpeedChange empties every list and then passes the batch on. Each event goes
' to a private handler, which forwards it to the matching public add method. Those add methods can
' also be called directly, and each one drops null reports and reports already in its list. The
' read-only properties return the live lists themselves, so anything a caller does to them changes
' this manager's state.
Imports CommonDll
Public Class ClassSpeedReportManager
    Public Sub New()

    End Sub

    ''' <summary>
    ''' WithEvents together with the Handles clauses below means only this one instance feeds the
    ''' lists. Reports from any other ClassSpeedReport never arrive here.
    ''' </summary>
    Private WithEvents cSpeedReport As New ClassSpeedReport
    ''' <summary>
    ''' Backing store for overSpeedList. The property hands out this same list object, so the list
    ''' itself is never replaced.
    ''' </summary>
    Private overSpeedListValue As New List(Of ClassExtendInfoReport)
    Private lowSpeedListValue As New List(Of ClassExtendInfoReport)
    Private normalRunListValue As New List(Of ClassExtendInfoReport)
    Private RunListValue As New List(Of ClassExtendInfoReport)
    Private stopListValue As New List(Of ClassExtendInfoReport)
    Public ReadOnly Property overSpeedList As List(Of ClassExtendInfoReport)
        Get
            Return overSpeedListValue
        End Get
    End Property
    Public ReadOnly Property lowSpeedList As List(Of ClassExtendInfoReport)
        Get
            Return lowSpeedListValue
        End Get
    End Property
    Public ReadOnly Property normalRunList As List(Of ClassExtendInfoReport)
        Get
            Return normalRunListValue
        End Get
    End Property
    Public ReadOnly Property RunList As List(Of ClassExtendInfoReport)
        Get
            Return RunListValue
        End Get
    End Property
    Public ReadOnly Property stopList As List(Of ClassExtendInfoReport)
        Get
            Return stopListValue
        End Get
    End Property

    ''' <summary>
    ''' Empties all five lists but keeps the same list objects. References that callers got earlier
    ''' stay valid and show the lists as empty.
    ''' </summary>
    Public Sub Clear()
        normalRunListValue.Clear()
        overSpeedListValue.Clear()
        lowSpeedListValue.Clear()
        RunListValue.Clear()
        stopListValue.Clear()
    End Sub
    ''' <summary>
    ''' Each handler has its own Try block. A failure while adding one report is logged under the
    ''' handler's name and does not reach the event's raiser.
    ''' </summary>
    Private Sub cSpeedReport_lowSpeed_Event(sender As Object, SpeedReport As ClassExtendInfoReport) Handles cSpeedReport.lowSpeed_Event
        Try
            lowSpeedListAdd(SpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cSpeedReport_lowSpeed_Event")
        End Try
    End Sub
    ''' <summary>
    ''' The duplicate test uses List.Contains, which compares with the report type's Equals and
    ''' scans the whole list. Adding n reports one by one therefore costs about n²/2 comparisons. A
    ''' null report is ignored.
    ''' </summary>
    Public Sub lowSpeedListAdd(speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing AndAlso Not lowSpeedListValue.Contains(speedReport) Then
                lowSpeedListValue.Add(speedReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "lowSpeedListAdd")
        End Try

    End Sub

    Private Sub cSpeedReport_NormalRun_Event(sender As Object, speedReport As ClassExtendInfoReport) Handles cSpeedReport.NormalRun_Event
        Try
            NormalRunListAdd(speedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cSpeedReport_NormalRun_Event")
        End Try
    End Sub
    ''' <summary>
    ''' Same rule as lowSpeedListAdd: a null report or one already in the list is not added.
    ''' </summary>
    Public Sub NormalRunListAdd(speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing AndAlso Not normalRunListValue.Contains(speedReport) Then
                normalRunListValue.Add(speedReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "NormalRunListAdd")
        End Try
    End Sub
    Private Sub cSpeedReport_overSpeed_Event(sender As Object, SpeedReport As ClassExtendInfoReport) Handles cSpeedReport.overSpeed_Event
        Try
            overSpeedListAdd(SpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cSpeedReport_overSpeed_Event")
        End Try
    End Sub
    Public Sub overSpeedListAdd(speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing AndAlso Not overSpeedListValue.Contains(speedReport) Then
                overSpeedListValue.Add(speedReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "overSpeedListAdd")
        End Try
    End Sub
    Private Sub cSpeedReport_Run_Event(sender As Object, speedReport As ClassExtendInfoReport) Handles cSpeedReport.Run_Event
        Try
            RunListAdd(speedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cSpeedReport_Run_Event")
        End Try
    End Sub
    ''' <summary>
    ''' RunList is filled independently of the other four lists. Whether a report also lands in
    ''' another list depends only on which events the inner object raises for it.
    ''' </summary>
    Public Sub RunListAdd(speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing AndAlso Not RunListValue.Contains(speedReport) Then
                RunListValue.Add(speedReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RunListAdd")
        End Try
    End Sub
    Private Sub cSpeedReport_Stop_Event(sender As Object, speedReport As ClassExtendInfoReport) Handles cSpeedReport.Stop_Event
        Try
            StopListAdd(speedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "cSpeedReport_Stop_Event")
        End Try
    End Sub
    ''' <summary>
    ''' A stop report already in stopList is skipped, so raising the same report twice still leaves
    ''' a single entry.
    ''' </summary>
    Public Sub StopListAdd(speedReport As ClassExtendInfoReport)
        Try
            If Not speedReport Is Nothing AndAlso Not stopListValue.Contains(speedReport) Then
                stopListValue.Add(speedReport)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "StopListAdd")
        End Try
    End Sub
    ''' <summary>
    ''' Clear runs first, so reports raised for this batch go into empty lists instead of piling up
    ''' with results from earlier calls. osg and lsg are passed on unchanged.
    ''' </summary>
    Public Sub BatchExtendInfoForSpeedChange(extendInfoList As List(Of ClassSendMsg), osg As Integer, lsg As Integer)
        Clear()
        cSpeedReport.BatchExtendInfoForSpeedChange(extendInfoList, osg, lsg)
    End Sub
End Class
