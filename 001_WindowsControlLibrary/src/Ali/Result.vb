' Holds the SMS gateway reply fields that the XML deserializer fills, each starting empty.
Namespace Ali
Public Class Result
    Public Property RequestId As String = ""
    Public Property BizId As String = ""
    Public Property code As String = ""
    Public Property Message As String = ""
End Class
End Namespace
