''' <summary>
''' A docked window that, on load, shows readme.mht from the application's startup folder in its
''' browser control.
''' </summary>
Public Class FormWord
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    '窗体载入
    Private Sub FormWord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strDocument As String = Application.StartupPath & "\readme.mht"
        WebBrowserWord.Navigate("file://" & strDocument)
    End Sub
End Class
