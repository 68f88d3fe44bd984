Imports CommonDll.ClassMyLog

''' <summary>
''' Builds in/out zone reports from a batch of ClassZoneAlert items. Items are staged with Clear and
''' Add, then Batch hands them, or a given list, to a ClassZoneReportFilter. That filter's
''' FilterBegin and FilterChange events append the alerts they carry to zrList. GetZoneReport then
''' pairs the collected alerts into ClassZoneAlertReport entries, so it reflects only what the
''' handlers gathered during the last Batch.
''' </summary>
Public Class ClassZoneReportManager

    Private WithEvents zoneReportFilter As New ClassZoneReportFilter

    ''' <summary>
    ''' Collects the alerts raised by the filter's events; it is cleared at the start of every Batch
    ''' and read by GetZoneReport.
    ''' </summary>
    Private zrList As New List(Of ClassZoneAlert)

    ''' <summary>
    ''' A staging list filled by Add and emptied only by Clear. The parameterless Batch reads it but
    ''' does not clear it.
    ''' </summary>
    Private zrListTmp As New List(Of ClassZoneAlert)

    Private Sub zoneReportFilter_FilterBegin(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState) _
        Handles zoneReportFilter.FilterBegin


        Try
            zrList.Add(za)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "zoneReportFilter_FilterBegin")
        End Try
    End Sub

    Private Sub zoneReportFilter_FilterChange(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState) _
        Handles zoneReportFilter.FilterChange

        Try
            zrList.Add(za)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "zoneReportFilter_FilterChange")
        End Try

    End Sub

    Public Sub Clear()
        zrListTmp.Clear()
    End Sub

    Public Sub Add(ByVal zr As ClassZoneAlert)
        zrListTmp.Add(zr)
    End Sub

    Public Sub Batch()
        Try
            ' Clearing before the filter runs keeps alerts from an earlier batch out of the next
            ' report.
            zrList.Clear()
            zoneReportFilter.BatchReport(zrListTmp)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassZoneReportManager_Batch")
        End Try
    End Sub

    Public Sub Batch(ByVal cza As List(Of ClassZoneAlert))
        Try
            zrList.Clear()
            zoneReportFilter.BatchReport(cza)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassZoneReportManager_Batch")
        End Try
    End Sub

    Public Function GetZoneReport() As List(Of ClassZoneAlertReport)
        Try
            Dim r As New List(Of ClassZoneAlertReport)

            Dim i As Integer = 0
            ' Each 出区域 alert yields one report. The alert just before it is the in-zone alert, and
            ' the one two places back is the previous out alert. For example, [in A, out B, in C,
            ' out D] gives (A, B, empty) and then (C, D, B). 停留时间到 alerts produce no report but
            ' still occupy positions.
            While i < zrList.Count
                Dim za = zrList(i)
                Select Case za.ZoneAlertType
                    Case EnumZoneState.停留时间到
                        '//这个是停留时间控制,不计入
                    Case EnumZoneState.出区域
                        '//这个时候，zalist(i-1)的越界时间已经可以确定
                        If i > 0 Then
                            Dim zr As New ClassZoneAlertReport()
                            zr.Vsn = za.Vsn
                            zr.InZoneAlert = zrList(i - 1)
                            zr.OutZoneAlert = zrList(i)
                            If i > 1 Then
                                zr.LastOutZoneAlert = zrList(i - 2)
                            Else
                                zr.LastOutZoneAlert = New ClassZoneAlert
                            End If
                            r.Add(zr)
                        Else
                            ' Reached only when the very first collected alert is an exit, so an
                            ' empty ClassZoneAlert stands in for both the entry and the previous
                            ' exit.
                            Dim zr As New ClassZoneAlertReport()
                            zr.Vsn = za.Vsn
                            zr.InZoneAlert = New ClassZoneAlert
                            zr.OutZoneAlert = zrList(i)
                            If i > 1 Then
                                zr.LastOutZoneAlert = zrList(i - 2)
                            Else
                                zr.LastOutZoneAlert = New ClassZoneAlert
                            End If
                            r.Add(zr)
                            zr.ToString()
                        End If

                End Select

                i += 1
            End While


            Return r

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetZoneReport")
        End Try
        Return Nothing
    End Function

End Class
