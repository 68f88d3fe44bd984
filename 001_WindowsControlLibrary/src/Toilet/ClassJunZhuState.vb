' Serializable count record for one tid; counts start at zero and recDate at creation time.
Namespace Toilet
<Serializable()>
Public Class ClassJunZhuState
    Property recDate As Date = Now
    Property GetOut As Integer = 0
    Property GetIn As Integer = 0
    Property totalOut As Integer
    Property totalIn As Integer
    Property tid As String = ""
End Class
End Namespace
