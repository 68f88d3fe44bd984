''' <summary>
''' One user feedback entry: its id, user name, text, creation time (defaulting to construction
''' time) and source device type.
''' </summary>
Public Class ClassUserAdvise

    Public Property id As Int32
    Public Property userName As String
    Public Property advise As String

    Public Property createDate As DateTime = Now

    Public Property src As EnumAccessDeviceType
End Class
