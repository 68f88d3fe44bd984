Namespace MyControls
''' <summary>
''' Plain TableLayoutPanel subclass, so rows, columns and cell placement are inherited.
''' </summary>
Public Class YTableLayoutPanel
    Inherits TableLayoutPanel

End Class
End Namespace
