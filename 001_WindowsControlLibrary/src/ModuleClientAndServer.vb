''' <summary>
''' Two helper modules for form controls. The first sets a pair of date-time pickers to a 24-hour
''' window that ends at 08:00 today, and turns a picker's value into a start or end phrase for a
''' report. The second shows a .wav file dialog owned by a sound-player control, copies the chosen
''' path into a text box and returns it.
''' </summary>
Module ModuleDateTimePicker
    Public Enum PickerState
        pickStart
        pickEnd
    End Enum


    Public Sub InitLoadOnDate(ByRef dateTimePickerStartTime As DateTimePicker, ByRef dateTimePickerEndTime As DateTimePicker)
        Dim T1 As Integer
        Dim T2 As Integer
        Dim T3 As Integer
        T1 = Year(Now)
        T2 = Month(Now)
        T3 = DateAndTime.Day(Now)
        Dim t4 As Date
        ' The time is fixed at 08:00 whatever the current clock says. For example, a call at 15:30
        ' on the 10th sets the end picker to 08:00 on the 10th and the start picker to 08:00 on
        ' the 9th.
        t4 = New Date(T1, T2, T3, 08, 0, 0)
        dateTimePickerEndTime.Value = t4
        t4 = DateAdd(DateInterval.Day, -1, t4)
        dateTimePickerStartTime.Value = t4


    End Sub
    Public Function GetReportStrings(dtpk As DateTimePicker, pk As PickerState) As String
        ' Any PickerState value outside the two cases below returns this empty string.
        GetReportStrings = String.Empty
        Dim t0 As DateTime = dtpk.Value
        Select Case pk
            Case PickerState.pickStart
                GetReportStrings = "从" + t0.ToString("yyyy年MM月dd日HH时mm分") + "开始"
            Case PickerState.pickEnd
                GetReportStrings = "到" + t0.ToString("yyyy年MM月dd日HH时mm分") + "结束"
        End Select
    End Function
End Module
Module ModuleSoundPlayer
    Public Function SelectAlertFile(ByRef openFileDialog As OpenFileDialog, ByRef f As UserControlSoundPlayer, alertTitle As String, displayTextBox As TextBox) As String
        With openFileDialog
            .Title = alertTitle
            .Filter = "*.wav|" + "*.wav"
            .FileName = ""
            .DefaultExt = "*.wav"
            .InitialDirectory = System.AppDomain.CurrentDomain.BaseDirectory
            ' If the dialog is cancelled or closed, the function returns Nothing and leaves the
            ' text box as it was.
            Dim dresult = .ShowDialog(f)
            If dresult = DialogResult.OK Then
                displayTextBox.Text = .FileName
                Return .FileName
            Else
                Return Nothing
            End If
        End With
    End Function
End Module
