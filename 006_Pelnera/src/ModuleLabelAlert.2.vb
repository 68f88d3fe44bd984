''' <summary>
''' Maps an alert label, identified by its control Name, to the Chinese caption for that alarm kind,
''' so callers can get tip text from the label alone.
''' </summary>
Module ModuleLabelAlert
    Function GetLabelAlertTips(ByVal l As Label) As String
        ' The label's Name must equal a LabelAlertType member name; otherwise Enum.Parse throws,
        ' and nothing here catches it.
        Dim typeInt As ClassLabelAlert.LabelAlertType = [Enum].Parse(GetType(ClassLabelAlert.LabelAlertType), l.Name)
        ' Stays empty when the parsed value matches none of the eight cases below, so callers get
        ' an empty string rather than an error.
        Dim myType As String = String.Empty
        ' For example, a label named LabelOverSpeed parses to LabelOverSpeed and returns "超速报警".
        Select Case typeInt
            Case ClassLabelAlert.LabelAlertType.LabelCutOff
                myType = "断电报警"
            Case ClassLabelAlert.LabelAlertType.LabelLongTimeStop
                myType = "超时驾驶报警"
            Case ClassLabelAlert.LabelAlertType.LabelLowSpeed
                myType = "怠速报警"
            Case ClassLabelAlert.LabelAlertType.LabelOverSpeed
                myType = "超速报警"
            Case ClassLabelAlert.LabelAlertType.LabelPathAway
                myType = "路线偏离报警"
            Case ClassLabelAlert.LabelAlertType.LabelPilaojiashi
                myType = "疲劳驾驶报警"
            Case ClassLabelAlert.LabelAlertType.LabelZoneIn
                myType = "入区域报警"
            Case ClassLabelAlert.LabelAlertType.LabelZoneOut
                myType = "出区域报警"
        End Select
        Return myType
    End Function
End Module
