Namespace ObsetSms
<Serializable()> Public Class ClassObsetSmsManager
    Private WithEvents smsAsync As ClassObsetSmsAsync = New ClassObsetSmsAsync
    Private sp As New Threading.AutoResetEvent(False)
    Private result As String = ""
    ''' <summary>
    ''' Blocks up to 180000 ms. On timeout, or when no reply event is raised, returns an empty
    ''' result.
    ''' </summary>
    Public Function SendSms(userID As String, account As String, password As String, mobileList As String, content As String, o As Object) As String
        result = ""
        sp.Reset()
        smsAsync.Send(userID, account, password, mobileList, content, o)
        sp.WaitOne(180000)
        Return result
    End Function
    Private Sub smsAsync_sendOver(sender As Object, sendResult As String, sendObj As Object) Handles smsAsync.sendOver
        result = sendResult
        sp.Set()
    End Sub
End Class
End Namespace
