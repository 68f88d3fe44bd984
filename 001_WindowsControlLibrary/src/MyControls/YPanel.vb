Namespace MyControls
''' <summary>
''' Empty subclass of Panel, so all layout and painting are inherited.
''' </summary>
Public Class YPanel
    Inherits Panel

End Class
End Namespace
