Partial Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

End Class
