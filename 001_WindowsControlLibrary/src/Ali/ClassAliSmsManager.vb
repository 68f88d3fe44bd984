Imports System.Threading
Namespace Ali
<Serializable()> Public Class ClassAliSmsManager
    Private WithEvents smsAsync As New ClassAliSmsAsync
    Dim sp As New AutoResetEvent(False)
    Dim lr As New Result

    Public Function SendSms(ByVal signName As String, ByVal TemplateCode As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As Result
        ' One send at a time, each on a sender of its own, so a late reply of an earlier send is
        ' not heard. Blocks for at most 180000 ms; on timeout the caller gets code "1".
        SyncLock sp
            smsAsync = New ClassAliSmsAsync
            lr = New Result With {.code = "1", .Message = "timeout"}
            sp.Reset()
            smsAsync.Send(mobileList, content, o, signName, TemplateCode)
            sp.WaitOne(3 * 60 * 1000)
            Return lr
        End SyncLock
    End Function

    Private Sub smsAsync_sendOver(sender As Object, sendResult As Result, sendObj As Object) Handles smsAsync.sendOver
        ' Must be stored before Set wakes the waiting caller.
        lr = sendResult
        sp.Set()
    End Sub
End Class
End Namespace
