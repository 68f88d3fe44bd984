Imports System.Threading
Namespace Ali
<Serializable()> Public Class ClassAliSmsManager
    Private WithEvents smsAsync As New ClassAliSmsAsync
    Dim sp As New AutoResetEvent(False)
    Dim lr As New Result

    Public Function SendSms(ByVal signName As String, ByVal TemplateCode As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As Result
        smsAsync.Send(mobileList, content, o, signName, TemplateCode)
        ' Blocks for at most 180000 ms; on timeout the caller gets whatever result was stored
        ' last.
        sp.WaitOne(3 * 60 * 1000)
        Return lr
    End Function

    Private Sub smsAsync_sendOver(sender As Object, sendResult As Result, sendObj As Object) Handles smsAsync.sendOver
        ' Must be stored before Set wakes the waiting caller.
        lr = sendResult
        sp.Set()
    End Sub
End Class
End Namespace
