' Numeric operation codes for channel and terminal control; the values skip 5 through 8, and heart
' uses 99.
Namespace MC8000
''' <summary>
''' 操作码
''' </summary>
''' <remarks></remarks>
Public Enum EnumOprCode
    connectChannel = 1
    closeChannnel = 2
    openTerminal = 3
    CloseTerminal = 4
    openAllTerminal = 9
    openSectionTerminal = 10
    queryTerminalState = 11
    queryTerminalBuffer = 12
    clearTerminalBuffer = 13
    heart = 99
End Enum
End Namespace
