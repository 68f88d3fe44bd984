Namespace MyControls
''' <summary>
''' Declares nothing beyond Label, so every behaviour comes from the base.
''' </summary>
Public Class YLabel
    Inherits Label

End Class
End Namespace
