Namespace MyControls
''' <summary>
''' Adds no members of its own and behaves exactly like GroupBox.
''' </summary>
Public Class YGroupBox
    Inherits GroupBox

End Class
End Namespace
