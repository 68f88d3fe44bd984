' Builds a comma-separated parameter string from whichever tab of the mode tab control is
' selected, starting with a numeric mode code. The constructor fills the seven per-day combo boxes
' with the values 1 to 8. GetParaSet then reads checkboxes, masked time boxes, a date picker, a
' numeric box or those combo boxes, depending on the tab. The result is kept in the shared para
' field.
Imports NetLibrary
Imports System.Drawing.Drawing2D

Public Class UserControlLongTimeControl
    ''' <summary>
    ''' Holds the last string built. If no case matches, or an exception is thrown, GetParaSet
    ''' returns the previous value, which is Nothing before the first successful call.
    ''' </summary>
    Dim para As String

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou1)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou2)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou3)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou4)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou5)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou6)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou7)

    End Sub

    ''' <summary>
    ''' Binds the values 1 to 8 and selects index 0, so each day defaults to 1.
    ''' </summary>
    Sub InitComboBoxUnIntervalSleep(ByVal cmb As ComboBox)
        Dim data(0 To 7) As Integer
        data(0) = 1
        data(1) = 2
        data(2) = 3
        data(3) = 4
        data(4) = 5
        data(5) = 6
        data(6) = 7
        data(7) = 8
        cmb.DataSource = data
        cmb.SelectedIndex = 0
    End Sub
    Public Function GetParaSet() As String
        Try
            ' The tab's Name string chooses the format, so renaming a tab page makes that page
            ' produce no new string.
            Select Case TabControlWorkMode.SelectedTab.Name
                Case "TabPageStandardSleepMode"

                    ' Each CheckState becomes its numeric value, 0 unchecked or 1 checked, giving
                    ' for example "1,1,0,1,1,1,0,0,".
                    para = "1," & CheckBoxZhou1.CheckState & "," & CheckBoxZhou2.CheckState & "," & CheckBoxZhou3.CheckState & "," & CheckBoxZhou4.CheckState & "," & CheckBoxZhou5.CheckState & "," & CheckBoxZhou6.CheckState & "," & CheckBoxZhou7.CheckState & ","
                    ' The seven times are joined with no separator after their colons are removed,
                    ' so "08:30" then "17:45" gives "08301745".
                    para = para & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou1) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou2) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou3) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou4) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou5) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou6) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou7)

                Case "TabPageIntervalSleepMode"
                    ' The base time is written as two-digit hour, minute, day, month and year,
                    ' then a comma and the numeric value.
                    para = "2," & DateTimePickerIntervalSleepBaseTime.Value.ToString("HHmmddMMyy") & "," & NumericUpDownIntervalSleep.Value
                Case "TabPageUnIntervalSleep"
                    ' The radio buttons are tested in order and each match overwrites para, so if
                    ' none is checked para keeps its prior value.
                    If Me.RadioButtonDaDun.Checked Then
                        para = "3," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    End If
                    If Me.RadioButtonNormal.Checked Then
                        para = "4," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    End If
                    If Me.RadioButtonAlarm.Checked Then
                        para = "5," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    End If
                    If Me.RadioButtonLoc.Checked Then
                        para = "6"
                    End If
                    If Me.RadioButtonSat.Checked Then
                        para = "7"
                    End If
                    If Me.RadioButtonGetMode.Checked Then
                        para = "0"
                    End If
            End Select
        Catch ex As Exception
            ' The error is logged and para is still returned.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonOK_Click")
        End Try

        Return para
    End Function
    Function GetTimeStringFromMaskedTextBox(ByVal msk As MaskedTextBox) As String
        Dim timedata As String = msk.Text
        timedata = timedata.Replace(":", "")
        Return timedata
    End Function

    ''' <summary>
    ''' Uses the same HHmmddMMyy layout as the interval-mode string.
    ''' </summary>
    Function GetHHmmDDMMyy(ByVal dt As DateTimePicker) As String
        Dim t As DateTime = dt.Value
        Return t.ToString("HHmmddMMyy")
    End Function


    Public Event UserSelectOk(ByVal sender As Object, ByVal para As String)

End Class
