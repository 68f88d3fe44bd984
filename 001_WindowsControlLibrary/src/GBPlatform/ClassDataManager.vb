' Each manager owns its own ClassSendMsgToTerminal instance, created when the manager is
' constructed.
Namespace GBPlatform
Public Class ClassDataManager
    Private smtt As ClassSendMsgToTerminal = New ClassSendMsgToTerminal
End Class
End Namespace
