' Keeps received alert messages grouped by alarm type and keeps running per-type counts. Add
' appends a message to its type's list, bumps the matching counter and raises TerminalAlert with
' the shared counter object. GetAlertMsgByAlertLabelType hands back the stored list for one type.
Imports CommonDll
Imports WindowsControlLibrary

Public Class AlertMsgList

    Private alertMsgDict As New Dictionary(Of EnumGBAlarm, List(Of ClassAlertMsg))
    ''' <summary>
    ''' One counter instance lives for the life of this object and goes out with every event, so
    ''' handlers see cumulative totals and all share that same object.
    ''' </summary>
    Private alertCounter As New ClassAlertCounter

    Public Event TerminalAlert(sender As Object, e As ClassAlertCounter)
    Public Sub Add(alertMsg As ClassAlertMsg)
        Try
            If alertMsg IsNot Nothing Then
                If alertMsgDict.ContainsKey(alertMsg.AlertType) Then
                    Dim tempValue = alertMsgDict(alertMsg.AlertType)
                    tempValue.Add(alertMsg)
                Else
                    Dim list As New List(Of ClassAlertMsg)
                    list.Add(alertMsg)
                    alertMsgDict.Add(alertMsg.AlertType, list)
                End If

                With alertCounter
                    ' Types without a case, such as any low-speed alarm, are still stored in the
                    ' dictionary but no counter changes; LabelLowSpeedCount is never incremented
                    ' here.
                    Select Case alertMsg.AlertType
                        Case EnumGBAlarm.ReportSpeed
                            .LabelOverSpeedCount += 1
                        Case EnumGBAlarm.BreakOil
                            .LabelCutOffCount += 1
                        Case EnumGBAlarm.PathAway
                            .LabelPathAwayCount += 1
                        Case EnumGBAlarm.Pilaojiashi
                            .LabelPilaojiashiCount += 1
                        Case EnumGBAlarm.ZoneIn
                            .LabelZoneInCount += 1
                        Case EnumGBAlarm.ZoneOut
                            .LabelZoneOutCount += 1
                        Case EnumGBAlarm.StopCar
                            .LabelLongTimeStopCount += 1
                    End Select
                End With

                ' The sender is a new bare Object rather than Me.
                RaiseEvent TerminalAlert(New Object, alertCounter)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddAlert")
        End Try
    End Sub

    Public Function GetAlertMsgByAlertLabelType(alt As EnumGBAlarm) As List(Of ClassAlertMsg)
        Try
            If alertMsgDict.ContainsKey(alt) Then
                ' This is the live stored list, so later Add calls also show up in a list a caller
                ' already holds.
                Return alertMsgDict(alt)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByAlertLabelType")
        End Try
        ' An alarm type never added gives Nothing rather than an empty list, so callers must check
        ' for it.
        Return Nothing
    End Function

End Class
