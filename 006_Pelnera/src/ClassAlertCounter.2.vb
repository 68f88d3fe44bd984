''' <summary>
''' Per-category alert tallies; AlertMsgList increments seven of them as messages arrive and passes
''' the whole object out with its TerminalAlert event.
''' </summary>
Public Class ClassAlertCounter
    Public Property LabelCutOffCount As Integer
    Public Property LabelLongTimeStopCount As Integer
    Public Property LabelLowSpeedCount As Integer
    Public Property LabelOverSpeedCount As Integer
    Public Property LabelPathAwayCount As Integer
    Public Property LabelPilaojiashiCount As Integer
    Public Property LabelZoneInCount As Integer
    Public Property LabelZoneOutCount As Integer
End Class
