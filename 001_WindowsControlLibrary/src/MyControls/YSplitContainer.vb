Namespace MyControls
''' <summary>
''' Empty subclass, so the splitter and both panels come from SplitContainer.
''' </summary>
Public Class YSplitContainer
    Inherits SplitContainer

End Class
End Namespace
