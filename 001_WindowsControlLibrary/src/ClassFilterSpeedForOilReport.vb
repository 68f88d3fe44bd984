''' <summary>
''' Splits a list of ClassSendMsg records into runs by MyRecSpeed and hands each run to listeners
''' through an event. FilterStop collects zero-speed runs and FilterRun collects non-zero runs. Each
''' run ends with the first record of the other kind, and that record is included. Both methods pass
''' the same list object as sender and argument, then clear it and reuse it. A handler that keeps
''' the records must copy them before returning.
''' </summary>
Class ClassFilterSpeedForOilReport
    Public Event StopExtendInfoList(ByVal sender As Object, ByVal extendInfoList As List(Of ClassSendMsg))
    Public Event RunExtendInfoList(ByVal sender As Object, ByVal extendInfoList As List(Of ClassSendMsg))
    Public Sub FilterStop(ByVal extendInfoList As List(Of ClassSendMsg))
        Try
            Dim i As Integer = 0
            Dim speedZeroList As New List(Of ClassSendMsg)
            While i < extendInfoList.Count
                If extendInfoList(i).MyRecSpeed = 0 Then
                    speedZeroList.Add(extendInfoList(i))
                ElseIf speedZeroList.Count > 0 Then
                    If speedZeroList(speedZeroList.Count - 1).MyRecSpeed = 0 Then
                        speedZeroList.Add(extendInfoList(i))
                        RaiseEvent StopExtendInfoList(speedZeroList, speedZeroList)
                        speedZeroList.Clear()
                    End If
                End If
                i += 1
            End While
            ' A run still open when the loop ends, such as the trailing [0] above, is raised
            ' without a closing record.
            If speedZeroList.Count > 0 Then
                RaiseEvent StopExtendInfoList(speedZeroList, speedZeroList)
                speedZeroList.Clear()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FilterStop")
        End Try
    End Sub

    Public Sub FilterRun(ByVal extendInfoList As List(Of ClassSendMsg))
        Try
            Dim i As Integer = 0
            Dim speedZeroList As New List(Of ClassSendMsg)
            While i < extendInfoList.Count
                If extendInfoList(i).MyRecSpeed <> 0 Then
                    speedZeroList.Add(extendInfoList(i))
                ElseIf speedZeroList.Count > 0 Then
                    If speedZeroList(speedZeroList.Count - 1).MyRecSpeed <> 0 Then
                        speedZeroList.Add(extendInfoList(i))
                        RaiseEvent RunExtendInfoList(speedZeroList, speedZeroList)
                        speedZeroList.Clear()
                    End If
                End If
                i += 1
            End While
            If speedZeroList.Count > 0 Then
                RaiseEvent RunExtendInfoList(speedZeroList, speedZeroList)
                speedZeroList.Clear()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FilterRun")
        End Try
    End Sub

End Class
