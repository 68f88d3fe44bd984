''' <summary>
''' Contract for a store of T values keyed by strings, with Save and Load taking a string argument.
''' </summary>
Public Interface InterfaceHashtableManager(Of T)
    ''' <summary>
    ''' Callers may omit maxLen, which then defaults to 0.
    ''' </summary>
    Function Add(ByVal key As String, ByVal t As T, Optional ByVal maxLen As Integer = 0) As Boolean

    Function Remove(ByVal key As String) As Boolean

    Function GetValue(ByVal key As String) As T

    Sub Save(ByVal fs As String)

    Sub Load(ByVal fs As String)

    Function isContainsKey(ByVal key As String) As Boolean
End Interface
