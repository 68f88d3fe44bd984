''' <summary>
''' Holds one stored row of per-vehicle message counts; the constructor marks a row not yet read
''' back with sn -1 and the current time.
''' </summary>
Public Class ClassTaxiMsgReportDaily
    Public Sub New()
        sn = -1
        ackVno = ""
        ackCount = 0
        reportDate = Now()
    End Sub
    Public Property reportDate As DateTime

    Public Property ackCount As Integer

    Public Property ackVno As String

    Public Property sn As Integer

End Class
