''' <summary>
''' Key/value holders; KvObject's k and v each start as a new Object.
''' </summary>
Public Class Kv
    Public Property v As String = ""
    Public Property k As Integer

End Class

Public Class KvObject
    Public Property v As Object = New Object
    Public Property k As Object = New Object


End Class
