Namespace MyControls
''' <summary>
''' Adds nothing to Form, so lifecycle, events and painting are inherited.
''' </summary>
Public Class YWinForm
    Inherits Form

End Class
End Namespace
