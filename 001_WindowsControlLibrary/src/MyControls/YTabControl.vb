Namespace MyControls
''' <summary>
''' Inherits TabControl unchanged, so tab handling and drawing are the base's.
''' </summary>
Public Class YTabControl
    Inherits TabControl

End Class
End Namespace
