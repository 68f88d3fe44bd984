' Holds one voice clip: its owner, terminal, channel, time span and audio bytes, with Data
' starting empty and both times at construction.
Namespace Voice
    Public Class ClassVoice
        Public Sub New()
            Data = New Byte() {}
        End Sub
        Public Property Id As Integer
        Public Property UserID As String
        Public Property Tid As String
        Public Property channelId As Byte
        Public Property startTime As DateTime = Now
        Public Property EndTime As DateTime = Now
        Public Property Data As Byte()

    End Class
End Namespace
