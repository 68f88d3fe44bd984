''' <summary>
''' Collects alert messages into per-type lists and keeps running totals for seven alarm kinds in
''' one shared ClassAlertCounter. Each successful Add stores the message under its AlertType, raises
''' the matching counter and then raises TerminalAlert with that same counter object. Handlers
''' therefore see cumulative totals rather than a snapshot. GetAlertMsgByAlertLabelType hands back
''' the stored list itself, so later Adds of that type show up in a list a caller already holds.
''' Failures are written to the application log instead of being thrown.
''' </summary>
Public Class AlertMsgList
    Private alertMsgDict As Dictionary(Of WindowsControlLibrary.EnumGBAlarm, List(Of WindowsControlLibrary.ClassAlertMsg))
    Private alertCounter As ClassAlertCounter
    Public Event TerminalAlert(ByVal sender As Object, ByVal e As ClassAlertCounter)
    Public Sub New()
        Me.alertMsgDict = New Dictionary(Of WindowsControlLibrary.EnumGBAlarm, List(Of WindowsControlLibrary.ClassAlertMsg))()
        Me.alertCounter = New ClassAlertCounter()
    End Sub
    Public Sub Add(ByVal alertMsg As WindowsControlLibrary.ClassAlertMsg)
        Try
            ' A Nothing message is ignored silently: nothing is stored, counted or raised.
            If Not (alertMsg Is Nothing) Then
                If Me.alertMsgDict.ContainsKey(alertMsg.AlertType) Then
                    Dim list1 As List(Of WindowsControlLibrary.ClassAlertMsg) = Me.alertMsgDict(alertMsg.AlertType)
                    list1.Add(alertMsg)
                Else
                    Dim list2 As New List(Of WindowsControlLibrary.ClassAlertMsg)()
                    list2.Add(alertMsg)
                    Me.alertMsgDict.Add(alertMsg.AlertType, list2)
                End If

                ' Types with no case here are still stored and still raise the event, but they
                ' leave every counter unchanged.
                Select Case alertMsg.AlertType
                    Case WindowsControlLibrary.EnumGBAlarm.超速报警
                        Me.alertCounter.LabelOverSpeedCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.终端主电源掉电
                        Me.alertCounter.LabelCutOffCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.偏离路线报警
                        Me.alertCounter.LabelPathAwayCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.疲劳驾驶报警
                        Me.alertCounter.LabelPilaojiashiCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.进入区域报警
                        Me.alertCounter.LabelZoneInCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.离开区域报警
                        Me.alertCounter.LabelZoneOutCount += 1
                    Case WindowsControlLibrary.EnumGBAlarm.超时停车
                        Me.alertCounter.LabelLongTimeStopCount += 1
                    Case Else

                End Select
                RaiseEvent TerminalAlert(New Object, Me.alertCounter)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddAlert")
        End Try
    End Sub


    Public Function GetAlertMsgByAlertLabelType(ByVal alt As WindowsControlLibrary.EnumGBAlarm) As List(Of WindowsControlLibrary.ClassAlertMsg)

        Try
            If Me.alertMsgDict.ContainsKey(alt) Then
                Return Me.alertMsgDict(alt)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByAlertLabelType")
        End Try

        ' Reached when no message of that type has been added yet, so callers must handle Nothing
        ' rather than an empty list.
        Return Nothing
    End Function
End Class
