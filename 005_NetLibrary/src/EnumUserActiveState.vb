''' <summary>
''' Two states with implicit values: inactive is 0 and active is 1.
''' </summary>
Public Enum EnumUserActiveState
    inactive
    active
End Enum
