Partial Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

End Class
