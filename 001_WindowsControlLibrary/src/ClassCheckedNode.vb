''' <summary>
''' Plain data record for a checked tree node. Each property only stores and returns its value, with
''' no checks or change notification.
''' </summary>
Public Class ClassCheckedNode


    Private nodeTextValue As String
    Public Property NodeText() As String
        Get
            Return nodeTextValue
        End Get
        Set(ByVal value As String)
            nodeTextValue = value
        End Set
    End Property
    Private nodeNameValue As String
    Public Property NodeName() As String
        Get
            Return nodeNameValue
        End Get
        Set(ByVal value As String)
            nodeNameValue = value
        End Set
    End Property
    Private toolTipTextValue As String
    Public Property ToolTipText() As String
        Get
            Return toolTipTextValue
        End Get
        Set(ByVal value As String)
            toolTipTextValue = value
        End Set
    End Property


End Class
