''' <summary>
''' Checks on terminal IDs that the gateways apply before they act on a command.
''' </summary>
Public Module PublicTerminalFunc
    ''' <summary>
    ''' True when the ID has exactly tidLen characters and, when isNumberic, only digits.
    ''' </summary>
    Public Function ISValideTerminalID(ByVal tid As String, ByVal tidLen As Integer, ByVal isNumberic As Boolean) As Boolean
        If tid Is Nothing OrElse tid.Length <> tidLen Then Return False
        If isNumberic Then Return tid.All(Function(c) Char.IsDigit(c))
        Return True
    End Function
End Module
