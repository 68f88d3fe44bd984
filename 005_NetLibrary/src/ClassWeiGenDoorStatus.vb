''' <summary>
''' Plain data holder; nothing here validates the values or sets defaults.
''' </summary>
Public Class ClassWeiGenDoorStatus
    Public Property jdqs As EnumWeiGenJdqStatus
    Public Property bs As EnumWeiGenButtonStatus
    Public Property ds As EnumWeiGenDoorStatus
    Public Property no As Integer


End Class
