''' <summary>
''' Small data holders: a from/to pair of any type, a from/to pair of Doubles, and the text fields
''' describing how an alert batch was handled.
''' </summary>
Public Class FromTo(Of T)
    Public Property [from] As T
    Public Property [to] As T
End Class

Public Class FromTo
    Public Property [to] As Double
    Public Property [from] As Double
End Class

Public Class ClassAlertBatchInfo
    Public Property tellContent As String = ""
    Public Property tellUserType As EnumAlertTellUserType
    Public Property batchDate As String = ""
    Public Property batchMan As String = ""
    Public Property batch As String = ""
    Public Property reason As String = ""
End Class
