' Maps an alert label to its Chinese alarm caption by parsing the label control's Name as a
' LabelAlertType member.
Imports WindowsControlLibrary

Module ModuleLabelAlert
    Public Function GetLabelAlertTips(ByVal l As Label) As String
        ' The label's Name must equal a member name exactly. Otherwise Enum.Parse throws, and
        ' nothing in this function catches it.
        Dim type As ClassLabelAlert.LabelAlertType = System.Enum.Parse(GetType(ClassLabelAlert.LabelAlertType), l.Name)
        Dim alertTips As String = String.Empty
        Select Case type
            Case ClassLabelAlert.LabelAlertType.LabelCutOff
                alertTips = "断电报警"
            Case ClassLabelAlert.LabelAlertType.LabelLongTimeStop
                alertTips = "超时驾驶报警"
            Case ClassLabelAlert.LabelAlertType.LabelLowSpeed
                alertTips = "怠速报警"
            Case ClassLabelAlert.LabelAlertType.LabelOverSpeed
                alertTips = "超速报警"
            Case ClassLabelAlert.LabelAlertType.LabelPathAway
                alertTips = "路线偏离报警"
            Case ClassLabelAlert.LabelAlertType.LabelPilaojiashi
                alertTips = "疲劳驾驶报警"
            Case ClassLabelAlert.LabelAlertType.LabelZoneIn
                alertTips = "入区域报警"
            Case ClassLabelAlert.LabelAlertType.LabelZoneOut
                alertTips = "出区域报警"
        End Select
        ' A type with no case in the Select returns an empty string.
        Return alertTips
    End Function
End Module
