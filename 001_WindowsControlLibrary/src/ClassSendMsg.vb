Public Class ClassSendMsg
End Class
