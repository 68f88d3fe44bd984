Namespace MyControls
''' <summary>
''' Adds nothing to TabPage, so content and text work as inherited.
''' </summary>
Public Class YTabPage
    Inherits TabPage

End Class
End Namespace
